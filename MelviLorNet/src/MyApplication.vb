<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("MelviLorNet.Tests")>

Namespace My
    ''' <summary>
    ''' The start: the INI in the user folder, the colours and settings, the rotor list (which
    ''' opens the ports), then the main window, which listens for the logger once it loads.
    ''' </summary>
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            UserDir = FilePathMgr.FolderPathUser
            INIFileName = FilePathMgr.RotorIni.FilePath
            FormBackColor = SystemColors.Control
            ButtonColor = SystemColors.Control
            IsAlwaysOnTop = CBool(GetPrivateSetting("Settings", "AlwaysOnTop", "False"))
            RotorTypeName = {"None", "RT-21", "M2 Orion", "Prosistel", "AlfaSpid", "Yaesu", "RC2800P-A", "Rotor-EZ", "AlfaSpid ROT2", "Prosistel C", "Prosistel D", "RC2800PX", "DCU"}
            Rotors = New RotorManager
            MainRotorForm = New RotorForm
            MainForm = MainRotorForm
        End Sub
    End Class
End Namespace
