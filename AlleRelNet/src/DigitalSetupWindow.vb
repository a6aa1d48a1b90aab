' Declares the controls of a Windows Forms window as Friend WithEvents fields, together with
' private working fields and three Win32 entry points. Because the controls are WithEvents fields,
' handlers written with Handles clauses bind to them. The DesignerGenerated attribute marks the
' class as maintained by the Windows Forms designer. Importing modDVP lets that module's members
' be used here without qualification. The Win32 functions form a sequence: GetDC obtains a device
' context, GetDeviceCaps queries it, and ReleaseDC hands it back.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports AlleRel.Net.modDVP

Namespace AlleRel.Net
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class DigitalSetupWindow
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets a Handles clause attach to these controls; assigning a different instance to
    ''' one of these fields unhooks its handlers from the old control and hooks them to the new one.
    ''' Friend exposes them to the rest of the assembly.
    ''' </summary>
    Friend WithEvents GroupBox25 As System.Windows.Forms.GroupBox
    Friend WithEvents HPF As System.Windows.Forms.CheckBox
    Friend WithEvents Check7 As System.Windows.Forms.CheckBox
    Friend WithEvents Text1 As System.Windows.Forms.TextBox
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents Check1 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' The Macro buttons are declared with indices 0 through 26 and no gaps. Any code that derives
    ''' a button from a number therefore has 27 names to match.
    ''' </summary>
    Friend WithEvents Macroframe1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Macro5 As System.Windows.Forms.Button
    Friend WithEvents Macro4 As System.Windows.Forms.Button
    Friend WithEvents Macro1 As System.Windows.Forms.Button
    Friend WithEvents Macro0 As System.Windows.Forms.Button
    Friend WithEvents Macro7 As System.Windows.Forms.Button
    Friend WithEvents Macro6 As System.Windows.Forms.Button
    Friend WithEvents Macro2 As System.Windows.Forms.Button
    Friend WithEvents Macro3 As System.Windows.Forms.Button
    Friend WithEvents Macroframe2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Macro9 As System.Windows.Forms.Button
    Friend WithEvents Macro10 As System.Windows.Forms.Button
    Friend WithEvents Macro8 As System.Windows.Forms.Button
    Friend WithEvents Macro11 As System.Windows.Forms.Button
    Friend WithEvents Macro12 As System.Windows.Forms.Button
    Friend WithEvents Macro15 As System.Windows.Forms.Button
    Friend WithEvents Macro14 As System.Windows.Forms.Button
    Friend WithEvents Macro13 As System.Windows.Forms.Button
    Friend WithEvents TNCButtons As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Macro25 As System.Windows.Forms.Button
    Friend WithEvents Macro26 As System.Windows.Forms.Button
    Friend WithEvents Macro24 As System.Windows.Forms.Button
    ''' <summary>
    ''' Despite the cmb prefix, cmbIOMacros0 and cmbIOMacros1 are Buttons, not combo boxes. They
    ''' raise Click, not SelectedIndexChanged.
    ''' </summary>
    Friend WithEvents cmbIOMacros1 As System.Windows.Forms.Button
    Friend WithEvents cmbIOMacros0 As System.Windows.Forms.Button
    Friend WithEvents Combo2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents Macrotype As System.Windows.Forms.ComboBox
    Friend WithEvents Macroframe3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Macro18 As System.Windows.Forms.Button
    Friend WithEvents Macro17 As System.Windows.Forms.Button
    Friend WithEvents Macro16 As System.Windows.Forms.Button
    Friend WithEvents Macro22 As System.Windows.Forms.Button
    Friend WithEvents Macro19 As System.Windows.Forms.Button
    Friend WithEvents Macro20 As System.Windows.Forms.Button
    Friend WithEvents Macro21 As System.Windows.Forms.Button
    Friend WithEvents Macro23 As System.Windows.Forms.Button
    Friend WithEvents macroframe As System.Windows.Forms.GroupBox
    Friend WithEvents Macrosave As System.Windows.Forms.Button
    Friend WithEvents Label53 As System.Windows.Forms.Label
    ''' <summary>
    ''' Combo1 is a ListBox despite its name. ComboBox members such as DropDownStyle or Text editing
    ''' do not apply to it.
    ''' </summary>
    Friend WithEvents Combo1 As System.Windows.Forms.ListBox
    Friend WithEvents Macrotext As System.Windows.Forms.TextBox
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents MacroCaption As System.Windows.Forms.TextBox
    Friend WithEvents Label51 As System.Windows.Forms.Label
    ''' <summary>
    ''' A virtual object list view does not hold its rows itself. It asks its data source for each
    ''' row when that row must be drawn, so the row count must be set through that source.
    ''' </summary>
    Friend WithEvents VirtualObjectListView1 As BrightIdeasSoftware.VirtualObjectListView
    Friend WithEvents cmdSave4 As System.Windows.Forms.Button
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents GroupBox39 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbFilterWidth As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox38 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbDXP38BaudRate As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox37 As System.Windows.Forms.GroupBox
    Friend WithEvents DXP38NorInvTones1 As System.Windows.Forms.RadioButton
    Friend WithEvents DXP38NorInvTones0 As System.Windows.Forms.RadioButton
    Friend WithEvents Label76 As System.Windows.Forms.Label
    Friend WithEvents DXP38Shift As System.Windows.Forms.TextBox
    Friend WithEvents DXP38SpaceFreq As System.Windows.Forms.TextBox
    Friend WithEvents DXP38MarkFreq As System.Windows.Forms.TextBox
    Friend WithEvents Label75 As System.Windows.Forms.Label
    Friend WithEvents Label74 As System.Windows.Forms.Label
    Friend WithEvents GroupBox35 As System.Windows.Forms.GroupBox
    Friend WithEvents Label72 As System.Windows.Forms.Label
    Friend WithEvents Label69 As System.Windows.Forms.Label
    Friend WithEvents txtPTTOffDelay As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox36 As System.Windows.Forms.GroupBox
    Friend WithEvents Label73 As System.Windows.Forms.Label
    Friend WithEvents Label70 As System.Windows.Forms.Label
    Friend WithEvents txtSquelchLevel As System.Windows.Forms.TextBox
    Friend WithEvents Frame14 As System.Windows.Forms.GroupBox
    Friend WithEvents Label71 As System.Windows.Forms.Label
    Friend WithEvents Label68 As System.Windows.Forms.Label
    Friend WithEvents txtPTTDelay As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox40 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbDXP38RFGain As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox45 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox44 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbDXP38TuningInd As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox43 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbDXP38Echo As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox42 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbDXP38FSKPolarity As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox41 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbDXP38USOS As System.Windows.Forms.ComboBox
    Friend WithEvents cmdSave6 As System.Windows.Forms.Button
    Friend WithEvents cmbDXP38TuningindCenter As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox34 As System.Windows.Forms.GroupBox
    Friend WithEvents Label78 As System.Windows.Forms.Label
    Friend WithEvents Label77 As System.Windows.Forms.Label
    Friend WithEvents DefaultWindowScroll As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox46 As System.Windows.Forms.GroupBox
    Friend WithEvents Label81 As System.Windows.Forms.Label
    Friend WithEvents Label80 As System.Windows.Forms.Label
    Friend WithEvents Label79 As System.Windows.Forms.Label
    Friend WithEvents RTTYSpectUpperFrq As System.Windows.Forms.TextBox
    Friend WithEvents RTTYSpectLowerFrq As System.Windows.Forms.TextBox
    Friend WithEvents OtherSpectUpperFrq As System.Windows.Forms.TextBox
    Friend WithEvents OtherSpectLowerFrq As System.Windows.Forms.TextBox
    Friend WithEvents Label82 As System.Windows.Forms.Label
    Friend WithEvents chkGrabMasterandPrevCalls As System.Windows.Forms.CheckBox
    Friend WithEvents chkHighlighInsertion As System.Windows.Forms.CheckBox
    Friend WithEvents Option42 As System.Windows.Forms.RadioButton
    Friend WithEvents UseLoggedCalls As System.Windows.Forms.CheckBox
    Friend WithEvents UseTelnet As System.Windows.Forms.CheckBox
    Friend WithEvents UseCallHistory As System.Windows.Forms.CheckBox
    Friend WithEvents UseMasterscp As System.Windows.Forms.CheckBox
    Friend WithEvents chkDuelingCQStop As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Declared with the unqualified type name, unlike the fields above. It still needs
    ''' System.Windows.Forms to be imported to resolve.
    ''' </summary>
    Friend WithEvents chkStackAnotherGrabs As CheckBox

    ''' <summary>
    ''' Dim at class level gives Private access, the same as the explicit Private fields further
    ''' down. VB Long is 64-bit, and these start at 0 until assigned.
    ''' </summary>
    Dim base1 As Long
    Dim base12 As Long
    Dim base2 As Long
    Dim base22 As Long
    ''' <summary>
    ''' Public, so code outside the form can read or overwrite setname1 at any time. It is Nothing
    ''' until set.
    ''' </summary>
    Public setname1 As String

    ''' <summary>
    ''' A Long, so it cannot be used as an array index where Option Strict requires Integer without
    ''' a conversion. It starts at 0.
    ''' </summary>
    Dim macroindex As Long

    ''' <summary>
    ''' These TabPage references are plain Private fields, not WithEvents. Their events can only be
    ''' handled through AddHandler, not Handles clauses.
    ''' </summary>
    Private Tab1 As TabPage
    Private Tab2 As TabPage
    Private Tab3 As TabPage
    Private Tab4 As TabPage
    Private Tab5 As TabPage
    Private CWIDString As String
    Private NumMacros As Integer
    Private QTCtoSend As String

    ''' <summary>
    ''' Six separate Integer fields rather than an array, so code reaching them by level number must
    ''' name each one. All start at 0.
    ''' </summary>
    Private SigLevel0 As Integer
    Private SigLevel1 As Integer
    Private SigLevel2 As Integer
    Private SigLevel3 As Integer
    Private SigLevel4 As Integer
    Private SigLevel5 As Integer

    ''' <summary>
    ''' Dim here means Private. Each of these Integers starts at 0, so any division by one before it
    ''' is assigned throws DivideByZeroException.
    ''' </summary>
    Dim indicator As Integer
    Dim userDPI As Integer
    Dim oldPos As Integer
    ''' <summary>
    ''' Events raised by the StationClass instance reach handlers declared with Handles
    ''' stn.EventName. Replacing stn moves those handlers to the new instance, and setting it to
    ''' Nothing detaches them.
    ''' </summary>
    Friend WithEvents stn As StationClass


    ''' <summary>
    ''' GetDC returns a device context for the window's client area, or IntPtr.Zero on failure.
    ''' Passing a HandleRef keeps the owning managed object alive until the call returns. Each DC
    ''' obtained here must later be passed to ReleaseDC with the same window handle.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="GetDC")>
    Public Shared Function GetDC(ByVal hWnd As HandleRef) As IntPtr
    End Function

    ''' <summary>
    ''' nIndex selects which capability of the device context is reported, and the result is that
    ''' capability's integer value. The DC must still be valid, so call this between GetDC and
    ''' ReleaseDC.
    ''' </summary>
    <DllImport("gdi32.dll", EntryPoint:="GetDeviceCaps")>
    Public Shared Function GetDeviceCaps(ByVal hDC As IntPtr, ByVal nIndex As Integer) As Integer
    End Function

    ''' <summary>
    ''' Unlike GetDC, this takes a raw IntPtr window handle, so a caller holding a HandleRef passes
    ''' its Handle property. The return value is 1 when the DC was released and 0 when it was not.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="ReleaseDC")>
    Public Shared Function ReleaseDC(ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As Integer
    End Function

End Class
End Namespace
