Namespace AlleRel.Net
Public Class LabelCollection
    Inherits System.Collections.CollectionBase

    ' This collection handle a collection of labels to display text on
    ' the bottom status bar of the main form.

    Private ReadOnly HostForm As Form

    Private num_boxes As Integer

    Public Function AddNewBox() As Label

        Dim new_box As New Label()

        ' Add it to the collections.
        List.Add(new_box)
        ' Each label is also placed on the host form, so removal must go through RemoveBox.
        HostForm.Controls.Add(new_box)
        ' Tag is the 1-based position when added; it is not renumbered after RemoveBox.
        new_box.Tag = Count

        num_boxes += 1

        Return new_box
    End Function


    ''' <summary>
    ''' Index is zero-based; the label is removed from both the list and the form.
    ''' </summary>
    Public Sub RemoveBox(ByVal Index As Integer)
        ' Remove the object from the collection and the Form.

        Dim old_box As Label = CType(List(Index), Label)
        List.RemoveAt(Index)
        HostForm.Controls.Remove(old_box)

        num_boxes -= 1

    End Sub

    Public Sub New(ByVal host As Form)
        HostForm = host
        num_boxes = 0
    End Sub

    Default Public ReadOnly Property Item(ByVal Index As Integer) As Label
        Get
            Return CType(List(Index), Label)
        End Get

    End Property

End Class
End Namespace
