' Builds the heading line shown in BearingInfo and handles keystrokes in the entry window's
' exchange boxes. SetBearingText tries sources in order: a valid grid, then call history locators,
' then a regional bearing from the section or country. It hands every grid case to
' UpdateBearingInfoText_GridSq, which adds distance and forward and reverse headings.
' LastGridSquare and LastCallsign keep their values between calls, so a repeat with the same grid
' or call returns early. Most KeyPress handlers turn Space into a move to the next box through
' NextTab, and EntryWindow_KeyDown passes other keys to RemapKeyCode.
Imports AlleRel.Net

Namespace AlleRel.Net
Partial Public Class EntryWindow

    Inherits CYRETECBaseForm


    ''' <summary>
    ''' exchobj is late bound, so any object with Text, SelectionStart and SelectionLength works.
    ''' With a column name, the text is first replaced by DBSupport.GetColumn for the current
    ''' callsign; with the default empty name the existing text is kept. Either way the whole text
    ''' ends up selected.
    ''' </summary>
    Friend Sub SetForOverwrite(ByRef exchobj As Object, Optional ByVal name As String = "")
        'Copy the callsign to the log item object 
        If name <> "" Then
            exchobj.Text = DBSupport.GetColumn(CallSign.Text, name)
        End If
        'Select all the text so it will be overwritten when new text is entered
        exchobj.SelectionStart = 0
        exchobj.SelectionLength = Len(exchobj.Text)
    End Sub


    ''' <summary>
    ''' CallHistoryGrid is a grid the caller already knows. Passing CallsignChangedCheck as False
    ''' skips both the unchanged-call early return and the call history lookup, so only grid,
    ''' section or country data are used.
    ''' </summary>
    Private Sub SetBearingText(Optional ByVal CallHistoryGrid As String = "", Optional ByVal CallsignChangedCheck As Boolean = True)
        ' Cleared first, so any exit that never reaches UpdateBearingInfoText_GridSq leaves no
        ' bearing number behind.
        BearingDegStr = ""

        'a new gridsquare has been entered.

        If GridSquareText.Text.Length > 3 AndAlso LastGridSquare = GridSquareText.Text Then Exit Sub
        ' Either early return means the heading for this grid was already built. A typed grid
        ' counts only when it is longer than three characters, so a short partial entry still
        ' recomputes.
        If CallHistoryGrid.Length > 0 AndAlso LastGridSquare = CallHistoryGrid Then Exit Sub

        ' A valid grid here beats every other source and is remembered in LastGridSquare for the
        ' early returns above.
        Dim gridsquare As String = ct.GridSquare
        If IsValidGridCheck(gridsquare, gridsquare.Length) Then
            LastGridSquare = gridsquare
            UpdateBearingInfoText_GridSq(gridsquare, "", "")
            Exit Sub
        End If

        Dim thiscallsign As String = CallSign.Text

        If CallsignChangedCheck = True Then
            ' With no typed call and no supplied grid, CalFrame's caption is used as the call
            ' unless it reads CQ-Frequency.
            If CalFrame.Text <> "CQ-Frequency" AndAlso thiscallsign.Length = 0 AndAlso CallHistoryGrid.Length = 0 Then thiscallsign = CalFrame.Text
            'no change to callsign, exit, probably reentering GetGridOrBearing
            If thiscallsign.Length > 0 AndAlso LastCallsign = thiscallsign Then
                Exit Sub
            Else
                LastCallsign = thiscallsign
            End If
        End If

        'its the callminder coming from ColorizeCallsign.
        'we already know its got a gridsquare and we don't have to look it up

        If CallHistoryGrid.Length > 0 Then
            ' A supplied grid that fails validation is not shown; the code falls through to the
            ' lookups below.
            If IsValidGridCheck(CallHistoryGrid, CallHistoryGrid.Length) Then
                UpdateBearingInfoText_GridSq(CallHistoryGrid, "", "")
                Exit Sub
            End If
        End If

        If CallsignChangedCheck Then
            If thiscallsign.Length = 0 Then
                ' An empty call still goes through Lookup before the country and call-info steps
                ' below read ct.CallHist; calls of one or two characters skip the lookup.
                ct.CallHist.Lookup(thiscallsign)
            ElseIf thiscallsign.Length > 2 Then

                Dim CtCallHist As CallHistory = ct.CallHist

                CtCallHist.Lookup(thiscallsign)
                ' If the call as typed has no history, the NormalizeCall form is tried, but only
                ' when it differs, so the same lookup never runs twice.
                If Not (CtCallHist.CallHistoryValid) Then
                    Dim ncall As String = NormalizeCall(thiscallsign)
                    If ncall <> thiscallsign Then CtCallHist.Lookup(ncall)
                End If
                If CtCallHist.CallHistoryValid Then
                    ' Locator1 wins. Locator2 is used only when Locator1 is not a valid grid, and
                    ' then the text Loc2 Heading takes the place of the name.
                    If IsValidGridCheck(CtCallHist.Locator1, CtCallHist.Locator1.Length) Then
                        UpdateBearingInfoText_GridSq(CtCallHist.Locator1, CtCallHist.Locator2, CtCallHist.Name)
                        LastGridSquare = CtCallHist.Locator1
                        Exit Sub
                    ElseIf IsValidGridCheck(CtCallHist.Locator2, CtCallHist.Locator2.Length) Then
                        UpdateBearingInfoText_GridSq(CtCallHist.Locator2, CtCallHist.Locator2, "Loc2 Heading")
                        LastGridSquare = CtCallHist.Locator2
                        Exit Sub
                    End If
                End If

            End If
        End If


        Dim BearingInfoStr As String = ""
        Dim CallInfoStr As String = ""

        ' Fallback without a grid: a valid section gives a regional bearing, otherwise the call's
        ' country is used below.
        If IsValidStateOrSection(ct.Sect) Then BearingInfoStr = ct.Country.BearingDescription(ct.Sect, True)

        ' The prefix is found only once and stored on ct, so later calls reuse it.
        If ct.CountryPrefix = "" Then
            ct.Country.FindCountry(thiscallsign)
            ct.CountryPrefix = ct.Country.CountryPrefix
        End If

        If BearingInfoStr.Trim.Length = 0 Then BearingInfoStr = ct.Country.BearingDescription(thiscallsign, False)

        ' Call info is added only when call history lookup is switched on and the last lookup was
        ' valid.
        If IsCallHistoryLookup AndAlso ct.CallHist.CallHistoryValid Then CallInfoStr = ct.CallHist.DescriptionNoGridSq

        ' Select Case True takes the first true branch. For example, a non-blank bearing text with
        ' blank call info fails the first case and matches the second, giving Regional, the
        ' bearing text and the sun description.
        Select Case True
            Case BearingInfoStr.Trim.Length > 0 And CallInfoStr.Trim.Length > 0 'both
                BearingInfo.Text = "Regional " & BearingInfoStr & " " & CallInfoStr & ct.Country.SunDescription(True)
            Case BearingInfoStr.Trim.Length > 0
                BearingInfo.Text = "Regional " & BearingInfoStr & ct.Country.SunDescription(True)
            Case BearingInfoStr.Trim.Length = 0 And CallInfoStr.Trim.Length > 0
                BearingInfo.Text = "No Heading," & CallInfoStr
            Case Else
                BearingInfo.Text = "No Heading"
        End Select

        ' An antenna is chosen only when a regional bearing exists.
        If BearingInfoStr.Trim.Length > 0 Then
            SelectAndSetAnt()
        End If


        Exit Sub

    End Sub

    ''' <summary>
    ''' Writes the target's latitude and longitude from the grid onto ct.Country, then measures
    ''' distance from the station and takes the forward bearing from the station's grid and the
    ''' reverse bearing from the target grid. Loc2 is shown only when it is longer than three
    ''' characters; NameStr is appended as given.
    ''' </summary>
    Private Sub UpdateBearingInfoText_GridSq(ByVal GridSquareStr As String, ByVal Loc2 As String, ByVal NameStr As String)
        Dim DistanceStr As String = ""
        Dim RevBearingStr As String = ""
        Dim reverse As Short

        Dim mygridsquare As String = Station.GridSquare

        With ct
            .Country.Latitude = LatFromGrid(GridSquareStr)
            .Country.Longitude = LongFromGrid(GridSquareStr)

            ' A North American station gets miles unless the contest sets IsNAbutUsesKm; both
            ' units are rounded to whole numbers.
            If Station.MyCountry.Continent = "NA" And Station.CurrentContest.IsNAbutUsesKm = False Then
                DistanceStr = Format(DistanceFrom(.Country.Latitude, .Country.Longitude, Station.Latitude, Station.Longitude) * MilePerKM, "0") & " mi "
            Else
                DistanceStr = Format(DistanceFrom(.Country.Latitude, .Country.Longitude, Station.Latitude, Station.Longitude), "0") & " km "
            End If
        End With

        Dim bearing As Short = GridBearing(mygridsquare, GridSquareStr)
        ' Kept as text in BearingDegStr, which SetBearingText clears at its start.
        BearingDegStr = bearing.ToString
        If N1MMIF.IsFixedDirectionalAutoSelect Then SelectAntenna(bearing)
        reverse = GridBearing(GridSquareStr, mygridsquare)

        ' When the target grid equals the station's own, the layout changes: the grid (plus Loc2
        ' if different) comes before the heading, Rev = is used, and no sun description is added.
        If mygridsquare <> GridSquareStr Then
            If Len(Loc2) > 3 Then RevBearingStr = " " & Loc2 & " "
            BearingInfo.Text = "Grid Hdg " & GridSquareStr & " " & Format(bearing, "0") & "°  Rev " & Format(reverse, "0") & "°  " & DistanceStr & RevBearingStr & NameStr & ct.Country.SunDescription(True)
        Else
            RevBearingStr = RevBearingStr & " " & GridSquareStr
            If Len(Loc2) > 3 Then
                If GridSquareStr <> Loc2 Then RevBearingStr = RevBearingStr & " " & Loc2
            End If
            BearingInfo.Text = "Grid Hdg " & RevBearingStr & "  " & Format(bearing, "0") & "°   " & "Rev = " & Format(reverse, "0") & "°   " & DistanceStr & "  " & NameStr
        End If


    End Sub


    ''' <summary>
    ''' Space moves on instead of typing when the text is selected, the contest is not DX, or the
    ''' box is empty, so only DX contests allow spaces inside a name. Non-DX contests force upper
    ''' case, and any typed key sets IsTypedExchange. A KeyAscii of 0 marks the key handled so
    ''' nothing is inserted.
    ''' </summary>
    Private Sub NameText_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NameText.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 32 And (NameText.SelectionLength > 0 Or Not Station.CurrentContest.IsDX Or Len(NameText.Text) = 0) Then

            NextTab(NameText)
            KeyAscii = 0

        Else

            If Station.CurrentContest.IsDX = False Then KeyAscii = Asc(UCase(Chr(KeyAscii)))
            IsTypedExchange = True
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True

    End Sub
    ''' <summary>
    ''' Space moves on only while the comment is blank; inside a comment it is typed normally.
    ''' </summary>
    Private Sub CommentText_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CommentText.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 32 And Trim(CommentText.Text) = "" Then
            NextTab(CommentText)
            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True

    End Sub


    ''' <summary>
    ''' Entering an empty sent report while a call is present in QSO mode runs TabPressed first. The
    ''' selection then covers only the second character (for a text of 599, the middle 9); in RQTC
    ''' mode the whole text is selected instead.
    ''' </summary>
    Private Sub SNTText_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SNTText.GotFocus


        Try

            If Len(SNTText.Text) = 0 And Len(CallSign.Text) > 0 And QTCMode = "QSO" Then TabPressed(Nothing, False)
            Station.FocusWindowNr = RadioNr

            SetTextBoxBackColor(Me, SNTText)
            SetSerialNumber()
            LastControl = SNTText

            SNTText.SelectionStart = 1
            SNTText.SelectionLength = 1
            If QTCMode = "RQTC" Then
                SNTText.SelectionStart = 0
                SNTText.SelectionLength = Len(SNTText.Text)
            End If
            HighlightNextButton()

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try


    End Sub


    ''' <summary>
    ''' Letters are upper-cased. Outside RQTC mode, Space fills both empty reports with RSTForMode
    ''' for the radio's current mode before moving on. In RQTC mode it runs SpacePressed and stores
    ''' a four-character entry in LastRQTCSentNr. The first branch sets KeyAscii to 0, so the second
    ''' cannot also fire for the same key.
    ''' </summary>
    Private Sub SNTText_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles SNTText.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        KeyAscii = Asc(UCase(Chr(KeyAscii)))

        If KeyAscii = 32 And QTCMode <> "RQTC" Then     'Space bar press
            If SNTText.Text = "" Then SNTText.Text = RSTForMode(ModeClass.ContactMode(RadioNr, -1))
            If RCVText.Text = "" Then RCVText.Text = RSTForMode(ModeClass.ContactMode(RadioNr, -1))
            KeyAscii = 0
            NextTab(SNTText)
        End If

        If KeyAscii = 32 And QTCMode = "RQTC" Then 'Space bar press
            KeyAscii = 0
            SpacePressed(False)
            If Len(SNTText.Text) = 4 Then
                LastRQTCSentNr = SNTText.Text
            End If
            NextTab(SNTText)
        End If


        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Space moves to the next box; any other key is upper-cased and typed.
    ''' </summary>
    Private Sub RCVText_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RCVText.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        KeyAscii = Asc(UCase(Chr(KeyAscii)))
        If KeyAscii = 32 Then     'Space bar press
            NextTab(RCVText)
            KeyAscii = 0
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If


    End Sub
    ''' <summary>
    ''' In CW modes CutNumberConv is applied first, and the digit filter then checks its result.
    ''' Only 48 to 57 ('0' to '9'), Backspace and Tab get through. For example '5' (53) passes,
    ''' while 'A' (65) is dropped unless the conversion turned it into a digit.
    ''' </summary>
    Private Sub RCVnrText_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RcvNrText.KeyPress


        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        KeyAscii = Asc(UCase(Chr(KeyAscii)))
        If KeyAscii = 32 Then
            NextTab(RcvNrText)
            KeyAscii = 0
        Else
            If InStr(ct.Mode, "CW") > 0 Then KeyAscii = CutNumberConv(KeyAscii)
            If Not ((KeyAscii >= 48 And KeyAscii <= 57) Or KeyAscii = Keys.Back Or KeyAscii = Keys.Tab) Then KeyAscii = 0
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If


    End Sub


    ''' <summary>
    ''' Returns the enabled, visible text box with the next higher TabIndex among the items that are
    ''' not skipped. When none is higher, it wraps to the lowest one, outside RQTC mode not a report.
    ''' With TestVariable set, it only returns the control and moves no focus.
    ''' </summary>
    Public Function NextTab(ByRef aCtl As System.Windows.Forms.TextBox, Optional ByRef TestVariable As Boolean = False) As Control
        ' 9999 means nothing has been found yet; the Tag values hold positions in Items.
        Dim LowestTab As Short = 9999
        Dim LowestTag As Short = 9999


        Dim j As Object
        Dim cnt As Short
        Dim ctrl1 As Object
        Dim thisCtrl As System.Windows.Forms.Control


        Dim UpperTag As Short = 9999
        Dim UpperTabIndex As Short = 9999


        Dim Items As LogItems = Station.CurrentContest.EntryWindowInfo
        ' A CallSign item is added to the contest's own list so the call box can be chosen. Every
        ' return path removes the item at position Items.count again, so the list is left as it
        ' was.
        Items.Add(LogItem.LogItemNameType.CallSign, 600)

        For Each j In Items
            ' cnt is the 1-based position of j in Items and is later used to index Items directly.
            cnt = cnt + 1
            If Station.CurrentContest.SkipItem(ct, j) = False Then
                thisCtrl = ControlNamed(j.ItemNameText, Nothing)

                ' Only enabled, visible text boxes count, other than InfoTextBox, and SntNrText
                ' counts only outside QSO mode.
                If TypeOf thisCtrl Is System.Windows.Forms.TextBox And thisCtrl.Name <> "InfoTextBox" AndAlso thisCtrl.Enabled And thisCtrl.Visible And (thisCtrl.Name <> "SntNrText" Or QTCMode <> "QSO") Then
                    ' The wrap skips the reports as the step forward does, so Space in the call box
                    ' (the highest TabIndex) goes to the first box to type.
                    If LowestTab > thisCtrl.TabIndex And ((thisCtrl.Name <> "SNTText" And thisCtrl.Name <> "RCVText") Or QTCMode = "RQTC") Then
                        LowestTab = thisCtrl.TabIndex
                        LowestTag = cnt
                    End If
                    ' Among boxes after the current one, the lowest TabIndex wins. For example,
                    ' with the current box at 3 and candidates at 5 and 7, 5 is chosen. SNTText,
                    ' RCVText, CWSpeed and SectionText are normally passed over. The reports come
                    ' back in RQTC mode, and SectionText comes back when there is no prefix, the
                    ' station is US/VE, or the contest is not CQWWRTTY.
                    If thisCtrl.TabIndex > aCtl.TabIndex Then
                        If UpperTabIndex > thisCtrl.TabIndex Then
                            'Field with tag is greater than curtab but not greater than the other fields
                            'this should be the one we want.
                            If thisCtrl.Name <> "SNTText" And thisCtrl.Name <> "RCVText" And thisCtrl.Name <> "CWSpeed" And thisCtrl.Name <> "SectionText" Then
                                UpperTabIndex = thisCtrl.TabIndex
                                UpperTag = cnt
                            End If
                            'but If serialnr or rcvnr in qtcmode then make them too then
                            'here.
                            If (thisCtrl.Name = "SNTText" Or thisCtrl.Name = "RCVText") And QTCMode = "RQTC" Then
                                UpperTabIndex = thisCtrl.TabIndex
                                UpperTag = cnt
                            End If
                            If thisCtrl.Name = "SectionText" And (Len(ct.CountryPrefix) = 0 Or ct.IsUSVE Or Station.CurrentContest.Name <> "CQWWRTTY") Then
                                UpperTabIndex = thisCtrl.TabIndex
                                UpperTag = cnt
                            End If

                        End If
                    End If


                End If
            End If

        Next
        If UpperTag <> 9999 Then
            If TestVariable Then
                NextTab = ControlNamed(Items(UpperTag).ItemNameText, Nothing)
                Items.Remove(Items.count)
                Exit Function
            End If
            ctrl1 = ControlNamed(Items(UpperTag).ItemNameText, Nothing)
            ' SSExchange gets focus only when call history lookup is off, but it is still
            ' returned.
            If Items(UpperTag).ItemNameText <> "SSExchange" Then
                ctrl1.Focus()
            ElseIf Not IsCallHistoryLookup Then
                ctrl1.Focus()
            End If
            NextTab = ControlNamed(Items(UpperTag).ItemNameText, Nothing) 'return control object
        Else
            If TestVariable Then
                NextTab = ControlNamed(Items(LowestTag).ItemNameText, Nothing)
                Items.Remove(Items.count)
                Exit Function
            End If

            ' On wrap in QSO mode the lowest box gets focus; with AutoSendChars set, the caret is
            ' first put at the end of the callsign. In other modes the wrap always goes to
            ' SNTText.
            If QTCMode = "QSO" Then

                If AutoSendChars > 0 AndAlso Items(LowestTag).ItemNameText = "CallSign" Then
                    CallSign.SelectionStart = CallSign.Text.Length
                End If
                ControlNamed(Items(LowestTag).ItemNameText, Nothing).Focus()
                NextTab = ControlNamed(Items(LowestTag).ItemNameText, Nothing) 'return control object

            Else
                SNTText.Focus()
                NextTab = SNTText
            End If
        End If
        Items.Remove(Items.count)


    End Function

    Private Sub EditBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EditBtn.Click
        ' The Edit button runs the same handler as the Edit Current Contact menu item.
        mnu_EditCurrentContact_Click(mnu_EditCurrentContact, New EventArgs)
    End Sub

    ''' <summary>
    ''' Keys are ignored until the form has loaded. Each key updates LastKeyTime, and a lone Ctrl,
    ''' Alt or Shift is marked handled. Other keys go to RemapKeyCode. AlreadyHandled is a form
    ''' field that is not reset here, so its value can come from RemapKeyCode or an earlier key.
    ''' </summary>
    Public Sub EntryWindow_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            Dim KeyCode As Short = eventArgs.KeyCode
            Dim Shift As Boolean = eventArgs.Shift
            Dim Control As Boolean = eventArgs.Control
            Dim Alt As Boolean = eventArgs.Alt

            If Not IsFormloadComplete Then Exit Sub 'Sometimes if startup takes a while the enty filed has the focus before we are ready

            LastKeyTime = GMTNow()
            ToggleFunctionKeys(eventArgs)


            Select Case KeyCode
                Case Keys.ControlKey, Keys.Menu, Keys.ShiftKey
                    AlreadyHandled = True

                Case Else
                    RemapKeyCode(KeyCode, Shift, Control, Alt, False)

            End Select


            If AlreadyHandled = True Then
                eventArgs.SuppressKeyPress = True 'Trick to avoid duplicate keystrokes in text fields.
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub


End Class
End Namespace
