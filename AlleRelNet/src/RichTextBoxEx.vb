Namespace AlleRel.Net
''' <summary>
''' The rich text box of the non-intrusive message box. While it is read-only it takes no focus,
''' so a notice shown in it never takes the caret away from the entry window.
''' </summary>
Public Class RichTextBoxEx
    Inherits RichTextBox

    Protected Overrides Sub OnEnter(ByVal e As EventArgs)
        MyBase.OnEnter(e)
        If Me.ReadOnly AndAlso Me.Parent IsNot Nothing Then Me.Parent.SelectNextControl(Me, True, True, True, True)
    End Sub
End Class
End Namespace
