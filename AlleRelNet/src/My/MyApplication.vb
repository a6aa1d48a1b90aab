Namespace My

    ''' <summary>
    ''' The logger's start: the user folder named on the command line ("/UserDir=folder", the folder
    ''' that holds the user files folder), then the main entry window and the program's expiry check
    ''' (UtilityClass.IsProgramTooOld), which ends an expired program. The program ends when that
    ''' window closes; the second instance check is the CW interface's own (CWIFMain.CWIFStart).
    ''' </summary>
    Partial Friend Class MyApplication

        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            ' The root must be set before the first FilePathManager.GetInstance, which the entry
            ' window's constructor makes.
            Dim userDir As String = Nothing
            If Global.AlleRel.Net.CommandLineArguments.TryGetCommandLineArgumentValue("UserDir", userDir) AndAlso userDir.Trim.Length > 0 Then
                Global.NorveNix.FilePathManagerBase.PathRoot = userDir.Trim
            End If
            ' The default instance, which the code reaches by the class name (EntryWindow.SendInfo, ...).
            Me.MainForm = Global.AlleRel.Net.EntryWindow
            ' The entry window has made the program-wide objects; an expired program ends here.
            If Global.AlleRel.Net.AlleRelCommon.Utility.IsProgramTooOld() Then End
        End Sub
    End Class
End Namespace
