Namespace AlleRel.Net
''' <summary>
''' The keystroke remapper: edits the key maps (lookup type KEYMAPS). Each row maps a key as
''' pressed ("Ctl+Shift+F1") to the keys sent instead ("Alt+W", several joined by "|", "Other" for
''' the other entry window). A key pressed in the capture box is written in that form and can be
''' added as a new row.
''' </summary>
Public Class KeyMapper
    Inherits EditLookupTable

    Public Sub New()
        MyBase.New()
        Typ = KeyMapsName
        AbbrevLabel = "Key pressed"
        KeyLabel = "Keys sent (| between keys)"
        Caption = "Keystroke Remapper"
        CaptureBox = New TextBox With {.Name = "CaptureBox", .ReadOnly = True, .Dock = DockStyle.Top, .ShortcutsEnabled = False}
        AddKeyButton = New Button With {.Name = "AddKeyButton", .Text = "Add key", .Dock = DockStyle.Top}
        ToolTipCapture.SetToolTip(CaptureBox, "Press the key to remap here")
        Controls.Add(AddKeyButton)
        Controls.Add(CaptureBox)
    End Sub

    Friend WithEvents CaptureBox As TextBox
    Friend WithEvents AddKeyButton As Button
    Private ReadOnly ToolTipCapture As New ToolTip

    ''' <summary>
    ''' The key-map name of a key with its modifiers, e.g. "Ctl+Shift+F1".
    ''' </summary>
    Friend Shared Function KeyDescription(ByVal e As KeyEventArgs) As String
        Dim name As String = NameForKey(e.KeyCode)
        If name = "" OrElse e.KeyCode = Keys.ShiftKey OrElse e.KeyCode = Keys.ControlKey OrElse e.KeyCode = Keys.Menu Then Return ""
        Dim parts As New List(Of String)
        If e.Control Then parts.Add("Ctl")
        If e.Shift Then parts.Add("Shift")
        If e.Alt Then parts.Add("Alt")
        parts.Add(name)
        Return String.Join("+", parts)
    End Function

    Private Sub CaptureBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles CaptureBox.KeyDown
        Dim d As String = KeyDescription(e)
        If d <> "" Then CaptureBox.Text = d
        e.SuppressKeyPress = True
        e.Handled = True
    End Sub

    Private Sub AddKeyButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddKeyButton.Click
        If CaptureBox.Text = "" Then Exit Sub
        Dim r As Integer = Grid.Rows.Add(CaptureBox.Text, "")
        Grid.CurrentCell = Grid.Rows(r).Cells(1)
        Grid.BeginEdit(True)
    End Sub
End Class
End Namespace
