' Declares the fields behind a Windows Forms dialog: its controls (category combo boxes, date,
' soapbox and operator text boxes, buttons, group boxes and common file, font, color and print
' dialogs) and form-level state such as the current contest instance, contest data tables and a
' case-insensitive string dictionary. The constructor builds the controls through
' InitializeComponent. Dispose releases the designer's component container before the base form
' disposes itself. Controls declared WithEvents can be wired to handlers with Handles clauses in
' the partial class.
Imports System.Data.Common
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Xml.XPath
Imports System.Security.Cryptography
Imports System.Data.SQLite
Imports System.Collections.Concurrent
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Data.SqlClient
Imports System.Runtime.Caching
Imports Microsoft.VisualBasic.CallType
Imports AlleRel.Net.LogDeclarations

Namespace AlleRel.Net
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class LogTypeSelectionDialog
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' components stays Nothing when the designer created no container-held components, so the
        ' check avoids a null reference; when Disposing is False the managed components are left
        ' untouched.
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Calling the base last releases the form's window and child controls after the
        ' container's components are gone.
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' ToolTip1 is declared without WithEvents, unlike ToolTip2 below, so only ToolTip2 can have
    ''' its events handled through Handles clauses.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents LogTypeCombo As System.Windows.Forms.ComboBox
    Public WithEvents StartDateText As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents NewContest As System.Windows.Forms.GroupBox
    Public WithEvents CanceledButton As System.Windows.Forms.Button
    Public WithEvents HelpBtn As System.Windows.Forms.Button
    Public WithEvents ShowSetup As System.Windows.Forms.Button
    Public WithEvents EditOffTimesButton As System.Windows.Forms.Button
    Public WithEvents TransmitterCategory As System.Windows.Forms.ComboBox
    Public WithEvents TimeCategory As System.Windows.Forms.ComboBox
    Public WithEvents AssistedCategory As System.Windows.Forms.ComboBox
    Public WithEvents StationCategory As System.Windows.Forms.ComboBox
    Public WithEvents Frame6 As System.Windows.Forms.GroupBox
    Public WithEvents Soapbox As System.Windows.Forms.TextBox
    Public WithEvents BandCategory As System.Windows.Forms.ComboBox
    Public WithEvents PowerCategory As System.Windows.Forms.ComboBox
    Public WithEvents Operators As System.Windows.Forms.TextBox
    Public WithEvents OperatorCategory As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' These common dialogs are plain fields, not WithEvents, so their events can only be attached
    ''' with AddHandler.
    ''' </summary>
    Public LogCommonDialogOpen As System.Windows.Forms.OpenFileDialog
    Public LogCommonDialogSave As System.Windows.Forms.SaveFileDialog
    Public LogCommonDialogFont As System.Windows.Forms.FontDialog
    Public LogCommonDialogColor As System.Windows.Forms.ColorDialog
    Public LogCommonDialogPrint As System.Windows.Forms.PrintDialog
    Public WithEvents OKButton As System.Windows.Forms.Button
    Public WithEvents ToolTip2 As System.Windows.Forms.ToolTip
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Public WithEvents Cancel_Assoc As Button
    Public WithEvents Help_Assoc As Button
    Public WithEvents OK_Assoc As Button
    Public WithEvents GoalsClear As Button
    Public WithEvents ChangeGoalFile As Button
    Public WithEvents GroupBox1 As GroupBox
    Public WithEvents GoalFile As Label
    Public WithEvents Label15 As Label
    Public WithEvents MasterDefault As Button
    Public WithEvents Label20 As Label
    Public WithEvents LostQSOsCheckBox As CheckBox
    Public WithEvents SectionCombo As ComboBox
    Public WithEvents Label9 As Label
    Public WithEvents TotContacts As Label
    Public WithEvents PopulateContestDialog As Button

#Region "Class level variables "
    Dim ci As ContestInstance

    Dim MyState As String               ' Is a dialog box open?
    Dim FlagString As String            ' b/w call and state/province/prefecture

    Dim SectionString As String
    ''' <summary>
    ''' A Visual Basic array bound is the upper index, so this holds 1001 entries, indices 0 through
    ''' 1000.
    ''' </summary>
    Dim DispName(1000) As String        'Displayed name of the imported section name
    Dim IsDeletingContest As Boolean
    Public NewContestFlag As Boolean
    Dim previous_contest_dt As DataTable
    Dim new_contest_dt As DataTable
    Dim previous_contest_rows() As DataRow
    Dim formload As Boolean = False
    Dim dtContests As New DataTable
#End Region

    Dim SelectedContestRow As DataRow
    Dim SelectedContest As String
    ''' <summary>
    ''' WithEvents lets methods of this form handle events raised by the StationClass instance
    ''' assigned here.
    ''' </summary>
    Friend WithEvents stn As StationClass
    ''' <summary>
    ''' Typed as Object, so calls on dict are late bound; the OrdinalIgnoreCase comparer makes keys
    ''' such as "abc" and "ABC" refer to the same entry.
    ''' </summary>
    Public dict As Object = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Friend aNIMB As NonIntrusiveMsgBox
End Class
End Namespace
