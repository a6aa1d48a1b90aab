Namespace AlleRel.Net
''' <summary>
''' Edits one set of function-key messages (the lookup rows of a macro type such as CWBUTTON,
''' SSBBUTTON or RTTYBTN): one row per key in key order, the caption shown on the button and the
''' message it sends. After a save the entry windows load their buttons again.
''' </summary>
Public Class FunctionKeyEditor
    Inherits EditLookupTable

    Public Sub New(ByVal macroType As String, ByVal title As String)
        MyBase.New()
        Typ = macroType
        OrderBy = "AutoNr"
        AbbrevLabel = "Button caption"
        KeyLabel = "Message"
        Caption = title
    End Sub

    Private Sub FunctionKeyEditor_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        If Not dataUpdated Then Exit Sub
        ' The contest's .mc file of the set is what the next start (or Configurer OK) loads.
        Dim index As Integer = Array.IndexOf({"SSBBUTTON", "CWBUTTON", "RTTYBTN"}, Typ)
        If index >= 0 Then
            Dim folder As String = FilePathMgr.FolderPathUserFunctionKeyMacros & "\"
            Dim mcFile As String = GetAddNameOfFile(index)
            If mcFile.StartsWith(folder, StringComparison.OrdinalIgnoreCase) Then ExportMacrosToFile(index, mcFile.Substring(folder.Length))
        End If
        For nr As Short = 1 To 2
            Dim w As EntryWindow = Station.EntryWindowFor(nr)
            If w IsNot Nothing Then w.LoadButtons(False, True, False)
        Next
    End Sub
End Class
End Namespace
