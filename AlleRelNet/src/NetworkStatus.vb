' Designer-generated part of a WinForms form derived from SingletonWinform: it declares the status
' controls (checkboxes, ObjectListView columns, menu items), releases the designer component
' container on dispose, and declares the form's state fields.
Imports System.Threading
Imports System.Net.Sockets
Imports BrightIdeasSoftware

Namespace AlleRel.Net
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class NetworkStatus
    Inherits SingletonWinform

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the component container
        ' throws.
        Try
            ' Managed components are released only on an explicit Dispose call, and only if the
            ' designer created a container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_StopNetworking As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RecoveringFromABrokenComputerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DisableAllTXInterlocks As System.Windows.Forms.CheckBox
    Friend WithEvents Band As BrightIdeasSoftware.OLVColumn
    Friend WithEvents TelnetDirectAllow As System.Windows.Forms.CheckBox
    Friend WithEvents DontSendTelnet As System.Windows.Forms.CheckBox
    Friend WithEvents StopTXCqOnlyCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents BlockTxBandCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Run1Run2Status As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn3 As BrightIdeasSoftware.OLVColumn

#Region "Declarations"
    ''' <summary>
    ''' Shared backing field for the single form instance; it stays Nothing until one is assigned.
    ''' </summary>
    Private Shared _instance As NetworkStatus = Nothing
    Private LastStation As MultiStation

    ''' <summary>
    ''' Declared with no As clause, so it is typed Object.
    ''' </summary>
    Private BroadcastDisplayCount
    Private IsFormLoaded As Boolean
    Private rbd As RowBorderDecoration
    Private TrueHeight As Integer
    Private Const BufferSize As Integer = 40000
    Private MessageCount As Integer
    Private IsRescoreDone As Boolean
    Private DoubleClickPressed As Boolean
    Private cbd As CellBorderDecoration
    Private aNIMB As NonIntrusiveMsgBox
    ''' <summary>
    ''' Public and typed Object, so members used on it are resolved at run time.
    ''' </summary>
    Public dict As Object

#End Region
End Class
End Namespace
