' Declares the fields of a designer-generated partial form class that inherits SingletonWinform.
' The fields cover an asynchronous client and a styler wired for events, a fixed buffer size,
' flags and timings for window and connection state, and a concurrent string queue paired with a
' lazily created thread. Checkbox, text box, label, button and tab controls are declared for event
' binding.
Imports System.Collections.Concurrent
Imports System.Data.SQLite
Imports System.Runtime.Caching
Imports System.Threading

Imports System.Net.NetworkInformation
Imports System.ComponentModel

Namespace AlleRel.Net
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class TelnetClient
    Inherits SingletonWinform

    ''' <summary>
    ''' WithEvents lets Handles clauses in this class bind to the client's events, and assigning a
    ''' new instance moves those handlers to it.
    ''' </summary>
    Private WithEvents AsyncTelnetClient As AsynchronousClient
    Private WithEvents AppStyler As ApplicationStyles

    ''' <summary>
    ''' As a Const, this value is fixed at compile time and shared by every instance.
    ''' </summary>
    Const BufferSize As Integer = 48000

    Private SaidBye As Boolean = False
    Private NodesDT As DataTable
    Private LastNodeName As String

    Private IsFormLoaded As Boolean
    Private BtnCollection As CommandButtonCollection

    Private BorderWidth As Integer
    Private TitlebarHeight As Integer

    Private tb As RichTextBox
    Private IsMinimized As Boolean
    ''' <summary>
    ''' This is a Windows Forms timer, so its Tick handlers run on the UI thread and can touch
    ''' controls directly.
    ''' </summary>
    Private WithEvents KeepScrollingTimer As System.Windows.Forms.Timer
    Friend IsClosing As Boolean
    Private IsLoaded As Boolean
    Private IsSpotMode As Boolean
    Private IsClusterLiveContinentFilter As Boolean
    Private ClusterHtmlString As String
    Private ClusterLiveSelectedName As String
    Private ClusterLiveSelectedURL As String
    Private IsShowTelnetButtons As Boolean
    Private MessageBytesReceived As Integer
    Private reconnectTimerIntervalWhenSuccessInMs As Integer
    Private reconnectTimerIntervalWhenRetryingInMs As Integer
    Private autoLoginTimerIntervalInMs As Integer
    Private WasMinimized As Boolean
    Private WasMinimizedBeforeResize As Boolean
    Private LastTelnetMessage As Date
    Private TelnetTextMouseDownEventArgs As MouseEventArgs
    Private LastDisplayedMessageTime As Integer
    Private MessagesToDisplay As System.Text.StringBuilder
    Private lastAccumulatedMessagesPacketMessageExtraInfo As PacketMessageExtraInfo
    Private LogonCallsign As String
    Private aNIMB As NonIntrusiveMsgBox

    Public CachedHandle As IntPtr 'Obviousy dangerous but very useful to help us when client is neither foreground nor background

    Private queueLengthLastCheckTime As Date
    ''' <summary>
    ''' A ConcurrentQueue lets one thread enqueue while another dequeues without locking, and
    ''' strings come out in the order they went in.
    ''' </summary>
    Private receivedMessageQueue As ConcurrentQueue(Of String)
    ''' <summary>
    ''' Lazy creates the Thread only on the first read of Value and does not start it. By default,
    ''' concurrent first reads still yield a single thread.
    ''' </summary>
    Private lazyDataProcessingThread As Lazy(Of Thread)
    Private syncLockObjectAppendText As Object
    Public dict As Object
    Private IsAlreadySent As Boolean

    Private _clustername As String
    Private _clusterurl As String
    Public ThisCluster As ClusterType

    Private ExchChecked As Boolean
    Private GridChecked As Boolean
    Private MiscChecked As Boolean
    Private ModeChecked As Boolean
    Private SectChecked As Boolean
    Private ZoneChecked As Boolean
    Private DoNotSaveBandUpdates As Boolean

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend makes these controls reachable across the assembly, and WithEvents lets Handles
    ''' clauses bind to their events.
    ''' </summary>
    Friend WithEvents ShowBCNSpots As CheckBox
    Friend WithEvents SelfComment As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents BustedSpotsCheckbox As CheckBox
    Friend WithEvents StringDistanceTwoCheckbox As CheckBox
    Friend WithEvents SpecialCallsTab As TabPage
    Friend WithEvents SpecialCallsImport As Button
    Friend WithEvents GroupBoxSpecialCalls As GroupBox
    Friend WithEvents QsoPartySpecialCalls As CheckBox

End Class
End Namespace
