Imports System.Data.SQLite
Imports System.Runtime.InteropServices

Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits CYRETECBaseForm

#Region "Radio, station and window of this entry window"

    ''' <summary>
    ''' The station object whose events this window follows; set when the window loads.
    ''' </summary>
    Private WithEvents stn As StationClass

    ''' <summary>Draws the title bar; Nothing leaves the system's own.</summary>
    Private titleSvc As Services.TitleBarService

    ''' <summary>The radio this window works (radio 1 or 2).</summary>
    Friend Function MyRadio() As RadioInterface
        Return Station.RadioFor(RadioNr)
    End Function

    ''' <summary>The radio of the other entry window.</summary>
    Friend Function OtherRadio() As RadioInterface
        Return Station.RadioFor(OtherRadioNr(RadioNr))
    End Function

    ''' <summary>The entry window of the other radio (this window when there is only one).</summary>
    Friend Function OtherEntryWindow() As EntryWindow
        Return Station.OtherEntryWindow(RadioNr)
    End Function

    Private Sub SetupTitleBarService()
        If titleSvc Is Nothing Then titleSvc = New Services.TitleBarService(Me)
        ' The docked menu starts below the title the service draws at the top of the window.
        Padding = New Padding(0, titleSvc.TitleBarHeight, 0, 0)
        titleSvc.InvalidateTitleBar()
    End Sub

#End Region

#Region "Texts"

    ''' <summary>A text of the window's translation table (Me(key)).</summary>
    Private Function ResString(ByVal key As String) As String
        Return Me(key)
    End Function

    Private Const WM_SYSKEYDOWN As Integer = &H104

    ''' <summary>The character a key types without Shift ("=" for Oemplus), or "" for a key that types none.</summary>
    Private Shared Function KeyCodeToUnicode(ByVal key As Keys) As String
        Select Case key
            Case Keys.A To Keys.Z : Return ChrW(key)
            Case Keys.D0 To Keys.D9 : Return ChrW(key)
            Case Keys.NumPad0 To Keys.NumPad9 : Return ChrW(AscW("0"c) + (key - Keys.NumPad0))
            Case Keys.Space : Return " "
            Case Keys.Oemplus : Return "="
            Case Keys.OemMinus, Keys.Subtract : Return "-"
            Case Keys.Oemcomma : Return ","
            Case Keys.OemPeriod, Keys.Decimal : Return "."
            Case Keys.OemQuestion, Keys.Divide : Return "/"
            Case Keys.OemSemicolon : Return ";"
            Case Keys.OemQuotes : Return "'"
            Case Keys.OemOpenBrackets : Return "["
            Case Keys.OemCloseBrackets : Return "]"
            Case Keys.OemPipe, Keys.OemBackslash : Return "\"
            Case Keys.Oemtilde : Return "`"
            Case Keys.Multiply : Return "*"
            Case Keys.Add : Return "+"
            Case Else : Return ""
        End Select
    End Function

    ''' <summary>
    ''' Shows a message the user must acknowledge and writes it to the error log; with ShowInStatus
    ''' it also goes to the status bar.
    ''' </summary>
    Private Sub InvalidError(ByVal aMessage As String, ByVal aTitle As String, ByVal ShowInStatus As Boolean)
        LogError(aTitle & ": " & aMessage, "", True)
        If ShowInStatus Then ShowStatus(aMessage, True, False, RadioNr, False)
        MsgBox(aMessage, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, aTitle)
    End Sub

    ''' <summary>A message box that shows a text (used by the developer test menu).</summary>
    Private Sub MsgBoxForm(ByVal aText As Object, ByVal style As MsgBoxStyle, ByVal aTitle As Object, ByVal owner As Object)
        MsgBox(CStr(aText), style, If(aTitle Is Nothing, Text, CStr(aTitle)))
    End Sub

    ''' <summary>
    ''' A function-key text may use {WAVDIR} and {OPERATOR} only as whole macros; a brace left open
    ''' or a macro name broken by another brace makes the text invalid.
    ''' </summary>
    Private Shared Function IsValidFuncKeyText(ByVal aText As String) As Boolean
        If aText Is Nothing Then Return True
        Dim depth As Integer = 0
        For Each c As Char In aText
            If c = "{"c Then
                depth += 1
                If depth > 1 Then Return False
            ElseIf c = "}"c Then
                depth -= 1
                If depth < 0 Then Return False
            End If
        Next
        If depth <> 0 Then Return False
        For Each macroName In {"WAVDIR", "OPERATOR"}
            Dim pos As Integer = InStr(1, aText, macroName, CompareMethod.Text)
            Do While pos > 0
                If pos = 1 OrElse Mid(aText, pos - 1, 1) <> "{" OrElse Mid(aText, pos + macroName.Length, 1) <> "}" Then Return False
                pos = InStr(pos + 1, aText, macroName, CompareMethod.Text)
            Loop
        Next
        Return True
    End Function

    ''' <summary>
    ''' Whether a window of that name is open and shown.
    ''' </summary>
    Private Shared Function IsVisible(ByVal formName As String) As Boolean
        Dim f As Form = WindowNamed(formName)
        Return f IsNot Nothing AndAlso f.Visible
    End Function

    ''' <summary>A control of this window by name (searched through its containers), or Nothing.</summary>
    Private Function ControlNamed(ByVal aName As String, ByVal container As Control) As Control
        Dim where As Control = If(container, Me)
        If String.IsNullOrEmpty(aName) Then Return Nothing
        Dim found() As Control = where.Controls.Find(aName, True)
        Return If(found.Length > 0, found(0), Nothing)
    End Function

    ''' <summary>Size of a file in KB, 0 when it cannot be read.</summary>
    Private Shared Function GetSizeKB(ByVal path As String) As Long
        Try
            Return New IO.FileInfo(path).Length \ 1024
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>The file name of a path ("" for "").</summary>
    Private Shared Function FileName(ByVal path As String) As String
        If String.IsNullOrEmpty(path) Then Return ""
        Return IO.Path.GetFileName(path)
    End Function

    ''' <summary>
    ''' A legacy database can be converted only when the file is there and is an Access (.mdb)
    ''' database.
    ''' </summary>
    Private Shared Function CheckForRequiredFile(ByVal path As String) As Boolean
        Return IsFilePathValid(path) AndAlso String.Equals(IO.Path.GetExtension(path), ".mdb", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>The sound card number a radio's messages are played on.</summary>
    Private Shared Function GetTxAudioDeviceNumber(ByVal aRadioNr As Integer) As Integer
        Return If(aRadioNr = 2, TXNaudioCard2, TXNaudioCard1)
    End Function

    ''' <summary>
    ''' The sound options of "Audio Type Option" (SO2RNaudioOption) as SetWavePlayerDeviceNr pans
    ''' them: one mono card, one card left/right, a card per radio.
    ''' </summary>
    Private Enum DualWinradioAudio As Integer
        MIX_ONE_AUDIODEVICE = 1
        RADIO1_LEFT_RADIO2_RIGHT = 2
        EACH_RADIO_OWN_AUDIODEVICE = 3
        RADIO1_RIGHT_RADIO2_LEFT = 4
    End Enum

#End Region

#Region "Native focus calls"

    <DllImport("user32.dll", EntryPoint:="GetWindowThreadProcessId")>
    Private Shared Function NativeGetWindowThreadProcessId(ByVal hWnd As IntPtr, ByVal lpdwProcessId As IntPtr) As UInteger
    End Function

    <DllImport("user32.dll", EntryPoint:="AttachThreadInput")>
    Private Shared Function NativeAttachThreadInput(ByVal idAttach As UInteger, ByVal idAttachTo As UInteger, ByVal fAttach As Boolean) As Boolean
    End Function

    <DllImport("user32.dll", EntryPoint:="SetActiveWindow")>
    Private Shared Function NativeSetActiveWindow(ByVal hWnd As IntPtr) As IntPtr
    End Function

    Private Shared Function GetForegroundWindow() As IntPtr
        Return SafeNativeMethods.GetForegroundWindow()
    End Function

    ''' <summary>The thread of a window; 0 where the system has no such call.</summary>
    Private Shared Function GetWindowThreadProcessId(ByVal hWnd As IntPtr, ByVal processId As Object) As UInteger
        Try
            Return NativeGetWindowThreadProcessId(hWnd, IntPtr.Zero)
        Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
            Return 0
        End Try
    End Function

    Private Shared Sub AttachThreadInput(ByVal threadA As UInteger, ByVal threadB As UInteger, ByVal attach As Boolean)
        If threadA = 0 OrElse threadB = 0 OrElse threadA = threadB Then Return
        Try
            NativeAttachThreadInput(threadA, threadB, attach)
        Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
        End Try
    End Sub

    ''' <summary>Makes a window of this program the active one (Form.Activate where the system call is missing).</summary>
    Private Shared Sub SetActiveWindow(ByVal hWnd As IntPtr)
        Try
            NativeSetActiveWindow(hWnd)
        Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
            Dim f As Control = Control.FromHandle(hWnd)
            If TypeOf f Is Form Then DirectCast(f, Form).Activate()
        End Try
    End Sub

#End Region


#Region "Call frame and call box"

    ''' <summary>
    ''' Shows a call (a spot at the frequency, the top of the stack) or a marker ("CQ-Frequency",
    ''' "QuickEdit") in the frame of the call box; "" empties it. With a spot its comment becomes
    ''' the frame's tool tip; IsStatus also puts the spot in the status bar. Unless noSCP, a call
    ''' goes to the check window.
    ''' </summary>
    Friend Sub SetCallFrame(ByVal aText As String, ByVal p As PacketSpot, ByVal IsStatus As Boolean, ByVal noSCP As Boolean)
        InvokeIfRequired(Me, Sub()
                                 If CalFrame.Text <> aText Then CalFrame.Text = aText
                                 If aText = "CQ-Frequency" Then CalFrame.ForeColor = AppStyler.CQColor
                                 If aText = "" Then CalFrame.ForeColor = ForeColorFor(CalFrame.BackColor)
                                 ToolTip1.SetToolTip(CalFrame, If(p Is Nothing, "", p.Spotter & " " & p.SpotComment))
                                 If IsStatus AndAlso p IsNot Nothing Then ShowStatus(p.CallSign & " " & Format(p.Freq, "0.0") & " " & p.SpotComment, False, False, RadioNr, False)
                                 If Not noSCP AndAlso IsUsableCallStr(aText) AndAlso Len(CallSign.Text) = 0 Then
                                     Station.RaiseStoreCallsignForSCP(CallFrameCall(), "")
                                 End If
                                 Station.RaiseCallFrameChanged(aText)
                             End Sub)
    End Sub

    ''' <summary>The call shown in the call frame ("" for a marker or an empty frame).</summary>
    Private Function CallFrameCall() As String
        If Not IsUsableCallStr(CalFrame.Text) Then Return ""
        Return Trim(FirstToken(Trim(CalFrame.Text), " "))
    End Function

    ''' <summary>The frame markers that are no call.</summary>
    Private Shared Function IsSpecialCallText(ByVal aText As String) As Boolean
        Select Case Trim(aText)
            Case "CQ-Frequency", "QuickEdit", "Busy", "Stacked"
                Return True
        End Select
        Return False
    End Function

    ''' <summary>A frame text that holds a call (not empty and no marker).</summary>
    Private Shared Function IsUsableCallStr(ByVal aText As String) As Boolean
        Return Len(Trim(aText)) >= MinCallSignLen AndAlso Not IsSpecialCallText(aText)
    End Function

    ''' <summary>
    ''' Space in the call box: the call is taken from the frame when the box is empty, the default
    ''' reports and history go in (TabPressed), and the cursor moves to the next exchange box.
    ''' With spacemacro the frame's call is taken even in search and pounce.
    ''' </summary>
    Public Sub SpacePressed(ByVal spacemacro As Boolean)
        Try
            TabPressed(CallSign, spacemacro)
            If QTCMode = "QSO" Then
                NextTab(CallSign)
            End If
            HighlightNextButton()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>A call missing from the issued calls of its country (US or VE) is reported in the status bar.</summary>
    Private Sub CallValidMessage(ByVal country As String, ByVal aCall As String)
        ShowStatus(aCall & " is not an issued " & country & " call", True, False, RadioNr, False)
    End Sub

    ''' <summary>
    ''' The contact of this window is brought up to the boxes and the radio: dupe and mult state,
    ''' colours of the call box and the dupe mark. ShowInStatus puts the country in the status bar.
    ''' </summary>
    Private Sub UpdateContactInfo(ByVal IsCallChanged As Boolean, ByVal ShowInStatus As Boolean)
        Try
            If ct Is Nothing Then Exit Sub
            If ReEditRadioNr <> RadioNr Then ct.UpdateContactInfoOn(MyRadio())
            If Len(ct.CallSign) = 0 Then
                lbl_Dupe.Visible = False
                Exit Sub
            End If
            If IsCallChanged Then
                ct.CountryPrefix = ""
                ct.Country.FindCountry(ct.CallSign)
                ct.CountryPrefix = ct.Country.CountryPrefix
            End If
            Dim isDupe As Boolean = ct.IsDupe()
            lbl_Dupe.Visible = isDupe AndAlso ReEditRadioNr <> RadioNr
            If isDupe Then
                SetDupeColor()
            Else
                SetMultColor(False)
            End If
            RefreshDupeSplitQTCLabel()
            If ShowInStatus AndAlso IsCallChanged Then ShowStatus(ct.Country.CountryDescription(False), False, False, RadioNr, False)
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>A contest rule changed the contact; the boxes are filled again from it.</summary>
    Private Sub UpdateContactInfoFromContact(ByVal c As Contact)
        Station.CurrentContest.UpdateContactInfoFromContact(c, Exchange1Text)
        UpdateContactInfo(False, False)
    End Sub

    ''' <summary>The call box and frame in the dupe colour.</summary>
    Private Sub SetDupeColor()
        CallSign.ForeColor = AppStyler.DupeColor
        Exchange1Text.ForeColor = AppStyler.DupeColor
    End Sub

    ''' <summary>
    ''' The call box in the colour of its value: multi-mult, mult, a plain contact, or (when not
    ''' workable) the dupe colour. UseCached takes the count the contact last worked out.
    ''' </summary>
    Friend Sub SetMultColor(ByVal UseCached As Boolean)
        If ct Is Nothing OrElse Len(ct.CallSign) = 0 Then Exit Sub
        Dim count As Integer = ct.MultCount()
        Dim aColor As Color
        Select Case True
            Case count > 1 : aColor = AppStyler.MultiMultColor
            Case count = 1 : aColor = AppStyler.MultColor
            Case Not ct.IsWorkable() : aColor = AppStyler.DupeColor
            Case Else : aColor = AppStyler.QColor
        End Select
        CallSign.ForeColor = aColor
        Exchange1Text.ForeColor = aColor
    End Sub

    ''' <summary>
    ''' A change of the call box: the contact takes the call, its dupe and mult state are worked
    ''' out, the check window and the band panel follow.
    ''' </summary>
    Private Sub DecideJSON()
        Dim aCall As String = UCase(Trim(CallSign.Text))
        LastChgWasCallSign = (ActiveControl Is CallSign)
        If ct Is Nothing OrElse aCall = ct.CallSign Then Exit Sub
        ct.CallSign = aCall
        IsExchangeAlreadySent = IsExchangeAlreadySent AndAlso Len(aCall) > 0
        OKCall.Visible = False
        UpdateContactInfo(True, Len(aCall) > 2)
        RaiseReadyForSuperCheckPartialEvent()
        If Len(aCall) > 2 Then
            ShowNeededMultsForContest()
        Else
            ClearBandPanelLabelColors(True)
        End If
        HighlightNextButton()
    End Sub

    ''' <summary>
    ''' Names and states of the calls the call history knows, read once when a contest exchanges
    ''' both (FillInNamestate takes them); Nothing otherwise.
    ''' </summary>
    Private BigStates As Dictionary(Of String, String())
    Private LastChgWasCallSign As Boolean

    ''' <summary>Name and state of the call box's call go into empty Name and Section boxes.</summary>
    Private Sub FillInNamestate()
        Dim entry As String() = Nothing
        If Not BigStates.TryGetValue(UCase(Trim(CallSign.Text)), entry) Then Exit Sub
        If NameText.Visible AndAlso Len(NameText.Text) = 0 AndAlso Len(entry(0)) > 0 Then NameText.Text = entry(0)
        If SectionText.Visible AndAlso Len(SectionText.Text) = 0 AndAlso Len(entry(1)) > 0 Then SectionText.Text = entry(1)
    End Sub

    ''' <summary>
    ''' Reads the names and states of the call history when the contest shows both a Name and a
    ''' Section box and call history lookup is on; forgets them otherwise.
    ''' </summary>
    Private Sub LoadNamesAndStates()
        BigStates = Nothing
        If Not (IsCallHistoryLookup AndAlso shownEntryBoxes.Contains(NameText) AndAlso shownEntryBoxes.Contains(SectionText)) Then Exit Sub
        Dim states As New Dictionary(Of String, String())(StringComparer.OrdinalIgnoreCase)
        Using rdr As SQLiteDataReader = AdminDb.ExecuteQuery("SELECT Call, Name, State, Sect from CallHist")
            While rdr.Read()
                Dim stateOrSect As String = TrimNullsOk(rdr("State"))
                If Len(stateOrSect) = 0 Then stateOrSect = TrimNullsOk(rdr("Sect"))
                states(CStr(rdr("Call"))) = {TrimNullsOk(rdr("Name")), stateOrSect}
            End While
        End Using
        BigStates = states
    End Sub

    Private Sub Callsign_Gotfocus(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles CallSign.GotFocus
        Station.FocusWindowNr = RadioNr
        SetTextBoxBackColor(Me, CallSign)
        OKCall.BackColor = CallSign.BackColor
        SetSerialNumber()
        LastControl = CallSign
        lastFocussedEntryTextBox = CallSign
        If SelectEntireCallsign Then
            CallSign.SelectAll()
            SelectEntireCallsign = False
        End If
        HighlightNextButton()
    End Sub

    ''' <summary>
    ''' Typing in the call box: space takes the call (SpacePressed); letters are upper-cased and
    ''' characters that cannot be in a call are dropped; a digital interface sees the key.
    ''' </summary>
    Friend Sub CallSign_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles CallSign.KeyPress
        Dim KeyAscii As Integer = AscW(eventArgs.KeyChar)
        If KeyAscii = 32 Then
            eventArgs.Handled = True
            If Not IsExchangeInCallSign() Then
                SpacePressed(False)
                Exit Sub
            End If
            eventArgs.Handled = False
        ElseIf KeyAscii >= 32 Then
            eventArgs.KeyChar = Char.ToUpperInvariant(eventArgs.KeyChar)
            If IsBasicBadChar(eventArgs.KeyChar) Then
                eventArgs.Handled = True
                Exit Sub
            End If
        End If
        LastChgWasCallSign = True
        If IsDigital() Then DigitalLoggerIf.DIO_EntryWindowCallSign_KeyPress(KeyAscii)
    End Sub

    ''' <summary>The operator logs the exchange in the call box after a space (CallSign_TextChanged splits it off).</summary>
    Private Function IsExchangeInCallSign() As Boolean
        Return stn IsNot Nothing AndAlso stn.CurrentOp IsNot Nothing AndAlso stn.CurrentOp.LogExchangeInCallSign
    End Function

    ''' <summary>The first call of the Log window's search is forgotten, and with it the highlight.</summary>
    Private Sub ClearFoundCall()
        NeededQ = Nothing
        Dim logWindow As Log = TryCast(WindowNamed("Log"), Log)
        If logWindow IsNot Nothing Then logWindow.FindNextCall("No call")
    End Sub

#End Region

#Region "Entry boxes"

    ''' <summary>Focus on an entry box: this radio gets the focus, the box its colour and its text selected.</summary>
    Private Sub EntryBox_GotFocus(ByVal box As TextBox)
        Station.FocusWindowNr = RadioNr
        SetTextBoxBackColor(Me, box)
        SetSerialNumber()
        LastControl = box
        lastFocussedEntryTextBox = box
        box.SelectionStart = 0
        box.SelectionLength = Len(box.Text)
        HighlightNextButton()
    End Sub

    ''' <summary>Leaving an entry box resets its colour (with two keyboards only in the window that has the focus).</summary>
    Private Sub EntryBox_LostFocus(ByVal box As TextBox)
        If Not Two_Keyboards OrElse Station.FocusWindowNr = RadioNr Then SetTextBoxBackColor(Me, box)
    End Sub

    ''' <summary>Space moves to the next box; other keys are upper-cased, and marked as typed exchange.</summary>
    Private Sub EntryBox_KeyPress(ByVal box As TextBox, ByVal eventArgs As KeyPressEventArgs, Optional ByVal IsDigitsOnly As Boolean = False)
        Dim KeyAscii As Integer = AscW(eventArgs.KeyChar)
        If KeyAscii = 32 Then
            eventArgs.Handled = True
            NextTab(box)
            Exit Sub
        End If
        If KeyAscii < 32 Then Exit Sub
        If IsDigitsOnly Then
            If InStr(ct.Mode, "CW") > 0 Then KeyAscii = CutNumberConv(CShort(KeyAscii))
            If KeyAscii < 48 OrElse KeyAscii > 57 Then
                eventArgs.Handled = True
                Exit Sub
            End If
            eventArgs.KeyChar = ChrW(KeyAscii)
        Else
            eventArgs.KeyChar = Char.ToUpperInvariant(eventArgs.KeyChar)
        End If
        IsTypedExchange = True
    End Sub

    Private Sub GridSquareText_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles GridSquareText.GotFocus
        EntryBox_GotFocus(GridSquareText)
    End Sub

    Private Sub GridSquareText_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles GridSquareText.LostFocus
        EntryBox_LostFocus(GridSquareText)
        GridSquareEntered = GridSquareText.Text
    End Sub

    Private Sub GridSquareText_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles GridSquareText.KeyPress
        If Char.IsLetterOrDigit(e.KeyChar) OrElse AscW(e.KeyChar) <= 32 Then
            EntryBox_KeyPress(GridSquareText, e)
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>A grid square typed: the contact takes it and, once it is a whole grid, the bearing to it shows.</summary>
    Private Sub GridSquareText_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles GridSquareText.TextChanged
        Dim grid As String = UCase(Trim(GridSquareText.Text))
        If grid = ct.GridSquare Then Exit Sub
        ct.GridSquare = grid
        If Not IsFormloadComplete Then Exit Sub
        If Station.CurrentContest.SCPTextBoxName() = "GRIDSQUARE" Then OKExch.Visible = False
        UpdateContactInfo(False, False)
        If IsValidGridCheck(grid, grid.Length) Then SetBearingText("", False)
        If Not IgnoreScpCalls Then RaiseReadyForSuperCheckPartialEvent()
        If Len(CallSign.Text) > 2 Then ShowNeededMultsForContest()
    End Sub

    Private Sub SectionText_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles SectionText.GotFocus
        EntryBox_GotFocus(SectionText)
    End Sub

    Private Sub SectionText_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles SectionText.LostFocus
        EntryBox_LostFocus(SectionText)
    End Sub

    Private Sub SectionText_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles SectionText.KeyPress
        EntryBox_KeyPress(SectionText, e)
    End Sub

    ''' <summary>Leaving the section box: a section that is no valid state or section shows a warning.</summary>
    Private Sub SectionText_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles SectionText.Leave
        Dim sect As String = Trim(SectionText.Text)
        If Len(sect) > 0 AndAlso Not IsValidStateOrSection(sect) Then
            ShowStatus(sect & " ?", True, False, RadioNr, False)
            ErrorMsgDisplayedClearIt = True
        End If
    End Sub

    Private Sub SntNrText_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles SntNrText.GotFocus
        EntryBox_GotFocus(SntNrText)
    End Sub

    Private Sub SntNrText_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles SntNrText.LostFocus
        EntryBox_LostFocus(SntNrText)
    End Sub

    Private Sub SntNrText_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles SntNrText.KeyPress
        EntryBox_KeyPress(SntNrText, e, True)
    End Sub

    ''' <summary>The number sent: a changed one goes to the contact (in QTC traffic it counts the QTCs).</summary>
    Private Sub SntNrText_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SntNrText.TextChanged
        Dim nr As Integer = CInt(Val(SntNrText.Text))
        If nr = ct.SentNR Then Exit Sub
        If nr > 0 OrElse Len(SntNrText.Text) = 0 Then ct.SentNR = nr
        If IsFormloadComplete Then UpdateContactInfo(False, False)
    End Sub

    Private Sub SNTText_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles SNTText.LostFocus
        EntryBox_LostFocus(SNTText)
    End Sub

    Private Sub SNTText_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SNTText.TextChanged
        Dim NewValue As String = Trim(SNTText.Text)
        If NewValue <> ct.SNT Then
            ct.SNT = NewValue
            If IsFormloadComplete Then UpdateContactInfo(False, False)
        End If
    End Sub

    Private Sub SSExchange_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles SSExchange.GotFocus
        Station.FocusWindowNr = RadioNr
        SetTextBoxBackColor(Me, SSExchange)
        SetSerialNumber()
        LastControl = SSExchange
        lastFocussedEntryTextBox = SSExchange
        ' The cursor goes behind what is there, so the exchange is typed on.
        SSExchange.SelectionStart = Len(SSExchange.Text)
        HighlightNextButton()
    End Sub

    ''' <summary>The SS exchange takes spaces between its parts; letters are upper-cased.</summary>
    Private Sub SSExchange_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles SSExchange.KeyPress
        If AscW(e.KeyChar) >= 32 Then
            e.KeyChar = Char.ToUpperInvariant(e.KeyChar)
            IsTypedExchange = True
        End If
    End Sub

    ''' <summary>The whole SS exchange is parsed by the contest into the contact's parts.</summary>
    Private Sub SSExchange_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SSExchange.TextChanged
        Dim exch As String = Trim(SSExchange.Text)
        If exch = ct.Exchange1 Then Exit Sub
        ct.Exchange1 = exch
        If Not IsFormloadComplete Then Exit Sub
        Station.CurrentContest.Exchange1Changed(ct, SSExchange)
        SetMultColor(False)
        UpdateContactInfo(False, False)
        If Len(CallSign.Text) > 2 Then ShowNeededMultsForContest()
    End Sub

    Private Sub MiscText_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles MiscText.GotFocus
        EntryBox_GotFocus(MiscText)
    End Sub

    Private Sub MiscText_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles MiscText.KeyPress
        EntryBox_KeyPress(MiscText, e)
    End Sub

    Private Sub NameText_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles NameText.TextChanged
        Dim NewValue As String = Trim(NameText.Text)
        If NewValue = ct.Name Then Exit Sub
        ct.Name = NewValue
        If Not IsFormloadComplete Then Exit Sub
        UpdateContactInfo(False, False)
        If Not IgnoreScpCalls Then RaiseReadyForSuperCheckPartialEvent()
    End Sub

    Private Sub PowerText_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles PowerText.LostFocus
        EntryBox_LostFocus(PowerText)
    End Sub

    Private Sub PowerText_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PowerText.TextChanged
        Dim NewValue As String = Trim(PowerText.Text)
        If NewValue = ct.Power Then Exit Sub
        ct.Power = NewValue
        If Not IsFormloadComplete Then Exit Sub
        UpdateContactInfo(False, False)
        If Len(CallSign.Text) > 2 Then ShowNeededMultsForContest()
    End Sub

    Private Sub CommentText_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CommentText.TextChanged
        ct.Comment = CommentText.Text
    End Sub

    ''' <summary>A change of the section box is taken by the contest (ProcessSectionChange).</summary>
    Private Sub SectionText_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SectionText.TextChanged
        If IsFormloadComplete Then DoWhileSuspendLayout(Me, AddressOf ProcessSectionChange) Else ct.Sect = Trim(SectionText.Text)
    End Sub

    ''' <summary>Alt+-: the grid square box is shown (or hidden again) in contests that do not ask for it.</summary>
    Private IsGridToggledOn As Boolean

    Private Sub ToggleGrid()
        IsGridToggledOn = Not IsGridToggledOn
        ShowEntryControls()
        If IsGridToggledOn AndAlso GridSquareText.Visible Then GridSquareText.Focus()
    End Sub

#End Region

#Region "Send buttons and function keys"

    ''' <summary>
    ''' The twelve function-key buttons join the send-button list and their click (send) and mouse
    ''' (right click: edit) handlers; done once per window.
    ''' </summary>
    Private Sub ConfigureControls()
        If SendBtn.Count = 0 Then
            For Each b As Button In {_sendBtn_0, _sendBtn_1, _sendBtn_2, _sendBtn_3, _sendBtn_4, _sendBtn_5, _sendBtn_6, _sendBtn_7, _sendBtn_8, _sendBtn_9, _sendBtn_10, _sendBtn_11}
                SendBtn.AddExistingBox(b)
                AddHandler b.Click, AddressOf EWSendBtn_OnClick
                AddHandler b.MouseDown, AddressOf mnu_EditSendButtons_Click
            Next
        End If
        RunLabel.Text = If(RunBox.Checked, "Ru", "SP")
        ShowQuestionMark.Checked = IsShowQuestionMark
        SetControlFonts(Me)
    End Sub

    ''' <summary>A function-key button sends its message, as the key does.</summary>
    Private Sub EWSendBtn_OnClick(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        For i As Short = 0 To CShort(SendBtn.Count - 1)
            If SendBtn(i) Is eventSender Then
                SendInfo(i, "")
                Exit For
            End If
        Next
        If LastControl IsNot Nothing AndAlso LastControl.Visible Then LastControl.Focus()
    End Sub

    ''' <summary>A right click on a function-key button opens the function keys of the mode for editing.</summary>
    Private Sub mnu_EditSendButtons_Click(ByVal eventSender As Object, ByVal eventArgs As MouseEventArgs)
        If eventArgs.Button = MouseButtons.Right Then FunctionKeyEditor()
    End Sub

    ''' <summary>Alt+K: the function keys of the mode in use (CW, phone or digital).</summary>
    Private Sub FunctionKeyEditor()
        Select Case CStr(ModeClass.ContactMode(RadioNr))
            Case "CW", "CW-R"
                EditCWSendButtons()
            Case "USB", "LSB", "SSB", "AM", "FM"
                EditSSBSendButtons()
            Case ""
                MsgBox(Me("CANTOPENFNKEYEDITOR"), MsgBoxStyle.Exclamation)
            Case Else
                EditRttySendButtons()
        End Select
    End Sub

    Private Sub EditCWSendButtons()
        EditSendButtons("CWBUTTON", "CW Function Keys")
    End Sub

    Private Sub EditSSBSendButtons()
        EditSendButtons("SSBBUTTON", "SSB Function Keys")
    End Sub

    Private Sub EditRttySendButtons()
        EditSendButtons("RTTYBTN", "Digital Function Keys")
    End Sub

    ''' <summary>The function-key editor of one macro set; the buttons load again after a save.</summary>
    Private Sub EditSendButtons(ByVal macroType As String, ByVal title As String)
        IsResetRadios = True
        Dim editor As New Global.AlleRel.Net.FunctionKeyEditor(macroType, title)
        editor.ShowDialog(Me)
        LoadButtons(False, True)
    End Sub

    ''' <summary>
    ''' On a voice keyer at the parallel port, message Index+1 (F1 to F4) is started by pulsing its
    ''' pin (pins 6 to 9); IsShowStatus names the message in the status bar.
    ''' </summary>
    Private Sub SetDVKPin(ByVal Index As Short, ByVal IsShowStatus As Boolean)
        If Index < 0 OrElse Index > 3 Then Exit Sub
        Dim port As PrinterPort = MyRadio().RadioControlPort
        If port Is Nothing Then Exit Sub
        Dim pin As Short = CShort(6 + Index)
        port.PinSet(pin, True)
        sSleep(100)
        port.PinSet(pin, False)
        If IsShowStatus Then ShowStatus("DVK F" & (Index + 1), False, False, RadioNr, False)
    End Sub

    ''' <summary>
    ''' Ctrl+Alt+F1 to F4: records message n of the voice keyer (a two-radio controller's keyer, or
    ''' the one at the parallel port); pressed again, or Esc, it ends the recording.
    ''' </summary>
    Private Sub RecDVKPulse(ByVal n As Short)
        If DvkRecording Then
            DvkRecording = False
            If Not CYRETECPorts.SetDVK(RadioNr, 0) Then
                Dim port As PrinterPort = MyRadio().RadioControlPort
                If port IsNot Nothing Then
                    port.PinSet(2, True)
                    sSleep(100)
                    port.PinSet(2, False)
                End If
            End If
            ShowStatus(Me("DVKRECENDED"), False, False, RadioNr, False)
            Exit Sub
        End If
        If Not CYRETECPorts.SetDVK(RadioNr, CShort(-n)) Then
            If Not IsDVKActive(RadioNr) Then Exit Sub
            Dim port As PrinterPort = MyRadio().RadioControlPort
            If port Is Nothing Then Exit Sub
            ' Holding pin 2 while the message pin is pulsed starts recording on the keyer.
            port.PinSet(2, True)
            SetDVKPin(CShort(n - 1), False)
            port.PinSet(2, False)
        End If
        DvkRecording = True
        ShowStatus(Me("RECDVK1") & n, False, False, RadioNr, False)
    End Sub

#End Region

#Region "Sending, repeat and PTT"

    ''' <summary>
    ''' Ends the playing of a voice message: when it has finished (or StopNow), the watch on it
    ''' stops and the end of sending is handled as for CW; StopNow also stops the sound.
    ''' </summary>
    Private Sub CheckOnWavFile(ByVal StopNow As Boolean)
        If Not StopNow AndAlso NAudioPlayer.IsNAudioPlaying Then Exit Sub
        LoggerAudioTimer.Enabled = False
        If StopNow Then
            If NAudioPlayer.IsNAudioPlaying Then NAudioPlayer.WavePlayerStop()
            Station.SetXmit(False)
        Else
            CWPort.RaiseStoppedSending()
        End If
        SetDotColors(False)
    End Sub

    Private Sub LoggerAudioTimer_Timer(ByVal sender As Object, ByVal e As EventArgs) Handles LoggerAudioTimer.Tick
        CheckOnWavFile(False)
    End Sub

    ''' <summary>
    ''' The CQ of the repeat (or of dueling CQs) goes out again, unless something was typed or the
    ''' repeat was stopped. A tag with 32 or 64 added is a dueling CQ, sent by the other radio.
    ''' </summary>
    Private Sub RepeatTimer_Timer(ByVal sender As Object, ByVal e As EventArgs) Handles RepeatTimer.Tick
        RepeatTimer.Enabled = False
        Dim tagValue As Integer = CInt(Val(RepeatTimer.Tag))
        If tagValue < 0 Then Exit Sub
        If Len(CallSign.Text) > 0 OrElse IsDontStartAnotherCQ OrElse IsSending Then
            RepeatTimer.Tag = "-1"
            Exit Sub
        End If
        If MaxCQEndTime > 0 AndAlso Now.Ticks > MaxCQEndTime Then
            StopRepeat()
            Exit Sub
        End If
        Dim messageIndex As Short = CShort(tagValue And 31)
        If (tagValue And 96) <> 0 Then
            Station.SwapRadios()
            Station.EntryWindowFor(Station.ActiveRadio.RadioNr).SendInfo(messageIndex, "")
        Else
            CurrentCQCounter += 1
            SendInfo(messageIndex, "")
        End If
    End Sub

    ''' <summary>Switches to search and pounce when the CQ of the run is over.</summary>
    Private Sub DeleteCQIfNecessary()
        If RunBox.CheckState = CheckState.Checked Then Exit Sub
        StopRepeat()
        If CalFrame.Text = "CQ-Frequency" Then SetCallFrame("", Nothing, False, False)
    End Sub

    ''' <summary>
    ''' The Running box was switched by the user: run or search-and-pounce colours, the CQ
    ''' frequency marked (running) or the repeat stopped (S&amp;P), and the networked stations told.
    ''' </summary>
    Private Sub RunBoxClick()
        If RunBox.CheckState = CheckState.Checked Then
            RunLabel.Text = "Ru"
            RunBox.ForeColor = Color.Blue
            SetTextBoxesBackColor(Color.White)
            If Len(CallSign.Text) = 0 Then
                Packet.AddCQLiteralRowAndSpot(MyRadio.Frequency, "Local spot " & ModeClass.ContactMode(RadioNr, -1), MyRadio.SplitFrequency, Station.MyCall, True, True)
                SetCallFrame("CQ-Frequency", Nothing, False, False)
            End If
        Else
            RunLabel.Text = "SP"
            RunBox.ForeColor = Color.Black
            SetTextBoxesBackColor(AppStyles.GridMainColor)
            StopRepeat()
            If CalFrame.Text = "CQ-Frequency" Then SetCallFrame("", Nothing, False, False)
        End If
        btnRun.Checked = RunBox.Checked
        btnSP.Checked = Not RunBox.Checked
        LoadButtons(False, True, True)
        If IsMultiUser AndAlso MultiOpMgr IsNot Nothing Then MultiOpMgr.SendStatus(RunBox.CheckState)
    End Sub

    ''' <summary>
    ''' The RTTY engine of this radio's digital interface follows the Running box: its NET is
    ''' switched off while running and on for search and pounce (when set to follow Run), and with
    ''' "AFC off with S&amp;P" the AFC runs only while running.
    ''' </summary>
    Friend Sub DigitalRunboxChange()
        If RunBox.CheckState = CheckState.Checked Then
            DigitalLoggerIf.DIO_SetMMTTYNetOff(RadioNr)
            If DigitalMMTYIo.AFCoffWithSP Then DigitalLoggerIf.DIO_SetMMTTYAFCon(RadioNr)
        ElseIf RunBox.CheckState = CheckState.Unchecked Then
            DigitalLoggerIf.DIO_SetMMTTYNetOn(RadioNr)
            If DigitalMMTYIo.AFCoffWithSP Then DigitalLoggerIf.DIO_SetMMTTYAFC(RadioNr)
        End If
    End Sub

    ''' <summary>The foot switch or Alt+T keys the transmitter; released (or a band lockout) it receives.</summary>
    Private Sub AltT_True()
        If IsMultiUser AndAlso MultiOpMgr IsNot Nothing Then
            Station.SetXmit(True, MultiOpMgr.MyStation.Operator_Renamed)
        Else
            Station.SetXmit(True, "")
        End If
        If IsDigital() Then DigitalLoggerIf.DIO_SetTX()
        MyRadio.isRX = False
        Station.ActiveRadio.IsRx = False
    End Sub

    Private Sub AltTRoutine()
        If FSBandLockout OrElse Not Station.ActiveRadio.isRX Then
            AltT_False()
        Else
            AltT_True()
        End If
        SetDotColors(False)
    End Sub

    ''' <summary>Any key stops the CQ repeat before the next step.</summary>
    Private Sub EffectDueToAnyKey()
        If RepeatTimer IsNot Nothing AndAlso RepeatTimer.Enabled Then StopRepeat()
        LastKeyTime = GMTNow()
    End Sub

    ''' <summary>The CW keyer of this window: stops what it sends and what is shown as sent.</summary>
    Private ReadOnly Property CWIF As CWKeyerControl
        Get
            Return New CWKeyerControl(Me)
        End Get
    End Property

    Private NotInheritable Class CWKeyerControl
        Private ReadOnly owner As EntryWindow

        Public Sub New(ByVal aOwner As EntryWindow)
            owner = aOwner
        End Sub

        Public Sub StopSending()
            If CW.CWPort IsNot Nothing AndAlso CW.CWPort.IsSending Then CW.CWPort.StopSending()
        End Sub

        Public Sub StopTrace()
            owner.SentCharacters = ""
            CWSound.CWToSend = ""
        End Sub
    End Class

    Private LastWinkeyManualSpeed As Short

    Private IsTune As Boolean

#End Region

#Region "Timers"

    ''' <summary>Every 10 seconds the score of the status bar and the dupe/split/QTC marks are brought up to date.</summary>
    Private Sub StatsTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles StatsTimer.Tick
        If Not IsFormloadComplete OrElse IsShuttingDown Then Exit Sub
        If Not IsNotObject(Score) Then
            ToolStripStatusLabel2.Text = Score.ScoreBreakdown()
            ToolStripStatusLabel3.Text = Score.ScoreString & ""
        End If
        RefreshDupeSplitQTCLabel()
    End Sub

    ''' <summary>
    ''' Every 100 ms: the next call of a log-then-pop goes into the call box once sending has
    ''' ended, and an error message of the last key is cleared from the status bar.
    ''' </summary>
    Private Sub ScheduleTimer_Timer(ByVal sender As Object, ByVal e As EventArgs) Handles ScheduleTimer.Tick
        If Not IsFormloadComplete Then Exit Sub
        If logthenpop_invoke AndAlso Not IsSending AndAlso Station.ActiveRadio.RadioNr = RadioNr Then
            logthenpop_invoke = False
            If Len(CallSign.Text) > 0 Then
                CallSign.SelectionStart = Len(CallSign.Text)
                HighlightNextButton()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The radios' polling timers (their RadioTimer: radio 1, radio 2), which the radio's setup
    ''' starts for a radio on a port and stops in manual mode.
    ''' </summary>
    Private Sub Radio1Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Radio1Timer.Tick
        Station.RadioFor(1).TimerPop()
    End Sub

    Private Sub Radio2Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Radio2Timer.Tick
        Station.RadioFor(2).TimerPop()
    End Sub

    ''' <summary>Clears the band panel's colours a few clock ticks after a spot was shown on it.</summary>
    Private Sub ClearBandPanelLabelColorsPerTimer()
        If Len(CallSign.Text) = 0 Then ClearBandPanelColorsWithTimerTickValue = ClearBandPanelTimeConst
    End Sub

#End Region

#Region "Station and radio events"

    Friend Sub stn_ContestChanged(ByRef c As Contest, ByVal IsClearSerialNumbers As Boolean) Handles stn.ContestChanged
        InvokeIfRequired(Me, Sub() ContestChangedInEntryWindow(IsClearSerialNumbers))
    End Sub

    ''' <summary>
    ''' A new contest: the entry is wiped, the boxes and band panel of its exchange are laid out,
    ''' the frame and function keys follow, and the recent contests are listed again.
    ''' </summary>
    Private Sub ContestChangedInEntryWindow(ByVal IsClearSerialNumbers As Boolean)
        Try
            If IsClearSerialNumbers AndAlso RadioNr = 1 Then ClearSerialNumbers(False)
            ' The score shown is the new contest's, built from its log.
            If RadioNr = 1 Then
                Score = New ScoreClass
                Using sr As SQLiteDataReader = ScoreRecordset(False)
                    Score.init(sr)
                End Using
            End If
            UpdateContactCounts(Nothing)
            QTCMode = "QSO"
            mnu_EditWipe_Click(mnu_EditWipe, New EventArgs)
            SetUpForQTCsOrNot(ct)
            CType(DXLOGFrame, GroupBox).Text = Station.CurrentContest.FrameText()
            mnu_WAEQTCMode.Visible = InStr(Station.CurrentContest.Name, "WAE") > 0
            mnu_WAEQTCConfirm.Visible = mnu_WAEQTCMode.Visible
            RedrawBandLabels()
            ShowEntryControls()
            LoadNamesAndStates()
            If SendBtn.Count > 0 Then LoadButtons(False, True)
            If RadioNr = 1 Then LoadRecentContests()
            EnableDisableCallHistoryLookup()
            EntryWindow_Resize(Me, New EventArgs)
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>A contact was logged (here, in the other window or by a networked station).</summary>
    Private Sub stn_ContactLogged(ByVal c As Contact) Handles stn.ContactLogged
        If Not IsReadyToProcessInvokeCalls Then Exit Sub
        BeginInvoke(Sub() UpdateContactCounts(Nothing))
    End Sub

    ''' <summary>A call stacked by another station shows in the frame of the window it is for.</summary>
    Private Sub stn_CallStacked(ByVal c As Contact) Handles stn.CallStacked
        InvokeIfRequired(Me, Sub()
                                 If c Is Nothing OrElse (c.RadioNr > 0 AndAlso c.RadioNr <> RadioNr) Then Exit Sub
                                 If Len(CallSign.Text) = 0 Then SetCallFrame(Station.Stack.DisplayCall(), Nothing, True, False)
                             End Sub)
    End Sub

    ''' <summary>A contact was changed in the log: the dupe and mult state of the entry may differ now.</summary>
    Private Sub stn_ContactChanged(ByRef c As Contact) Handles stn.ContactChanged
        InvokeIfRequired(Me, Sub() If Len(CallSign.Text) > 0 Then UpdateContactInfo(False, False))
    End Sub

    Private Sub stn_ContactDeleted(ByRef CallSign As String, ByRef Freq As Double, ByRef Mode As String) Handles stn.ContactDeleted
        InvokeIfRequired(Me, Sub() If Len(Me.CallSign.Text) > 0 Then UpdateContactInfo(False, False))
    End Sub

    Private Sub stn_LogTableRefreshed() Handles stn.LogTableRefreshed
        InvokeIfRequired(Me, Sub() If Len(CallSign.Text) > 0 Then UpdateContactInfo(False, False))
    End Sub

    ''' <summary>The transmit state changed: the dots show it.</summary>
    Private Sub stn_PTTEvent() Handles stn.PTTEvent
        InvokeIfRequired(Me, Sub() SetDotColors(False))
    End Sub

    ''' <summary>The CW speed step of the speed box follows the configured increment.</summary>
    Private Sub stn_RaiseCWIncrChange() Handles stn.CWIncrChange
        InvokeIfRequired(Me, Sub() CWSpeed.Increment = CwSpeedKeyIncr)
    End Sub

    ''' <summary>A serial number this radio asked for was given to another station: a new one is taken.</summary>
    Private Sub stn_RejectedQSONr(ByVal radio As Integer) Handles stn.RejectedQSONr
        If radio <> RadioNr Then Exit Sub
        InvokeIfRequired(Me, Sub()
                                 ReservedQSONumber(RadioNr) = 0
                                 SetSerialNumber()
                             End Sub)
    End Sub

    ''' <summary>The spots changed: the frame shows the spot now at the radio's frequency.</summary>
    Private Sub stn_SpotsRefreshed() Handles stn.SpotsRefreshed
        If Not IsReadyToProcessInvokeCalls Then Exit Sub
        BeginInvoke(Sub() If Len(CallSign.Text) = 0 Then Station.RaiseCheckForSpotAtFrequency(MyRadio.Frequency, RadioNr, True, True))
    End Sub

    ''' <summary>A networked station changed: the run frequency it claims may be the one of this radio.</summary>
    Private Sub stn_StationStatusUpdate(ByRef stn As MultiStation) Handles stn.StationStatusUpdate
        If Not IsReadyToProcessInvokeCalls Then Exit Sub
        BeginInvoke(Sub() RefreshDupeSplitQTCLabel())
    End Sub

    Private Sub stn_VFOFreqsSwapped() Handles stn.VFOFreqsSwapped
        InvokeIfRequired(Me, Sub()
                                 LastRadioFreq = 0
                                 RadioInterrupt()
                             End Sub)
    End Sub

    ''' <summary>The focus moved to the other radio's window: the highlight of the next key follows.</summary>
    Private Sub stn_WindowFocusSwapped(ByRef RadioNR As Integer) Handles stn.WindowFocusSwapped
        InvokeIfRequired(Me, Sub()
                                 HighlightNextButton()
                                 If titleSvc IsNot Nothing Then titleSvc.SetActive(Station.FocusWindowNr = Me.RadioNr)
                             End Sub)
    End Sub

    ''' <summary>The active radio changed: this window follows the events of the new one.</summary>
    Private Sub stn_ActiveRadioChanged(ByVal r As RadioInterface) Handles stn.ActiveRadioChanged
        InvokeIfRequired(Me, Sub()
                                 ActiveRadio = r
                                 SecondRadio = Station.InActiveRadio
                                 SetDotColors(False)
                                 HighlightNextButton()
                             End Sub)
    End Sub

    ''' <summary>A multiplier clicked in a multiplier window goes into the call box when it is empty.</summary>
    Private Sub stn_MultClicked(ByRef S As String) Handles stn.MultClicked
        If Station.FocusWindowNr <> RadioNr Then Exit Sub
        Dim mult As String = S
        InvokeIfRequired(Me, Sub()
                                 If Len(CallSign.Text) = 0 Then
                                     CallSign.Text = mult
                                 Else
                                     ShowStatus(mult, False, False, RadioNr, False)
                                 End If
                             End Sub)
    End Sub

    ''' <summary>
    ''' The next exchange element clicked in the digital interface's receive window goes into the
    ''' entry: a grid square into the grid box (when the contest shows it), anything else into the
    ''' exchange box.
    ''' </summary>
    Friend Sub stn_NextDigitalElementReceived(ByVal aStr As String) Handles stn.NextDigitalElementReceived
        If Station.FocusWindowNr <> RadioNr Then Exit Sub
        InvokeIfRequired(Me, Sub()
                                 If GridSquareText.Visible AndAlso IsValidGridCheck(aStr, Len(aStr)) Then
                                     PopulateGridSqBox(aStr)
                                 Else
                                     PopulateExchangeBox(aStr)
                                 End If
                             End Sub)
    End Sub

    ''' <summary>The mode of the radio changed: function keys of that mode, colours and band panel.</summary>
    Private Sub ActiveRadio_ModeChange() Handles ActiveRadio.ModeChange
        If Not IsFormloadComplete OrElse ActiveRadio.RadioNr <> RadioNr Then Exit Sub
        InvokeIfRequired(Me, Sub()
                                 LoadButtons(False, False, True)
                                 SetDotColors(False)
                                 CurrentBandModeLabelVar = CurrentBandModeLabel()
                                 TlpBandLabels?.Refresh()
                                 If Len(CallSign.Text) > 0 Then UpdateContactInfo(False, False)
                             End Sub)
    End Sub

    ''' <summary>
    ''' Data the CW interface read from the logger's port portNumber goes into that port's input
    ''' buffer (bytes or text, by its InputMode), and the radio on the port reads it (OnComm), in
    ''' that radio's window. A digital port's text goes to the receive window of the Digital
    ''' Interface it is associated with.
    ''' </summary>
    Private Sub CWIFInt_ReceivedCommData(ByVal portNumber As Integer, ByVal data As Byte()) Handles CWIFInt.ReceivedCommData
        If data Is Nothing OrElse data.Length = 0 Then Exit Sub
        Dim p As CYRETECPort = CYRETECPorts(portNumber)
        If p IsNot Nothing AndAlso p.IsDigitalPort Then
            Dim di As DigitalInterface = If(p.AssociatedDigWndNr = 2, DigitalInterface2, DigitalInterface1)
            If di Is Nothing OrElse Station.EntryWindowFor(p.AssociatedDigWndNr) IsNot Me Then Exit Sub
            ' One character at a time, as the decoders hand theirs on, so each word end is seen: a
            ' Dxp38's text into the receive pane (4) as the window lays it out for the Dxp38, the
            ' other TNCs' text into the lower pane (0) it keeps for their port data.
            Dim pane As Integer = If(di.InterfaceType = "Dxp38", 4, 0)
            For Each c As Char In System.Text.Encoding.ASCII.GetString(data)
                di.FillIntRXWindow(c, pane)
            Next
            Exit Sub
        End If
        Dim r As RadioInterface = {Station.RadioFor(1), Station.RadioFor(2)}.FirstOrDefault(Function(x) x.Port IsNot Nothing AndAlso x.Port Is p AndAlso x.RadioInterfaceType <> RadioCodes.kVFORadio)
        If r Is Nothing OrElse Station.EntryWindowFor(r.RadioNr) IsNot Me Then Exit Sub
        If p.CYRETECCommPort.InputMode = 1 Then
            p.CYRETECCommPort.InpByte = data
        Else
            p.CYRETECCommPort.InpString = System.Text.Encoding.ASCII.GetString(data)
        End If
        r.OnComm()
    End Sub

    Private Sub AppStyler_ColorsChanged() Handles AppStyler.ColorsChanged
        InvokeIfRequired(Me, Sub()
                                 BackColor = AppStyler.FormBackColor
                                 ForeColor = AppStyler.FormForeColor
                                 MainMenu1.Renderer = New SharedCode.MyRenderer()
                                 For Each b As Control In ButtonsLayoutPanel.Controls
                                     b.BackColor = AppStyler.ButtonBackColor
                                     b.ForeColor = ForeColorFor(AppStyler.ButtonBackColor)
                                 Next
                                 StatusStrip1.BackColor = AppStyler.FormBackColor
                                 StatusStrip1.ForeColor = AppStyler.FormForeColor
                                 If SendBtn.Count > 0 Then
                                     ClearButtonHighlights()
                                     HighlightNextButton()
                                 End If
                                 TlpBandLabels?.Refresh()
                             End Sub)
    End Sub

    Private Sub AppStyler_FontsChanged() Handles AppStyler.FontsChanged
        InvokeIfRequired(Me, Sub()
                                 SetControlFonts(Me)
                                 SetFonts(Controls)
                                 EntryWindow_Resize(Me, New EventArgs)
                             End Sub)
    End Sub

#End Region


#Region "Window layout"

    ''' <summary>The exchange boxes the contest shows (whether or not the window is shown yet).</summary>
    Private ReadOnly shownEntryBoxes As New HashSet(Of TextBox)

    ''' <summary>True while the controls are placed, so the resizes it makes do not place them again.</summary>
    Private IsPlacingControls As Boolean

    ''' <summary>A resize lays the window out again (once it has loaded).</summary>
    Private Sub EntryWindow_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        If Not IsFormloadComplete OrElse IsPlacingControls Then Exit Sub
        UpdateWindowLayout()
    End Sub

    Private Sub EntryWindow_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        If titleSvc IsNot Nothing Then titleSvc.Detach()
        If RadioNr = 1 Then
            ' The main window ends the program, with every window still open.
            Application.Exit()
        ElseIf SO2RWindow Is Me Then
            SO2RWindow = Nothing
        End If
    End Sub

    ''' <summary>
    ''' A disposed window lets go of the shared CW port its constructor took, so neither a closed
    ''' second window nor one only made to be read (the translation tool's, never loaded, with no
    ''' radio) still answers the port's stops.
    ''' </summary>
    Private Sub EntryWindow_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        CWIFInt = Nothing
    End Sub

    ''' <summary>
    ''' The exchange boxes of the contest (its EntryWindowInfo, in that order) are shown side by
    ''' side in the exchange frame, as wide as the contest asks, under the frame's caption: the
    ''' contest's words, each over its box (AdjustedFrameText); the other boxes and the exchange
    ''' labels are hidden. Alt+- adds the grid square box.
    ''' </summary>
    Private Sub ShowEntryControls()
        If Station Is Nothing OrElse Station.CurrentContest Is Nothing Then Exit Sub
        Dim items As LogItems = Station.CurrentContest.EntryWindowInfo()
        Dim shown As New List(Of KeyValuePair(Of TextBox, Integer))
        For Each item As LogItem In items
            Dim box As TextBox = TryCast(ControlNamed(item.ItemNameText, DXLOGFrame), TextBox)
            If box IsNot Nothing AndAlso Not shown.Any(Function(s) s.Key Is box) Then shown.Add(New KeyValuePair(Of TextBox, Integer)(box, item.ItemWidth))
        Next
        If IsGridToggledOn AndAlso Not shown.Any(Function(s) s.Key Is GridSquareText) Then shown.Add(New KeyValuePair(Of TextBox, Integer)(GridSquareText, 500))

        Dim charWidth As Integer = Math.Max(6, TextRenderer.MeasureText("0", CallSign.Font).Width)
        Dim labelHeight As Integer = DXLOGFrame.Font.Height
        Dim x As Integer = 6
        Dim ctllocs As New List(Of Short)
        shownEntryBoxes.Clear()
        For Each box As TextBox In EntryTextBoxes()
            If shown.Any(Function(s) s.Key Is box) Then shownEntryBoxes.Add(box) Else box.Visible = False
        Next
        For i As Integer = 0 To Exchlabelcoll.Count - 1
            Exchlabelcoll(i).Visible = False
        Next
        For Each s As KeyValuePair(Of TextBox, Integer) In shown
            Dim box As TextBox = s.Key
            Dim boxWidth As Integer = Math.Max(3 * charWidth, CInt(s.Value / 100 * charWidth))
            box.SetBounds(x, labelHeight + 2, boxWidth, box.Height)
            box.Visible = True
            ctllocs.Add(CShort(DXLOGFrame.Controls.IndexOf(box)))
            x += boxWidth + 4
        Next
        DXLOGFrame.Width = Math.Max(x + 2, 60)
        DXLOGFrame.Height = labelHeight + 2 + CallSign.Height + 6
        CType(DXLOGFrame, GroupBox).Text = AdjustedFrameText(ctllocs.ToArray())
        CallSign.Width = Math.Max(12 * charWidth, CallSign.Width)
        CalFrame.Width = CallSign.Width + 8
        CalFrame.Height = CallSign.Height + 10
        PlaceWindowControls()
    End Sub

    ''' <summary>
    ''' The rows of the window from the top: the call and exchange frames, the run/CW row, the
    ''' function keys, the action buttons, the bearing and the user information, the band panel;
    ''' each shown row as the layout asks (EntryWinLayout), and the window as high as they are.
    ''' </summary>
    Private Sub PlaceWindowControls()
        If IsPlacingControls Then Exit Sub
        IsPlacingControls = True
        Try
            Dim width As Integer = ClientSize.Width
            Dim top As Integer = MainMenu1.Bottom + 1
            CalFrame.Location = New Point(8, top + DXLOGFrame.Height - CalFrame.Height)
            DXLOGFrame.Location = New Point(CalFrame.Right + 3, top)
            lbl_Split.Location = New Point(DXLOGFrame.Right + 4, top + 4)
            lbl_Dupe.Location = New Point(lbl_Split.Right + 2, top + 4)
            lbl_QTC.Location = New Point(lbl_Dupe.Right + 2, top + 4)
            top = Math.Max(CalFrame.Bottom, DXLOGFrame.Bottom) + 4
            Dot_Running_CW_LayoutPanel.Location = New Point(5, top)
            top = Dot_Running_CW_LayoutPanel.Bottom + 4
            top = PlaceRow(FunctionKeyLayoutPanel, (EntryWinLayout And FkeyConst) <> 0, top, width)
            top = PlaceRow(ButtonsLayoutPanel, (EntryWinLayout And ButtonConst) <> 0, top, width)
            top = PlaceRow(BearingInfo, (EntryWinLayout And BearingConst) <> 0, top, width)
            top = PlaceRow(UserInfo, (EntryWinLayout And UserInfoConst) <> 0, top, width)
            If TlpBandLabels IsNot Nothing Then top = PlaceRow(TlpBandLabels, (EntryWinLayout And BandPanelConst) <> 0, top, width)
            Dim wantedWidth As Integer = Math.Max(width, lbl_QTC.Right + If(TimeBox.Visible, TimeBox.Width, 0) + 8)
            If wantedWidth > width AndAlso WindowState = FormWindowState.Normal Then ClientSize = New Size(wantedWidth, ClientSize.Height)
            Dim wantedHeight As Integer = top + StatusStrip1.Height
            If ClientSize.Height <> wantedHeight AndAlso WindowState = FormWindowState.Normal Then ClientSize = New Size(ClientSize.Width, wantedHeight)
            SetTimeBox()
            SetAntBox()
        Finally
            IsPlacingControls = False
        End Try
    End Sub

    ''' <summary>One row across the window; returns the top of the next row.</summary>
    Private Shared Function PlaceRow(ByVal c As Control, ByVal isShown As Boolean, ByVal top As Integer, ByVal width As Integer) As Integer
        c.Visible = isShown
        If Not isShown Then Return top
        c.Location = New Point(5, top)
        If Not (TypeOf c Is Label AndAlso DirectCast(c, Label).AutoSize) Then c.Width = Math.Max(50, width - 10)
        Return c.Bottom + 3
    End Function

    ''' <summary>The UTC clock at the top right (radio 1's window, when shown).</summary>
    Private Sub SetTimeBox()
        TimeBox.Visible = (RadioNr = 1) AndAlso ShowGMTTime.Checked
        If Not TimeBox.Visible Then Exit Sub
        TimeBox.Text = Format(GMTNow(), "HH:mm:ss") & "Z"
        TimeBox.Location = New Point(ClientSize.Width - TimeBox.Width - 4, MainMenu1.Bottom + 1)
        TimeBox.BringToFront()
    End Sub

    ''' <summary>The antenna the radio uses, under the clock, when antennas are set up.</summary>
    Private Sub SetAntBox()
        Dim r As RadioInterface = MyRadio()
        If r Is Nothing OrElse AntennaMapper Is Nothing OrElse r.AntennaCode < 0 Then
            AntBox.Visible = False
            Exit Sub
        End If
        AntBox.Text = AntennaMapper.AntennaNameFor(r.AntennaCode)
        AntBox.Location = New Point(ClientSize.Width - AntBox.Width - 4, If(TimeBox.Visible, TimeBox.Bottom + 2, MainMenu1.Bottom + 1))
        AntBox.Visible = True
    End Sub

    ''' <summary>The antenna pointing at the bearing is selected (not the other radio's).</summary>
    Private Sub SelectAntenna(ByVal bearing As Short)
        Dim descr As String = MyRadio().FindBestAntenna(bearing, If(IsSO2R, OtherRadio().AntennaCode, CShort(-2)))
        If Len(descr) > 0 Then ShowStatus(descr, False, False, RadioNr, False)
        SetAntBox()
    End Sub

    ''' <summary>With fixed antennas selected by direction, the one toward the call's bearing is taken.</summary>
    Private Sub SelectAndSetAnt()
        If Not N1MMIF.IsFixedDirectionalAutoSelect Then Exit Sub
        Dim bearing As Single = ct.Heading()
        If bearing >= 0 Then SelectAntenna(CShort(bearing))
    End Sub

    ''' <summary>Base fonts of the controls, as the designer made them, so sizes do not add up.</summary>
    Private ReadOnly designFonts As New Dictionary(Of Control, Font)

    Private Function DesignFont(ByVal c As Control) As Font
        Dim f As Font = Nothing
        If Not designFonts.TryGetValue(c, f) Then
            f = c.Font
            designFonts(c) = f
        End If
        Return f
    End Function

    ''' <summary>The call and exchange boxes in the entry window's font size (its size steps).</summary>
    Private Sub SetControlFonts(ByVal aForm As Form)
        For Each box As TextBox In EntryTextBoxes().Concat({CallSign})
            box.Font = AppStyles.AdjustedFont(aForm.Name, DesignFont(box))
        Next
    End Sub

    ''' <summary>The labels and buttons of the window follow the entry window's font size.</summary>
    Private Sub SetFonts(ByVal controls As Control.ControlCollection)
        For Each c As Control In controls
            If TypeOf c Is Label OrElse TypeOf c Is Button OrElse TypeOf c Is CheckBox OrElse TypeOf c Is RadioButton Then
                c.Font = AppStyles.AdjustedFont(Name, DesignFont(c))
            End If
            If c.HasChildren AndAlso Not TypeOf c Is GroupBox Then SetFonts(c.Controls)
        Next
    End Sub

    ''' <summary>
    ''' The band panel: one row per mode shown (its name, then a label per band, tagged
    ''' "band_mode"), bands and modes as chosen for the contest (Change Band Panel Display). A
    ''' band label tunes the radio to that band and mode (right click; left click when enabled).
    ''' </summary>
    Private Sub RedrawBandLabels()
        Try
            If TlpBandLabels Is Nothing Then
                TlpBandLabels = New TableLayoutPanel With {.Name = "TlpBandLabels", .AutoSize = True, .Margin = New Padding(0), .Padding = New Padding(0)}
                Controls.Add(TlpBandLabels)
            End If
            TlpBandLabels.SuspendLayout()
            For Each old As Control In TlpBandLabels.Controls.Cast(Of Control)().ToList()
                RemoveHandler old.Paint, AddressOf PaintBandLabels
                RemoveHandler old.MouseDown, AddressOf BandLabel_MouseDown
                old.Dispose()
            Next
            TlpBandLabels.Controls.Clear()

            Dim contest As String = Station.CurrentContest.Name
            Dim subType As String = Station.CurrentContestInstance.SubType
            Dim bandMask As Integer = DBSupport.GetBandOption(contest, subType, BandPanelOptionName())
            Dim modeMask As Integer = DBSupport.GetBandOption(contest, subType, BandPanelOptionName() & " Modes")

            Dim bands As New List(Of Integer)
            For i As Integer = 0 To BandButtonSelectionDialog.BandNames.Length - 1
                If (bandMask And (1 << i)) <> 0 Then bands.Add(i)
            Next
            If bands.Count = 0 Then bands.AddRange({0, 1, 3, 5, 7, 9})

            Dim modes As New List(Of String)
            If (modeMask And &H1) <> 0 Then modes.Add("CW")
            If (modeMask And &H2) <> 0 Then modes.Add(PhoneStringConst)
            If (modeMask And &H4) <> 0 Then modes.Add("RTTY")
            If (modeMask And &H8) <> 0 Then modes.Add("PSK")
            If modes.Count = 0 Then
                Select Case UCase(Station.CurrentContest.Mode)
                    Case "CW" : modes.Add("CW")
                    Case "SSB", "PH", "PHONE", "USB", "LSB", "FM" : modes.Add(PhoneStringConst)
                    Case "RTTY", "PSK", "DIGI", "DIGITAL" : modes.Add("RTTY")
                    Case Else : modes.AddRange({"CW", PhoneStringConst})
                End Select
            End If

            ReDim ButtonBands(bands.Count - 1)
            ReDim ButtonTags(bands.Count - 1)
            ReDim ButtonModes(modes.Count - 1)
            For b As Integer = 0 To bands.Count - 1
                ButtonBands(b) = BandButtonSelectionDialog.BandNames(bands(b))
                ButtonTags(b) = BandButtonSelectionDialog.BandValues(bands(b))(0)
            Next
            For m As Integer = 0 To modes.Count - 1
                ButtonModes(m) = modes(m)
            Next

            TlpBandLabels.ColumnCount = bands.Count + 1
            TlpBandLabels.RowCount = modes.Count
            For Each modeName As String In modes
                TlpBandLabels.Controls.Add(NewBandLabel(modeName, ""))
                For b As Integer = 0 To bands.Count - 1
                    TlpBandLabels.Controls.Add(NewBandLabel(ButtonBands(b), CStr(ButtonTags(b)) & "_" & modeName))
                Next
            Next
            ReDim BandPanelColorArray(TlpBandLabels.Controls.Count - 1)
            ReDim IncrBtnColor(TlpBandLabels.Controls.Count - 1)
            For i As Integer = 0 To BandPanelColorArray.Length - 1
                BandPanelColorArray(i) = AppStyles.DupeBackColor
            Next
            TlpBandLabels.ResumeLayout()
            CurrentBandModeLabelVar = CurrentBandModeLabel()
            ClearBandPanelLabelColors(True)
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Function NewBandLabel(ByVal aText As String, ByVal aTag As String) As Label
        Dim lbl As New Label With {
            .Text = aText, .Tag = aTag, .AutoSize = False, .TextAlign = ContentAlignment.MiddleCenter,
            .Size = New Size(ButtonWidthConst + 8, ButtonHeightConst), .Margin = New Padding(1),
            .BackColor = If(aTag = "", AppStyles.FormBackColor, AppStyles.DupeBackColor)}
        AddHandler lbl.Paint, AddressOf PaintBandLabels
        AddHandler lbl.MouseDown, AddressOf BandLabel_MouseDown
        bandLabelsListForCleanup.Add(lbl)
        Return lbl
    End Function

    Private Sub BandLabel_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim lbl As Label = DirectCast(sender, Label)
        If CStr(lbl.Tag) = "" Then Exit Sub
        If Not (e.Button = MouseButtons.Right OrElse (e.Button = MouseButtons.Left AndAlso IsBandButtonLeftClickEnabled)) Then Exit Sub
        Dim parts() As String = Split(CStr(lbl.Tag), "_")
        Dim bandFreq As Single = CSng(Val(parts(0)))
        Dim modeStr As String = parts(1)
        Label_Click(bandFreq, modeStr, MyRadio())
    End Sub

    ''' <summary>The colours worked out for the band panel go to its labels (on the window's thread).</summary>
    Private Sub UpdateBandPanelColorsInvoke()
        If Not IsReadyToProcessInvokeCalls OrElse TlpBandLabels Is Nothing Then
            IsBPTreadActive = False
            Exit Sub
        End If
        BeginInvoke(Sub()
                        Try
                            Dim i As Integer = 0
                            For Each c As Control In TlpBandLabels.Controls
                                If CStr(c.Tag) <> "" AndAlso i < BandPanelColorArray.Length Then c.BackColor = BandPanelColorArray(i)
                                i += 1
                            Next
                            TlpBandLabels.Refresh()
                        Finally
                            IsBPTreadActive = False
                        End Try
                    End Sub)
    End Sub

    ''' <summary>
    ''' The window's radio and the other one: the radio events this window follows, the labels
    ''' naming the window and what only radio 1's window shows.
    ''' </summary>
    Private Sub SetUpSecondEntryWindow()
        ActiveRadio = Station.ActiveRadio
        SecondRadio = Station.InActiveRadio
        EntryWindowIdentifier.Text = "EntryWindow" & CStr(RadioNr)
        mnu_WindowEntryWindow.Text = "Entry Window " & CStr(OtherRadioNr(RadioNr))
        mnu_WindowEntryWindow.Enabled = IsTwoWindow
        ShowGMTTime.Enabled = (RadioNr = 1)
        TimeBox.Visible = (RadioNr = 1) AndAlso ShowGMTTime.Checked
        If RadioNr = 2 Then
            Text = "Entry Window 2"
            mnu_FileOpen.Enabled = False
            mnu_FileExit.Enabled = False
        End If
    End Sub

    ''' <summary>The check marks and labels of the menus from the settings read at the start.</summary>
    Private Sub InitializeMenusAndOptions()
        mnu_ConfigCQRepeat.Checked = IsCQRepeat
        _mnu_DuelingCQs_0.Checked = IsDuelingCQs
        mnu_ConfigDualRx.Checked = IsDualRx
        mnu_ToolsLogQsAtAllStations.Checked = IsLogQsAtAllStations
        mnu_ToolsLogQsAtAllStations.Visible = IsMultiUser
        mnu_ToolsTimeSync.Visible = IsMultiUser
        mnu_ToolsTalk.Visible = IsMultiUser
        mnu_ToolsSetPassFrequency.Enabled = IsMultiUser
        ShowQuestionMark.Checked = IsShowQuestionMark
        mnu_ConfigAutoSendThreshold.Checked = AutoSendChars > 0
        mnu_WAEQTCMode.Visible = InStr(Station.CurrentContest.Name, "WAE") > 0
        mnu_WAEQTCConfirm.Visible = mnu_WAEQTCMode.Visible
        RefreshDynamicMenuLabels()
        LoadNamesAndStates()
    End Sub

    ''' <summary>The style of cut numbers (T for 0, N for 9...) of the settings goes to the keyer.</summary>
    Private Sub SetCutNumberStyle()
        CW.CWPort.CutNumberStyle = CInt(Val(GetCYRETECSetting("Cut Number Style", "0")))
        CW.CWPort.IsLeadingZeroFilled = IsLeadingZeroFilled
    End Sub

    ''' <summary>
    ''' QTC traffic (WAE) shows the QTC fields (RQTC and SQTC contacts) instead of the exchange; a
    ''' contact of the log in QTC traffic brings its mode with it.
    ''' </summary>
    Private Sub SetUpForQTCsOrNot(ByVal c As Contact)
        Dim isQTC As Boolean = (QTCMode = "RQTC" OrElse QTCMode = "SQTC")
        lbl_QTC.Visible = isQTC
        lbl_QTC.Text = QTCMode
        QTCinfo.Visible = isQTC
        If isQTC Then
            If c IsNot Nothing Then c.Exchange1 = QTCMode
            QTCinfo.Text = If(QTCMode = "RQTC", "QTC RX", "QTC TX")
        End If
        RefreshDupeSplitQTCLabel()
    End Sub

#End Region

#Region "Databases and contests"

    ''' <summary>
    ''' A database just opened: its contests and station (IsInitialize), the name kept in the
    ''' settings (IsSaveName), and one of its contests made current (IsChooseContest).
    ''' </summary>
    Private Sub ChooseADatabase(ByVal dbPath As String, ByVal IsChooseContest As Boolean, ByVal IsInitialize As Boolean, ByVal IsSaveName As Boolean)
        Try
            If IsSaveName Then SaveCYRETECSetting("DXLog Name", FilePathMgr.DxLogDb.FileName)
            If IsInitialize Then
                Database_Initialize()
                Station.LoadStationInfo()
            End If
            If IsSaveName Then SaveCYRETECSetting("DXLog Name", strLogDBName)
            If IsChooseContest Then ChooseAContest()
            LoadRecentContests()
            ShowStatus(dbPath, False, False, RadioNr, False)
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>The file name for a new database (a save dialog in the databases folder); "" when cancelled.</summary>
    Private Shared Function ChooseNewDatabase(ByVal dlg As SaveFileDialog, ByVal IsOverwriteAllowed As Boolean, ByVal DBDefault As String) As String
        Try
            With dlg
                .InitialDirectory = FilePathMgr.FolderPathUserDatabases
                .Filter = "SQLite|*.s3db"
                .FilterIndex = 1
                .FileName = DBDefault
                .OverwritePrompt = IsOverwriteAllowed
                .DefaultExt = "s3db"
            End With
            If dlg.ShowDialog() = DialogResult.OK Then Return dlg.FileName
        Catch ex As Exception
            HandleError(ex)
        End Try
        Return ""
    End Function

    ''' <summary>The contest dialog (new or existing log of this database, as the caller set it up); then the function keys and files it associates are read.</summary>
    Private Sub SelectNewOrExistingContest()
        Try
            IsResetRadios = True
            If CallSign.Text.Length > 0 OrElse OtherEntryWindow().CallSign.Text.Length > 0 Then
                DisplayContestChangeNIMB()
                Exit Sub
            End If
            mnu_EditWipe_Click(mnu_EditWipe, New EventArgs)
            LogTypeSelectionDialog.ShowDialog(Me)
            LoadFunctionKeysAndFiles(True)
            LoadRecentContests()
            SetFocusMain(True)
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads call history files into the call history table: "" asks for a file, several files
    ''' are separated by commas. Lines starting with # are comments; !!Order!! gives the order of
    ''' the fields that follow (as ExportCallHistToFile writes them), and the other !!..!! lines
    ''' switch import options.
    ''' </summary>
    Private Sub ImportCallHistFromFile(ByVal paths As String)
        If Len(paths) = 0 Then
            paths = ChooseFilteredFile("Call History Files (*.txt)|*.txt|All files (*.*)|*.*", "", False, FilePathMgr.FolderPathUserCallHistoryFiles, "Import Call History", True, False, False)
            If Len(paths) = 0 Then Exit Sub
        End If
        Dim count As Integer = 0
        Try
            Cursor.Current = Cursors.WaitCursor
            AdminDb.BeginTransaction()
            For Each path As String In paths.Split(","c)
                If Len(Trim(path)) > 0 AndAlso IO.File.Exists(Trim(path)) Then count += ImportCallHistLines(IO.File.ReadAllLines(Trim(path)))
            Next
            AdminDb.CommitTransaction()
            ShowStatus(count & " call history records imported.", False, False, RadioNr, False)
        Catch ex As Exception
            AdminDb.RollbackTransaction()
            HandleError(ex)
        Finally
            CallHistoryCallsArray.GetInstance().LoadCurrentData()
            LoadNamesAndStates()
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>The records of one call history file; returns how many were stored.</summary>
    Friend Shared Function ImportCallHistLines(ByVal lines As IEnumerable(Of String)) As Integer
        Dim order As String() = {"CALL", "NAME", "LOC1", "LOC2", "SECT", "STATE", "CK", "BIRTHDATE", "EXCH1", "MISC", "POWER", "CQZONE", "ITUZONE", "USERTEXT", "LASTUPDATENOTE"}
        Dim fourCharGrid As Boolean = False, mapStateToSect As Boolean = False, noLoc2 As Boolean = False
        Dim appendUserText As Boolean = True, ghaAndNt As Boolean = False, validate50 As Boolean = False
        Dim mapOn As Boolean = False, validateArrl As Boolean = False
        Dim count As Integer = 0
        For Each rawLine As String In lines
            Dim line As String = Trim(rawLine)
            If Len(line) = 0 OrElse line.StartsWith("#") Then Continue For
            Dim fields() As String = line.Split(","c).Select(Function(f) Trim(f)).ToArray()
            If fields(0).StartsWith("!!") Then
                Select Case UCase(fields(0))
                    Case "!!ORDER!!" : order = fields.Skip(1).Select(Function(f) UCase(f)).ToArray()
                    Case "!!FOURCHARGRIDSQ!!" : fourCharGrid = True
                    Case "!!MAPSTATETOSECT!!" : mapStateToSect = True
                    Case "!!NOLOC2ALTGRID!!" : noLoc2 = True
                    Case "!!APPENDUSERTEXT!!" : appendUserText = True
                    Case "!!NOAPPENDUSERTEXT!!" : appendUserText = False
                    Case "!!UPDATEGHA_AND_NT!!" : ghaAndNt = True
                    Case "!!VALIDATE50STATE!!" : validate50 = True
                    Case "!!MAPONSECTION!!" : mapOn = True
                    Case "!!VALIDATEARRLSECTION!!" : validateArrl = True
                End Select
                Continue For
            End If
            Dim value = Function(name As String) As String
                            Dim idx As Integer = Array.IndexOf(order, name)
                            Return If(idx >= 0 AndAlso idx < fields.Length, fields(idx), "")
                        End Function
            Dim aCall As String = UCase(value("CALL"))
            If Len(aCall) < 3 Then Continue For
            Dim h As New CallHistory
            h.ClearCallHistory()
            h.CallSign = aCall
            Dim known As Boolean = h.Lookup(aCall)
            If Not known Then
                h.ClearCallHistory()
                h.CallSign = aCall
            End If
            SetIfGiven(h.name, value("NAME"))
            Dim loc1 As String = UCase(value("LOC1"))
            If fourCharGrid AndAlso Len(loc1) > 4 Then loc1 = Strings.Left(loc1, 4)
            SetIfGiven(h.Locator1, loc1)
            If Not noLoc2 Then SetIfGiven(h.Locator2, UCase(value("LOC2")))
            Dim state As String = UCase(value("STATE"))
            If validate50 AndAlso Len(state) > 0 AndAlso Not IsValidStateOrSection(state) Then state = ""
            SetIfGiven(h.State, state)
            Dim sect As String = UCase(value("SECT"))
            If mapStateToSect AndAlso Len(sect) = 0 Then sect = state
            If ghaAndNt Then
                If sect = "GTA" Then sect = "GH"
                If sect = "NT" Then sect = "TER"
            End If
            If mapOn AndAlso (sect = "GTE" OrElse sect = "ONN" OrElse sect = "ONE" OrElse sect = "ONS") Then sect = "ON"
            If validateArrl AndAlso Len(sect) > 0 AndAlso Not IsValidStateOrSection(sect) Then sect = ""
            SetIfGiven(h.Sect, sect)
            If IsNumeric(value("CK")) Then h.CK = CShort(Val(value("CK")))
            If IsDate(value("BIRTHDATE")) Then h.BirthDate = CDate(value("BIRTHDATE"))
            SetIfGiven(h.Exchange1, value("EXCH1"))
            SetIfGiven(h.MiscText, value("MISC"))
            SetIfGiven(h.Power, value("POWER"))
            If IsNumeric(value("CQZONE")) Then h.CqZone = CShort(Val(value("CQZONE")))
            If IsNumeric(value("ITUZONE")) Then h.ITUZone = CShort(Val(value("ITUZONE")))
            Dim userText As String = value("USERTEXT")
            If Len(userText) > 0 Then
                h.UserText = If(appendUserText AndAlso Len(h.UserText) > 0 AndAlso InStr(h.UserText, userText) = 0, Strings.Left(h.UserText & " " & userText, 60), Strings.Left(userText, 60))
            End If
            h.LastUpdateNote = "Imported " & uTS(GMTNow())
            h.ToRow()
            count += 1
        Next
        Return count
    End Function

    Private Shared Sub SetIfGiven(ByRef target As String, ByVal value As String)
        If Len(value) > 0 Then target = value
    End Sub

#End Region

#Region "Spots"

    ''' <summary>
    ''' Spots the call of the entry (or the last logged one) to the cluster; WithComment asks for a
    ''' comment when none is given.
    ''' </summary>
    Private Sub SpotContact(ByVal WithComment As Boolean, ByVal comment As String)
        Dim aCall As String = CallOrSpotOrLastCall()
        If Len(aCall) < 3 Then Exit Sub
        Dim freq As Double = If(Len(CallSign.Text) > 0 OrElse CallFrameCall() = aCall, MyRadio().Frequency, LastContactLogged(RadioNr).Freq)
        If WithComment AndAlso Len(comment) = 0 Then
            comment = InputBoxWSrc.InputBoxW("Spot comment for " & aCall, "Spot", "", 0, 0, True, True)
        End If
        ManualPacketCmds("DX " & Format(freq, "0.0") & " " & aCall & " " & comment)
    End Sub

    ''' <summary>
    ''' A command to the DX cluster: through the telnet window when it is connected, else through
    ''' the networked station that has one. "LOOKUP" asks for the outside lookup of the call box.
    ''' </summary>
    Private Sub ManualPacketCmds(ByVal aCommand As String)
        If aCommand = "LOOKUP" Then
            If Len(ct.CallSign) > 2 Then ct.BroadcastExternalLookupIfEnabled()
            Exit Sub
        End If
        Dim tc As TelnetClient = Nothing
        If TryGetFormIfOpen(tc) AndAlso tc.IsTelnetConnected() Then
            tc.Output(Trim(aCommand), True)
        ElseIf IsMultiUser AndAlso MultiOpMgr IsNot Nothing Then
            MultiOpMgr.SendPacketMessage(Trim(aCommand))
        Else
            ShowStatus("No DX cluster connection: " & aCommand, True, False, RadioNr, False)
        End If
    End Sub

    ''' <summary>A spot of a station (from a decoder) goes into the spots as a local spot.</summary>
    Private Sub AddSpot(ByVal spotter As String, ByVal freq As Double, ByVal aCall As String, ByVal comment As String, ByVal qsx As Double)
        Packet.AddRowForImmediateProcessing(aCall, GMTNow(), freq, comment, qsx, spotter)
    End Sub

    ''' <summary>The spots at this radio's frequency go to the call frame.</summary>
    Private Sub TakeSpots(ByVal aRadioNr As Integer)
        Station.RaiseCheckForSpotAtFrequency(Station.RadioFor(aRadioNr).Frequency, aRadioNr, False, True)
    End Sub

    ''' <summary>The spot at the radio's frequency shows in the empty frame.</summary>
    Private Sub ShowLastSpot()
        If Len(CallSign.Text) > 0 OrElse Len(CalFrame.Text) > 0 OrElse MyRadio() Is Nothing Then Exit Sub
        Station.RaiseCheckForSpotAtFrequency(MyRadio().Frequency, RadioNr, True, True)
    End Sub

    Private Sub DisplayBearing()
        SetBearingText("", True)
    End Sub

    Private Sub ShowGridDistance()
        SetBearingText("", False)
    End Sub

    ''' <summary>The dupe state of a call taken into the entry.</summary>
    Private Sub LookForDupe(ByVal aCall As String)
        If ct Is Nothing OrElse Len(aCall) = 0 Then Exit Sub
        If UCase(aCall) <> ct.CallSign AndAlso Len(CallSign.Text) = 0 Then Exit Sub
        UpdateContactInfo(False, False)
    End Sub

    Private Sub ShowNum()
        SetSerialNumber()
    End Sub

    ''' <summary>What the call history knows of the call (the user information line).</summary>
    Private Sub ShowCards()
        If Not UserInfo.Visible OrElse ct Is Nothing OrElse Len(ct.CallSign) < 3 Then Exit Sub
        ct.CallHist.Lookup(ct.CallSign)
        If ct.CallHist.CallHistoryValid Then UserInfo.Text = ct.CallHist.UserText
    End Sub

    ''' <summary>The CQ count of a QnCQ series in the status bar.</summary>
    Private Sub ShowCQCounter()
        If CurrentCQCounter > 1 Then ShowStatus("CQ " & CurrentCQCounter, False, False, RadioNr, False)
    End Sub

    Private ReadOnly Property LastFocusRadioNr As Integer
        Get
            Return Station.FocusWindowNr
        End Get
    End Property

    Private Sub ShowBandMap()
        Dim map As GraphicalBandmap = If(RadioNr = 1, LeftBandMap, RightBandmap)
        If map IsNot Nothing AndAlso Not map.IsDisposed Then map.Invalidate()
    End Sub

    Private Sub ShowBandScope()
        For Each w As SpectrumWindow In SpectrumWindowDictionary.Values
            If w IsNot Nothing AndAlso Not w.IsDisposed Then w.Invalidate()
        Next
    End Sub

    ''' <summary>The check window, told of a call (Nothing while it is not open).</summary>
    Private ReadOnly Property CheckWindow As CheckWindowUpdater
        Get
            Dim w As SuperCheckPartial = Nothing
            If TryGetFormIfOpen(w) Then Return New CheckWindowUpdater(Me)
            Return Nothing
        End Get
    End Property

    Private NotInheritable Class CheckWindowUpdater
        Private ReadOnly owner As EntryWindow

        Public Sub New(ByVal aOwner As EntryWindow)
            owner = aOwner
        End Sub

        ''' <summary>The check window looks the call up (its ReadyForSuperCheckPartial event).</summary>
        Public Sub UpdateCheckWindow(ByVal aCall As String)
            With owner
                Station.RaiseReadyForSuperCheckPartial(New SuperCheckPartialEventArgs(aCall, .Exchange1Text.Text, .GridSquareText.Text, .SectionText.Text, .MiscText.Text, .NameText.Text, "", .CallSign.ForeColor), .RadioNr)
            End With
        End Sub
    End Class

    Private CallSignFilter As String = ""

    ''' <summary>What is typed in this window's call box.</summary>
    Private ReadOnly Property _inputs As StationClass.CallInput
        Get
            Return Station.Inputs(RadioNr)
        End Get
    End Property

    ''' <summary>A report in the spot's comment (such as 579 or 5NN) becomes the received report.</summary>
    Private Shared Sub extractRSTAsNeeded(ByVal p As PacketSpot)
        If p Is Nothing OrElse Len(p.RCV) > 0 OrElse Len(p.SpotComment) = 0 Then Exit Sub
        Dim m As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(p.SpotComment, "\b(5[1-9][1-9]|5NN)\b")
        If m.Success Then p.RCV = m.Value
    End Sub

    ''' <summary>
    ''' A selected spot enters the call box when the box is empty (the context remembers that);
    ''' returns the text that was in the box before.
    ''' </summary>
    Private Function PrepareCallForQsoAsIfSpottedFromContextAndGet(ByVal p As PacketSpot, ByVal aContext As EntryWindowContext) As String
        Dim before As String = CallSign.Text
        aContext.Spot = p
        aContext.ActiveIsEmpty = (Len(Trim(before)) = 0)
        If aContext.ActiveIsEmpty Then
            mnu_EditWipe_Click(mnu_EditWipe, New EventArgs)
            CallSign.Text = p.CallSign
            aContext.CallDomainSetFromSpot = True
        End If
        aContext.IsDupe = p.IsDupe
        Return If(aContext.ActiveIsEmpty, p.CallSign, before)
    End Function

    ''' <summary>What a spot selection found out about the entry (see stn_SpotSelected).</summary>
    Friend Class EntryWindowContext
        Public Property MakeActive As Boolean
        Public Property ActiveIsEmpty As Boolean
        Public Property IsDupe As Boolean
        Public Property CallDomainSetFromSpot As Boolean
        Public Property Spot As PacketSpot

        Public ReadOnly Property PacketManager As PacketSpotManager
            Get
                Return AlleRelCommon.PacketManager
            End Get
        End Property

        ''' <summary>Default reports for the mode of the spot, in empty report boxes.</summary>
        Public Sub SetRSTAccordingToSpotMode(ByVal ew As EntryWindow)
            Dim spotMode As String = If(Spot Is Nothing OrElse Len(Spot.Mode) = 0, CStr(ModeClass.ContactMode(ew.RadioNr, -1)), Spot.Mode)
            SetReports(ew, RSTForMode(spotMode), If(Spot IsNot Nothing AndAlso Len(Spot.RCV) > 0, Spot.RCV, RSTForMode(spotMode)))
        End Sub

        ''' <summary>Default reports for the mode of the window's radio, in empty report boxes.</summary>
        Public Sub SetRSTAccordingToMode(ByVal ew As EntryWindow)
            Dim rst As String = RSTForMode(CStr(ModeClass.ContactMode(ew.RadioNr, -1)))
            SetReports(ew, rst, rst)
        End Sub

        Private Shared Sub SetReports(ByVal ew As EntryWindow, ByVal sent As String, ByVal received As String)
            If Len(ew.SNTText.Text) = 0 Then ew.SNTText.Text = sent
            If Len(ew.RCVText.Text) = 0 Then ew.RCVText.Text = received
        End Sub
    End Class

    ''' <summary>The call typed on the radio that is left is kept as a local spot before the radio changes.</summary>
    Private Sub SaveDataToDatase()
        If Len(Trim(CallSign.Text)) < 3 OrElse ReEditRadioNr = RadioNr Then Exit Sub
        UpdateSpotTable(CallSign.Text, ct.Freq, ct.XmitFrequency, ct, False)
    End Sub

    ''' <summary>Moves the work to a radio: it becomes the focus (and, with MakeActive, the transmitting) radio.</summary>
    Private ReadOnly Property WindowsManager As OperatingRadioSwitch
        Get
            Return New OperatingRadioSwitch()
        End Get
    End Property

    Private NotInheritable Class OperatingRadioSwitch
        ''' <summary>The entry windows open.</summary>
        Public ReadOnly Property WindowsList As List(Of EntryWindow)
            Get
                Return Application.OpenForms.OfType(Of EntryWindow)().ToList()
            End Get
        End Property

        Public Sub ChangeOperatingRadio(ByVal aRadioNr As Integer, ByVal MakeActive As Boolean, Optional ByVal IsSO2RAux As Boolean = False, Optional ByVal IsFocus As Boolean = True, Optional ByVal unused As Integer = 0)
            If MakeActive AndAlso Not IsSO2RAux AndAlso Station.ActiveRadio.RadioNr <> aRadioNr Then Station.MakeRadioActive(aRadioNr)
            If IsFocus AndAlso Station.FocusWindowNr <> aRadioNr Then
                Station.FocusWindowNr = aRadioNr
                Dim w As EntryWindow = Station.EntryWindowFor(aRadioNr)
                If w IsNot Nothing AndAlso w.Visible Then w.CallSign.Focus()
            End If
        End Sub
    End Class

    ''' <summary>The Available Mults and Qs windows open.</summary>
    Private Shared Function NumOfAvailableWinOpen() As Integer
        Return If(IsLoaded("AvailableMultsAndQs 1"), 1, 0) + If(IsLoaded("AvailableMultsAndQs 2"), 1, 0)
    End Function

    Private Shared Function IsAvailableWinNumOpen(ByVal windowNr As Integer) As Boolean
        Return IsLoaded("AvailableMultsAndQs " & windowNr)
    End Function

    ''' <summary>The next (or previous, or top) spot of an Available Mults and Qs window.</summary>
    Private Shared Function GrabAMQSpot(ByVal amq As Form, ByVal Direction As Boolean, ByVal TopList As Boolean) As PacketSpot
        Dim w As AvailableMultsAndQs = TryCast(amq, AvailableMultsAndQs)
        If w Is Nothing Then Return Nothing
        Return w.GrabMultListSpot(Direction, TopList)
    End Function

    ''' <summary>Whether the window sends its spots to its own radio (its Spot to Radio filter).</summary>
    Private Shared Function IsAMQSpotToRadio(ByVal amq As Form) As Boolean
        Dim w As AvailableMultsAndQs = TryCast(amq, AvailableMultsAndQs)
        Return w IsNot Nothing AndAlso w.IsSpottoRadio()
    End Function

    ''' <summary>
    ''' A window opened from the Window menu is moved into the screen when it lies outside every
    ''' screen (Find All Windows).
    ''' </summary>
    Private Shared Sub CheckForFindWindow(ByVal aForm As Form)
        If aForm Is Nothing Then Exit Sub
        Dim bounds As New Rectangle(aForm.Location, aForm.Size)
        If Not Screen.AllScreens.Any(Function(s) s.WorkingArea.IntersectsWith(bounds)) Then
            aForm.StartPosition = FormStartPosition.Manual
            aForm.Location = Screen.PrimaryScreen.WorkingArea.Location
        End If
    End Sub

    ''' <summary>The contacts counted after a rescore: score in the status bar and the marks.</summary>
    Private Sub UpdateContactCounts(ByVal c As Contact)
        If Not IsNotObject(Score) Then
            ToolStripStatusLabel2.Text = Score.ScoreBreakdown()
            ToolStripStatusLabel3.Text = Score.ScoreString & ""
        End If
        If Len(CallSign.Text) > 0 Then UpdateContactInfo(False, False)
        RefreshDupeSplitQTCLabel()
    End Sub

    ''' <summary>A radio command (from a macro, a key map or the network) runs its macros.</summary>
    Private Sub ExecuteRemoteCommand(ByVal aStr As String, ByVal b1 As String, ByVal b2 As String, ByVal b3 As String, ByVal b4 As String, ByVal b5 As String, ByVal b6 As String,
                                     ByVal b7 As String, ByVal b8 As String, ByVal b9 As String, ByVal b10 As String, ByVal b11 As String, ByVal b12 As String, ByVal aRadioNr As Integer)
        StringSubstitutions(aStr, b1, b2, b3, b4, b5, b6, b7, b8, b9, b10, b11, b12, False, aRadioNr)
    End Sub

    ''' <summary>
    ''' The test station XX1TEST checks calls against the issued calls: the calls of the check
    ''' partial file (master.scp) are read into Issued_Callsigns.
    ''' </summary>
    Private Sub Load_Callsign_Dictionary()
        If Issued_Callsigns Is Nothing Then Issued_Callsigns = New Dictionary(Of String, Integer)
        Dim path As String = FilePathMgr.Master_Scp.FilePath
        If Not IO.File.Exists(path) Then Exit Sub
        For Each line As String In IO.File.ReadAllLines(path)
            Dim aCall As String = UCase(Trim(line))
            If Len(aCall) > 2 AndAlso Not aCall.StartsWith("#") Then Issued_Callsigns(BaseCall(aCall)) = 1
        Next
    End Sub

    ''' <summary>The sideband of a band: LSB below 10 MHz, USB from there on.</summary>
    Private Shared Function BandSSB(ByVal aBand As Integer) As String
        Return If(aBand < 10, "LSB", "USB")
    End Function

    ''' <summary>The band of this window's radio.</summary>
    Private Function Band() As Single
        Return MyRadio().Band()
    End Function

#End Region

#Region "Radios, bandmaps and focus for the other windows"

    ''' <summary>
    ''' Sets both radios up again from the port settings (after a lost connection, or "Reset
    ''' Radios" on a bandmap) and ties the open bandmaps to them. Shared, so a call through the
    ''' class name makes no window.
    ''' </summary>
    Public Shared Sub SetUpRadiosAndBandmaps()
        Try
            ' Each radio takes its port and kind from the port settings: a radio on its own port
            ' (kNormalRadio); in SO2V radio 1's radio is the main one (kRelayRadio) and radio 2 its
            ' VFO B (kVFORadio); without a port, manual (kNoRadio).
            ' The radios let their old ports go first: a port taken out of the settings stayed open.
            Station.leftRadio.ClosePort()
            Station.rightRadio.ClosePort()
            Dim port1 As CYRETECPort = CYRETECPorts.BaseRadioPortFor(1)
            Dim port2 As CYRETECPort = If(IsSO2V, port1, CYRETECPorts.BaseRadioPortFor(2))
            Station.leftRadio.Port = port1
            Station.leftRadio.RadioInterfaceType = If(port1 Is Nothing, RadioCodes.kNoRadio, If(IsSO2V, RadioCodes.kRelayRadio, RadioCodes.kNormalRadio))
            Station.rightRadio.Port = port2
            Station.rightRadio.RadioInterfaceType = If(port2 Is Nothing, RadioCodes.kNoRadio, If(IsSO2V, RadioCodes.kVFORadio, RadioCodes.kNormalRadio))
            Station.leftRadio.Initialize(1)
            Station.rightRadio.Initialize(2)
            If LeftBandMap IsNot Nothing AndAlso Not LeftBandMap.IsDisposed Then InvokeIfRequired(LeftBandMap, Sub() LeftBandMap.InitRadio(Station.leftRadio))
            If RightBandmap IsNot Nothing AndAlso Not RightBandmap.IsDisposed Then InvokeIfRequired(RightBandmap, Sub() RightBandmap.InitRadio(Station.rightRadio))
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The band labels tell the frequency a click tunes to: all of them with All, else those of
    ''' the band of aFreq, where the radio has just stored aFreq for aMode.
    ''' </summary>
    Friend Sub SetBandButtonToolTips(ByVal All As Boolean, ByVal aFreq As Double, ByVal aMode As String)
        If TlpBandLabels Is Nothing OrElse Station.FocusRadio.FreqMgr Is Nothing Then Exit Sub
        If InvokeRequired Then
            If IsReadyToProcessInvokeCalls Then BeginInvoke(Sub() SetBandButtonToolTips(All, aFreq, aMode))
            Exit Sub
        End If
        Dim bandIndex As Integer = BandButtonSelectionDialog.BandIndexOf(BandFor(aFreq))
        For Each lbl As Control In TlpBandLabels.Controls
            If CStr(lbl.Tag) = "" Then Continue For
            Dim parts() As String = Split(CStr(lbl.Tag), "_")
            Dim bandFreq As Single = CSng(Val(parts(0)))
            If Not All AndAlso BandButtonSelectionDialog.BandIndexOf(bandFreq) <> bandIndex Then Continue For
            Dim modeStr As String = parts(1)
            ToolTip1.SetToolTip(lbl, modeStr & " " & Format(GetButtonClickFreq(bandFreq, modeStr), "0.0"))
        Next
    End Sub

    ''' <summary>Ctrl+Home (the {CTRLHOME} macro): the whole call is selected in the call box.</summary>
    Friend Sub SelectCallsignBox()
        InvokeIfRequired(Me, Sub()
                                 SelectEntireCallsign = True
                                 NextTab(CallSign, False)
                                 CallSign.Focus()
                                 LastControl = CallSign
                             End Sub)
    End Sub

    ''' <summary>The radios swap from another window (Available window, spot clicked).</summary>
    Friend Sub HandleSwapRadios()
        Station.SwapRadios()
    End Sub

    ''' <summary>The radios swap without retuning (SO2V, spot on the other receiver).</summary>
    Friend Sub HandleSwapRadiosWithoutSettingFrequency()
        Station.SwapRadiosWithoutSettingFrequency()
    End Sub

    ''' <summary>The entry window of radio RadioNum gets the focus, its call box the cursor.</summary>
    Friend Sub HandleSetFocusWindowNr(ByVal RadioNum As Integer)
        Station.FocusWindowNr = RadioNum
        Station.EntryWindowFor(RadioNum).CallSign.Focus()
    End Sub

    ''' <summary>Radio radionum jumps to the spot, whose call shows in that radio's call frame.</summary>
    Friend Sub HandleJump(ByVal spot As PacketSpot, ByVal radionum As Short)
        If spot Is Nothing Then Exit Sub
        Station.RadioFor(radionum).QsyMainReceiver(spot, True)
        Station.RaiseSpotAtFrequency(spot, radionum)
    End Sub

    ''' <summary>
    ''' A key pressed in another window ("name KeyDown =B") is handled as if pressed here, through
    ''' the key mappings: B comes with Ctrl (CQ repeat), C with Alt (ESM).
    ''' </summary>
    Friend Sub SendMeToRadio(ByVal aText As String)
        Dim key As Keys
        If Not [Enum].TryParse(Mid(aText, InStrRev(aText, "=") + 1), key) Then Exit Sub
        Dim keyCode As Short = CShort(key)
        Dim shift As Boolean = False
        Dim ctl As Boolean = (key = Keys.B)
        Dim alt As Boolean = (key = Keys.C)
        RemapKeyCode(keyCode, shift, ctl, alt, False)
    End Sub

#End Region

End Class
End Namespace
