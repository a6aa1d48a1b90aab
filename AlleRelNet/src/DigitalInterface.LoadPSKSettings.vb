' Prepares this digital-interface form for the sound-card (PSK-style) interface path. LoadPSKini
' first shuts down MMTTY if it is loaded for the current interface (1 or 2). It then reads saved
' settings into fields and menu check marks, shows or hides interface-specific controls, and
' styles the receive and transmit text boxes from AppStyler. Several settings keys carry
' MyInterfacenr as a suffix, so each interface instance keeps its own values.
' SetUpPSKInterfaceWindows runs only after all of this state is in place.
Imports System.Data.SQLite
Imports System.IO.Ports
Imports System.Math
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports AlleRel.Net.DigitalMMTYIo

Namespace AlleRel.Net
Partial Public Class DigitalInterface
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Supplies the colors and fonts used to style the receive, transmit and figures boxes during
    ''' loading.
    ''' </summary>
    Friend WithEvents AppStyler As ApplicationStyles

    Private normalFont As Font
    Public AltGBandmap As Boolean
    Public CallSignSpace As Boolean
    Private ClearGrabOnCQ As Boolean
    Private Dragging As Boolean
    Public GrabWindSortOrder As Short
    Private HoverMode As Boolean
    Private RtClicked As Boolean
    ''' <summary>
    ''' In LoadPSKini, indexes 0 to 4 and 6 are styled; index 6 is kept hidden and placed at the top
    ''' of RXWindowHolder.
    ''' </summary>
    Public rtfRX() As RichTextBox ' array for rx windows

    ''' <summary>
    ''' Held as text; a leading "B" or "A" read from settings is turned into "+" or "-" when loaded.
    ''' </summary>
    Private SFCFrequency As String
    Public ShortSquelchTail As Boolean


    Private Sub LoadPSKini()
        Try
            Dim index As Short
            Dim number As Integer
            Dim value As Object

            ' Only interfaces 1 and 2 have their own MMTTY-loaded flag, so any other number skips
            ' the shutdown.
            Select Case MyInterfacenr
                Case 1
                    If MMTTYLoaded1 = 1 Then
                        EndMMTTY(Me)
                    End If
                Case 2
                    If MMTTYLoaded2 = 1 Then
                        EndMMTTY(Me)
                    End If
            End Select

            mnumodedisplay4.Visible = False
            mnumodedisplay5.Visible = False
            mnumodedisplay6.Visible = False
            TinyFSKSetup.Visible = False

            FigsTxt.Visible = True

            TextHighlight = GetCYRETECSetting("DigitalTextHighlighting", "Foreground")
            TextColor = AppStyler.DiRxForeColor


            CallSignSpace = GetCYRETECSetting("DigitalSendSpaceonCallClick", False)
            GrabSpace = GetCYRETECSetting("DigitalSendSpaceonGrab", False)
            GrabnoDupes = GetCYRETECSetting("DigitalGrabnoDupes", False)
            GrabMasterandPrevCalls = GetCYRETECSetting("GrabMasterandPrevCalls", True)

            ' The key gets the interface number appended, e.g. "DIGrabWindSortOrder2" for
            ' interface 2, so each instance remembers its own sort order.
            GrabWindSortOrder = GetCYRETECSetting("DIGrabWindSortOrder" & MyInterfacenr, 0)
            ClearGrabOnCQ = GetCYRETECSetting("ClearGrabOnCQ", False)

            ' Passing the stored value to the menu handler applies the sort order as if the user
            ' had chosen it from the menu.
            mnuSortOrder_Click(GrabWindSortOrder)
            ShortSquelchTail = GetCYRETECSetting("PSKUseShortSquelchTail", False)

            DigitalCallStacking = GetCYRETECSetting("EnableDigCallstack", False)
            HighlightInsertionLine = GetCYRETECSetting("UseGreyInsertion", False)
            ' 0 = FIFO, 1 = LIFO, 2 = FIFO with mults first, 3 = disabled; any other value leaves
            ' the stack mode and menu unchanged.
            number = Val(GetCYRETECSetting("DCSLastInFirstOut", 3))
            Select Case number
                Case 0
                    ' Modes 0 to 2 take effect only when call stacking is enabled in settings.
                    If DigitalCallStacking = True Then
                        DigitalCallStackMode = CallStackMode.FIFO
                        mnuEnableDigCallstack_Click(0) ' turn on the stacking
                    End If
                Case 1
                    If DigitalCallStacking = True Then
                        DigitalCallStackMode = CallStackMode.LIFO
                        mnuEnableDigCallstack_Click(1) ' turn on the stacking
                    End If
                Case 2
                    If DigitalCallStacking = True Then
                        DigitalCallStackMode = CallStackMode.FIFOWithMultsFirst
                        mnuEnableDigCallstack_Click(2) ' turn on the stacking
                    End If
                Case 3
                    If DigitalCallStacking = False Then
                        DigitalCallStackMode = CallStackMode.Disabled
                        mnuEnableDigCallstack_Click(3)
                    End If
            End Select

            HoverMode = GetCYRETECSetting("UseHoverMode" & MyInterfacenr, False)
            ' The hover-mode flag is mirrored into the menu check mark so the menu matches the
            ' loaded state.
            Select Case HoverMode
                Case True
                    mnuHoverMode.Checked = True
                Case Else
                    mnuHoverMode.Checked = False
            End Select


            ' Text output is switched on through its menu handler rather than by setting a flag,
            ' so the handler's own side effects also run.
            If GetCYRETECSetting("DITextOutput" & MyInterfacenr, False) = True Then
                mnuTextOutput1_Click()
            End If

            ' The stored value may be "True"/"False" or a number; e.g. "True" gives 1, which
            ' enables DTA matching without the combo, while 2 also sets UseDTACombo.
            value = GetCYRETECSetting("UseMasterDTAFile", 0)
            If value = "True" Then number = 1
            If value = "False" Then number = 0
            If IsNumeric(value) Then number = value
            If number = 0 Then
                UseDTAFile = False
                UseDTACombo = False
            End If
            If number = 1 Then
                UseDTAFile = True
                UseTelnetMatch = GetCYRETECSetting("UseTelnetMatch", "False")
                UseCallHistoryMatch = GetCYRETECSetting("UseCallHistoryMatch", "False")
                UseMasterMatch = GetCYRETECSetting("UseMasterMatch", "False")
                UseLogMatch = GetCYRETECSetting("UseLogMatch", "False")
                UseDTACombo = False
            End If
            If number = 2 Then
                UseDTAFile = True
                UseTelnetMatch = GetCYRETECSetting("UseTelnetMatch", "False")
                UseCallHistoryMatch = GetCYRETECSetting("UseCallHistoryMatch", "False")
                UseMasterMatch = GetCYRETECSetting("UseMasterMatch", "False")
                UseLogMatch = GetCYRETECSetting("UseLogMatch", "False")
                UseDTACombo = True
            End If
            MasterDtaHighlightColor = AppStyler.MyCallSignColor
            ColorTranslator.FromWin32(Val(GetCYRETECSetting("MasterDtaHighlightColor ", 65535)))

            SFCEnabled1 = GetCYRETECSetting("DigitalSFCEnabled" & MyInterfacenr, False)
            SFCFrequency = CStr(GetCYRETECSetting("DigitalSFCFrequency" & MyInterfacenr, "0"))

            If mnuBringToForeground IsNot Nothing Then
                mnuBringToForeground.Checked = GetCYRETECSetting("DIBringToForground", False)
            End If



            FindinGarbage = GetCYRETECSetting("FindCallsinGarbage", False)

            ' Example: a stored "B150" becomes "+150" and "A150" becomes "-150".
            If Strings.Left(SFCFrequency, 1) = "B" Then SFCFrequency = Replace(SFCFrequency, "B", "+")
            If Strings.Left(SFCFrequency, 1) = "A" Then SFCFrequency = Replace(SFCFrequency, "A", "-")


            If mnuTextOutput IsNot Nothing Then
                mnuTextOutput.Visible = True
            End If

            If mnuOpenRXWindows IsNot Nothing Then
                mnuOpenRXWindows.Visible = True
            End If
            If mnuSendTextFile IsNot Nothing Then
                mnuSendTextFile.Visible = True
            End If
            ' Macro buttons 24 and 25 are hidden on this interface.
            Macro(24).Visible = False
            Macro(25).Visible = False
            If mnuSetupMMTTY IsNot Nothing Then
                mnuSetupMMTTY.Visible = False
            End If
            If mnuSound IsNot Nothing Then
                mnuSound.Visible = True
            End If
            mnuClearCommandWindow.Visible = False
            ' Runs after mnuSound was made visible, so Fldigi ends with the sound menu hidden;
            ' swapping the order would leave it shown.
            If InterfaceType = "Fldigi" Then
                mnuSound.Visible = False
            End If

            mnuNetOnOffwithRun.Visible = True
            mnuHoverMode.Visible = True
            Alignbtn.Visible = True
            Dragging = False


            cmdTX.Visible = True
            cmdAbort.Visible = True
            cmdTX.BackColor = SystemColors.Control
            ' FromWin32 reads the number as a Win32 COLORREF, not as an ARGB value.
            cmdAbort.BackColor = ColorTranslator.FromWin32(Val(&HC000))
            FldigiLockCtrl.Visible = False
            FldigiRevCtrl.Visible = False
            MMTTYHamDefault.Visible = False

            AppStyler.AdjustedFont(Name & MyInterfacenr, AppStyler.FixedFont)

            ' Receive windows 0 to 4 get the same font and back color, a 2000-character limit, and
            ' start holding a single carriage return. After the loop, hHW holds the handle of
            ' window 4.
            For index = 0 To 4
                rtfRX(index).Font = AppStyler.AdjustedFont(Name & MyInterfacenr, AppStyler.FixedFont)
                rtfRX(index).BackColor = AppStyler.DiRxBackColor
                rtfRX(index).MaxLength = 2000
                rtfRX(index).Text = vbCr
                hHW = rtfRX(index).Handle
            Next index

            rtfRX(6).Font = AppStyler.AdjustedFont(Name & MyInterfacenr, AppStyler.FixedFont)
            rtfRX(6).BackColor = AppStyler.DiRxBackColor
            rtfRX(6).MaxLength = 2000
            rtfRX(6).Text = vbCr
            rtfRX(6).Top = RXWindowHolder.Top
            rtfRX(6).Visible = False

            normalFont = AppStyler.AdjustedFont(Name & MyInterfacenr, AppStyler.FixedFont)

            ' Panel2 is placed 5 pixels above the bottom edge of the receive-window holder, so the
            ' two overlap slightly.
            Panel2.Top = RXWindowHolder.Top + RXWindowHolder.Height - 5
            Panel2.Left = 0
            FontSizer.Top = 0
            FontSizer.Visible = IsShowFontSizers
            ' Keeps the font sizer right-aligned with a 19-pixel margin from the form's width.
            FontSizer.Left = Width - FontSizer.Width - 19

            FigsText.BackColor = AppStyler.DiRxBackColor
            MouseOver.BackColor = FigsText.BackColor

            GetCYRETECSetting("Digiwindowfont", "Microsoft Sans Serif")
            number = Val(GetCYRETECSetting("Digiwindowfontsize", 10))


            ' The transmit box uses the regular style of the fixed font, unlike the receive boxes,
            ' which use the per-window adjusted font.
            rtfTX.Font = AppStyles.CreateOrGetFont(AppStyler.FixedFont, FontStyle.Regular)
            rtfTX.BackColor = AppStyler.DiRxBackColor
            FigsText.ForeColor = TextColor
            MouseOver.ForeColor = TextColor
            mnuAFCwithCQ.Checked = GetCYRETECSetting("AFC Toggle w/ CQ" & MyInterfacenr, "False")
            mnuNetOnOffwithRun.Checked = GetCYRETECSetting("Net Toggle w/ Run" & MyInterfacenr, "False")


            ' Each interface has its own auto-offset flag; when it is off, the radio's digital
            ' offset is reset to zero so no stale offset is used.
            Select Case MyInterfacenr
                Case 1
                    AutoTXOffset = GetCYRETECSetting("AutoTRXOfsetUpdate1", "False")
                    mnuAutoTRXUpdate.Checked = AutoTXOffset
                    If AutoTXOffset = False Then MyRadio.DigiOffset = 0
                Case 2
                    AutoTXOffset2 = GetCYRETECSetting("AutoTRXOfsetUpdate2", "False")
                    mnuAutoTRXUpdate.Checked = AutoTXOffset2
                    If AutoTXOffset2 = False Then MyRadio.DigiOffset = 0
            End Select


            AltGBandmap = GetCYRETECSetting("SendAltOwithAltG", False)
            ' RtClicked and the menu check mark are read from the same key, so they start out in
            ' agreement.
            RtClicked = GetCYRETECSetting("DigitalRightClick" & MyInterfacenr, False)
            mnuRtClick.Checked = GetCYRETECSetting("DigitalRightClick" & MyInterfacenr, False)

            AFCoffWithSP = GetCYRETECSetting("MMTTYTurnAFCoffWithSP", False)

            mnuTNC.Visible = False
            Tuningind.Visible = False
            ' Called last, so window setup sees every setting and visibility change made above.
            SetUpPSKInterfaceWindows()


        Catch ex As Exception
            ' Any exception ends loading at that point and goes to HandleError, leaving the
            ' remaining steps not done.
            HandleError(ex, "", "", "")
        End Try

    End Sub


End Class
End Namespace
