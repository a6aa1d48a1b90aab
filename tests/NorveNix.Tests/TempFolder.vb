''' <summary>
''' A fresh folder under the system temp folder, deleted with the test class.
''' </summary>
Public MustInherit Class TempFolder
    Implements IDisposable
    Protected ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "NorveNixTests-" & Guid.NewGuid().ToString("N"))).FullName

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Folder, True)
    End Sub
End Class
