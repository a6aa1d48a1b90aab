Imports NorveNix

''' <summary>
''' The rotor program's files: its INI, error log and network traces in the user folder.
''' </summary>
Public NotInheritable Class FilePathManager
    Inherits FilePathManagerBase

    Private Sub New()
        If Not TryInitialize() Then
            End
        End If
    End Sub

    Public Shared Function GetInstance() As FilePathManager
        Static instance As New FilePathManager
        Return instance
    End Function

    Private _rotorIni As FileDetails
    Public ReadOnly Property RotorIni As FileDetails
        Get
            If _rotorIni Is Nothing Then _rotorIni = New FileDetails(FolderPathUser, "MelviLor.Net.ini")
            Return _rotorIni
        End Get
    End Property

    Private _logErrorTxt As FileDetails
    Public ReadOnly Property LogErrorTxt As FileDetails
        Get
            If _logErrorTxt Is Nothing Then _logErrorTxt = New FileDetails(FolderPathUser, "MelviLor.Net LogError.txt")
            Return _logErrorTxt
        End Get
    End Property

    Private _udpClientTraceFile As FileDetails
    Public ReadOnly Property UpdClientTraceFile As FileDetails
        Get
            If _udpClientTraceFile Is Nothing Then _udpClientTraceFile = New FileDetails(FolderPathUserDiagnostics, "MelviLor.Net NetworkTraces.udp")
            Return _udpClientTraceFile
        End Get
    End Property

    Private _tcpClientTraceFile As FileDetails
    Public ReadOnly Property TcpClientTraceFile As FileDetails
        Get
            If _tcpClientTraceFile Is Nothing Then _tcpClientTraceFile = New FileDetails(FolderPathUserDiagnostics, "MelviLor.Net NetworkTraces.tcp")
            Return _tcpClientTraceFile
        End Get
    End Property
End Class
