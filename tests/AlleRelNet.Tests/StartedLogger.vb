Imports System.Data.SQLite
Imports System.Threading
Imports System.Windows.Forms

' The logger keeps its state in modules and singletons: every test runs in one collection, on one
' started program.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The logger as a new user starts it, once per test run: a fresh user folder, then the main entry
''' window, the form's default instance, made and run on its own thread as My.Application does (its
''' constructor writes the user files and makes the program-wide objects, its Load opens the
''' databases and picks the contest).
''' The station's call is given before Load, as the station dialog would. The message boxes the
''' program shows on its UI thread (a fresh start reports and offers the country file import) are
''' answered as a user pressing Enter would.
''' </summary>
Public NotInheritable Class StartedLogger
    Implements IDisposable
    Public ReadOnly UserRoot As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "AlleRelNet.Tests-" & Guid.NewGuid().ToString("N"))).FullName
    Public Window As EntryWindow
    Private ReadOnly ui As Thread
    ''' <summary>The exceptions the start wrote to the error log.</summary>
    Public ReadOnly StartExceptions As String()

    Public Sub New()
        NorveNix.FilePathManagerBase.PathRoot = UserRoot
        Dim shown As New ManualResetEventSlim
        Dim failure As Exception = Nothing
        ui = New Thread(Sub()
                        Try
                            Dim answerer As New System.Windows.Forms.Timer With {.Interval = 100}
                            AddHandler answerer.Tick, AddressOf AnswerDialogs
                            answerer.Start()
                            Window = Global.My.MyProject.Forms.EntryWindow
                            Station.MyCall = "N1TST"
                            AddHandler Window.Shown, Sub() shown.Set()
                            Application.Run(Window)
                        Catch ex As Exception
                            failure = ex
                            shown.Set()
                        End Try
                    End Sub) With {.IsBackground = True, .Name = "Main UI Thread"}
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        If Not shown.Wait(TimeSpan.FromMinutes(2)) Then Throw New TimeoutException("The entry window did not come up.")
        If failure IsNot Nothing Then Throw New InvalidOperationException("The entry window failed to start.", failure)
        StartExceptions = LoggedExceptions()
    End Sub

    ''' <summary>
    ''' The text the next dialog that asks for one is answered with (a file name, an operator's
    ''' call), in place of what it offers; Nothing again once answered.
    ''' </summary>
    Public TypedAnswer As String

    Private Sub AnswerDialogs(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
            If Not f.Modal Then Continue For
            If TypedAnswer IsNot Nothing Then
                ' A file dialog's name box is its one editable combo box; an input box has a text box.
                Dim box As Control = f.Controls.OfType(Of ComboBox).FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                If box Is Nothing Then box = f.Controls.OfType(Of TextBox).FirstOrDefault
                If box IsNot Nothing Then
                    box.Text = TypedAnswer
                    TypedAnswer = Nothing
                End If
            End If
            Dim accept As IButtonControl = If(f.AcceptButton, f.Controls.OfType(Of Button).FirstOrDefault)
            If accept Is Nothing Then Continue For
            ' Posted, so that a box the click opens is answered by a later tick (a tick in progress doesn't fire again).
            f.BeginInvoke(New Action(AddressOf accept.PerformClick))
        Next
    End Sub

    ''' <summary>The entry window's menu item of that name (most are private to the window).</summary>
    Public Function MenuItem(ByVal name As String) As ToolStripMenuItem
        Dim all As Func(Of ToolStripItemCollection, IEnumerable(Of ToolStripMenuItem)) = Nothing
        all = Function(items) items.OfType(Of ToolStripMenuItem).SelectMany(Function(m) {m}.Concat(all(m.DropDownItems)))
        Return OnUi(Function() Window.Controls.OfType(Of MenuStrip).SelectMany(Function(ms) all(ms.Items)).Single(Function(m) m.Name = name))
    End Function

    ''' <summary>Runs the action on the window's thread and waits for it.</summary>
    Public Sub OnUi(ByVal action As Action)
        Window.Invoke(action)
    End Sub

    ''' <summary>Runs the function on the window's thread and returns its result.</summary>
    Public Function OnUi(Of T)(ByVal f As Func(Of T)) As T
        Return CType(Window.Invoke(f), T)
    End Function

    ''' <summary>
    ''' Asks the window's thread until the condition holds (the program hands work on through
    ''' timers and background threads); False after the seconds given, ten unless told.
    ''' </summary>
    Public Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 10) As Boolean
        Dim until As Date = Date.UtcNow.AddSeconds(seconds)
        Do
            If OnUi(condition) Then Return True
            Thread.Sleep(100)
        Loop While Date.UtcNow < until
        Return False
    End Function

    ''' <summary>The exceptions the program wrote to its error log (which also takes notes).</summary>
    Public Function LoggedExceptions() As String()
        Dim f As String = SharedCode.FilePathMgr.LogErrorTxt.FilePath
        If Not File.Exists(f) Then Return {}
        Return File.ReadAllLines(f).Where(Function(l) l.StartsWith("System.") AndAlso l.Contains("Exception")).ToArray
    End Function

    ''' <summary>The target: a database with this log's contests but none of its contacts (a contact is stored once a database).</summary>
    Public Shared Sub CopyOfLogWithoutContacts(ByVal target As String)
        Using src As New SQLiteConnection("Data Source=" & SharedCode.FilePathMgr.DxLogDb.FilePath), dst As New SQLiteConnection("Data Source=" & target)
            src.Open()
            dst.Open()
            src.BackupDatabase(dst, "main", "main", -1, Nothing, 0)
            Using cmd As New SQLiteCommand("Delete from DXLOG", dst)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The program ends as File > Exit ends it (its exit question answered), so that no window is
    ''' left running when the process ends; the user folder goes with the run.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Window.BeginInvoke(New Action(AddressOf Window.Close))
        ui.Join(TimeSpan.FromSeconds(30))
        Try
            Directory.Delete(UserRoot, True)
        Catch ex As IOException
        End Try
    End Sub
End Class

''' <summary>
''' SO2R with radio 2's entry window open, made and put back on the window's thread: made, it holds
''' the SO2R state as it was; Open opens the window; Restore puts the state back.
''' </summary>
Public Class SO2RSetup
    Private ReadOnly wasSO2R As Boolean = IsSO2R
    Private ReadOnly wasTwoWindow As Boolean = IsTwoWindow
    Private ReadOnly hadWindow2 As Boolean = SO2RWindow IsNot Nothing
    Private ReadOnly focusNr As Integer = Station.FocusWindowNr

    Public Function Open() As EntryWindow
        IsSO2R = True
        ' as the \ key opens the second radio's entry window
        Return ForcedSO2RWindow()
    End Function

    Public Sub Restore()
        If Not hadWindow2 Then SO2RWindow?.Close()
        IsTwoWindow = wasTwoWindow
        IsSO2R = wasSO2R
        Station.FocusWindowNr = focusNr
    End Sub
End Class

<CollectionDefinition("Logger")>
Public Class LoggerCollection
    Implements ICollectionFixture(Of StartedLogger)
End Class
