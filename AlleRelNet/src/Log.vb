' Declares the designer-managed half of a partial WinForms form class: its component container,
' the Dispose override that releases it, and the fields for the form's list columns, timers, menu
' items, labels and per-instance working state. Control fields are declared WithEvents, so
' handlers elsewhere in the class can bind to their events with Handles clauses. Dispose cleans up
' the component container before the base form tears itself down. One Shared field holds a value
' common to every instance of the class.
Imports System.Runtime.CompilerServices
Imports System.Data.SQLite

Namespace AlleRel.Net
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Log
    Inherits SingletonWinform

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes MyBase.Dispose run even if disposing the component container
        ' throws, so the base form's resources are released in every case.
        Try
            ' Components are released only on an explicit Dispose call (disposing True). On the
            ' finalizer path (False), other managed objects may already be collected, so they are
            ' left alone. A Nothing container is skipped.
            If disposing AndAlso components IsNot Nothing Then
                ' Disposes the container, which in turn releases the components registered in it.
                components.Dispose()
            End If
        Finally
            ' The base call comes last so the derived cleanup above finishes before the form
            ' itself is torn down.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These ObjectListView column objects are numbered consecutively from 5 through 60, which
    ''' makes 56 fields. WithEvents lets the column events be handled in the class.
    ''' </summary>
    Friend WithEvents OlvColumn5 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn6 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn7 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn8 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn9 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn10 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn11 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn12 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn13 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn14 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn15 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn16 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn17 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn18 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn19 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn20 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn21 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn22 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn23 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn24 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn25 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn26 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn27 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn28 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn29 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn30 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn31 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn32 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn33 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn34 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn35 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn36 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn37 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn38 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn39 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn40 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn41 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn42 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn43 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn44 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn45 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn46 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn47 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn48 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn49 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn50 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn51 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn52 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn53 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn54 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn55 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn56 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn57 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn58 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn59 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn60 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents FontSizer As NumericUpDown
    Friend WithEvents ShowRatesToThisQSO As ToolStripMenuItem
    Friend WithEvents Label1 As Label
    Friend WithEvents Timer1 As Timer
    Friend WithEvents mnu_AutoSetColumnWidths As ToolStripMenuItem
    Friend WithEvents ShowDupesTimer As Timer
    Friend WithEvents mnu_AddComment As ToolStripMenuItem
    Friend WithEvents SetFocusMainTimer As Timer
    ''' <summary>
    ''' ReorderTimer is spelled out as Windows.Forms.Timer. That fixes its type as the UI-thread
    ''' forms timer, whatever the bare name Timer resolves to through the file's imports.
    ''' </summary>
    Friend WithEvents ReorderTimer As Windows.Forms.Timer
    Friend WithEvents ResubmitLog As Label
    Friend WithEvents mnu_ToolsChangeIsClaimed As ToolStripMenuItem
    Friend WithEvents mnu_ToolsShowOperator As ToolStripMenuItem

    ''' <summary>
    ''' These two helper objects are WithEvents as well, so their events can be bound with Handles
    ''' clauses like the controls above.
    ''' </summary>
    Friend WithEvents AppStyler As ApplicationStyles
    Friend WithEvents DupeManager As DupeContactManager

    ''' <summary>
    ''' From here on, the plain state fields start at their type defaults (0, False, Nothing, or
    ''' DateTime.MinValue for the DateTime fields) until code assigns them.
    ''' </summary>
    Private myowner As Long
    Private StartRow As Long
    Private StartTime As DateTime
    Private SavedPosition As Long
    ''' <summary>
    ''' The three Boolean flags shiftdown, ctrldown and altdown start False and hold no key state
    ''' until something sets them.
    ''' </summary>
    Private shiftdown As Boolean
    Private ctrldown As Boolean
    Private altdown As Boolean
    Private SizePct As Double
    Private IsSelectingDupe As Boolean
    Private grd_log_RowToShow As Integer
    Private DupeDataTableSql As String
    Private holdct As Contact
    Private CallToShow As String
    Private IsUpperCaseRequired As Boolean
    Private lcols As LogItems
    Private CellBorderDecoration As BrightIdeasSoftware.CellBorderDecoration
    Private grd_logStateFileName As String
    Private LastTimeStampForCallFound As DateTime
    Private DupeSearchString As String
    Private GridRowsPerPage As Integer
    Private IsFormLoaded As Boolean
    Private aCT As Contact
    Private IsSplitterMoving As Boolean
    Private WasMinimized As Boolean
    Private OLVToolTip As BrightIdeasSoftware.ToolTipControl
    Private LastButton As MouseButtons
    ''' <summary>
    ''' dict is Public and typed Object, so any caller may replace it, and using its members needs a
    ''' cast or late binding.
    ''' </summary>
    Public dict As Object
    Friend aNIMB As NonIntrusiveMsgBox
    Private RowBorderDecor As BrightIdeasSoftware.RowBorderDecoration

    ''' <summary>
    ''' Being Shared, this field holds one value for the whole class, not one per form. It starts as
    ''' Nothing, so code that reads it must handle the case where nothing has been stored yet.
    ''' </summary>
    Private Shared _instance As Log = Nothing
End Class
End Namespace
