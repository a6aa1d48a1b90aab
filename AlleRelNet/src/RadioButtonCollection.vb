' Creates radio buttons on request, keeping each one both in this collection's list and among the
' host form's controls, and returns them by zero-based position.
Namespace AlleRel.Net
Public Class RadioButtonCollection
    Inherits CollectionBase

    Private ReadOnly HostForm As Form
    Private num_buttons As Integer

    Public Function AddNewButton() As RadioButton
        Dim btn As New RadioButton
        List.Add(btn)
        HostForm.Controls.Add(btn)
        ' Count is read after the add, so the first button is tagged 1 and the second 2, one more
        ' than its list index.
        btn.Tag = Count
        num_buttons += 1
        Return btn
    End Function

    Public Sub New(ByVal host As Form)
        HostForm = host
        num_buttons = 0
    End Sub

    Default Public ReadOnly Property Item(ByVal Index As Integer) As RadioButton
        Get
            Return DirectCast(List(Index), RadioButton)
        End Get
    End Property
End Class
End Namespace
