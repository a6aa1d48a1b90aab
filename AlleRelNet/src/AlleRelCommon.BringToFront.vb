' Holds shared helpers for one module. The main group keeps the app's windows in front when the
' user returns from another application. SetBringAllToFront looks at the foreground window and
' sets the shared IsBringAllFormsToFront flag. BringAllFormsToTheFront reads that flag once,
' clears it, and restacks the forms through queued BeginInvoke calls that are guarded by
' IsReadyToProcessInvokeCalls. The rest are standalone helpers: tooltip style, OS name, control
' snapshots, combo sizing, rounded-rectangle drawing, percent-encoding, score-post URLs, and
' building comma-separated lists of .wav paths for spoken letters and numbers.
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.Application
Imports System.Text
Imports NorveNix


Namespace AlleRel.Net
Partial Module AlleRelCommon

#Region "Set Focus on Specific Window"

    ''' <summary>
    ''' Sets IsBringAllFormsToFront to True only when the foreground window changed since the last
    ''' call and is not one of this app's tracked windows. BringAllFormsToTheFront consumes the
    ''' flag.
    ''' </summary>
    Friend Sub SetBringAllToFront()
        ' Static, so it keeps its value between calls. Calling again while the same window stays
        ' in front returns early and leaves the flag as it was.
        Static LastForegroundHandle As IntPtr = IntPtr.Zero
        Dim ForegroundHandle As IntPtr

        Try
            ForegroundHandle = SafeNativeMethods.GetForegroundWindow()
            If ForegroundHandle = LastForegroundHandle Then Exit Sub
            LastForegroundHandle = ForegroundHandle
            ' Set the flag first, then clear it as soon as any reason not to restack is found.
            IsBringAllFormsToFront = True
            ' Walks OpenForms by index from the end of the collection down to zero.
            For I As Integer = My.Application.OpenForms.Count - 1 To 0 Step -1
                Dim Frm As Form = My.Application.OpenForms.Item(I)
                If Frm.Name = "Grayline" Then
                    ' These tool windows are matched through their CachedHandle member, not
                    ' Frm.Handle. A tool window that is open but not in front is skipped.
                    If CType(Frm, Grayline).CachedHandle = ForegroundHandle Then
                        IsBringAllFormsToFront = False
                        Exit Sub
                    End If
                    Continue For
                End If
                If Frm.Name = "MoveMultipliers" Then
                    If CType(Frm, MoveMultipliers).CachedHandle = ForegroundHandle Then
                        IsBringAllFormsToFront = False
                        Exit Sub
                    End If
                    Continue For
                End If
                ' Unlike the tool windows above, this dialog being open at all blocks restacking,
                ' whether or not it has focus.
                If Frm.Name = "BandButtonSelectionDialog" Then
                    IsBringAllFormsToFront = False
                    Exit Sub
                End If
                ' Contains, not equality, so any form whose Name includes this text is cast to
                ' BandSelectionDialog.
                If Frm.Name.Contains("BandSelectionDialog") Then
                    If CType(Frm, BandSelectionDialog).CachedHandle = ForegroundHandle Then
                        IsBringAllFormsToFront = False
                        Exit Sub
                    End If
                    Continue For
                End If
                If Frm.Name = "SpectrumWindow" Then
                    If CType(Frm, SpectrumWindow).CachedHandle = ForegroundHandle Then
                        IsBringAllFormsToFront = False
                        Exit Sub
                    End If
                    Continue For
                End If
                If Frm.Name.Contains("AvailableMultsAndQs") Then
                    If CType(Frm, AvailableMultsAndQs).CachedHandle = ForegroundHandle Then
                        IsBringAllFormsToFront = False
                        Exit Sub
                    End If
                    Continue For
                End If
                If Frm.Name = "TelnetClient" Then
                    If CType(Frm, TelnetClient).CachedHandle = ForegroundHandle Then
                        IsBringAllFormsToFront = False
                        Exit Sub
                    End If
                    Continue For
                End If
                ' Any of these named dialogs being open blocks restacking, whatever window is in
                ' front.
                If Frm.Name = "VBInputBox" OrElse
                        Frm.Name = "InputBoxWForm" OrElse
                        Frm.Name = "SpotCommentDialog" OrElse
                        Frm.Name = "EditLookupTable" OrElse
                        Frm.Name = "MsgForm" OrElse
                        Frm.Name = "SpectrumDialog" Then
                    IsBringAllFormsToFront = False
                    Exit Sub
                End If
                ' A form with an empty Name also blocks restacking.
                If Frm.Name = "" Then
                    IsBringAllFormsToFront = False
                    Exit Sub
                End If
                ' Any other form that is in focus not just listed above and see if it is EntryWindow
                If Frm.Handle = ForegroundHandle Then
                    IsBringAllFormsToFront = False
                    Exit Sub
                End If
            Next
            ' After the loop, the second entry window being in front also counts as our own
            ' window.
            If Station.EntryWindowFor(2) IsNot Nothing AndAlso Station.EntryWindowFor(2).Handle = ForegroundHandle Then
                IsBringAllFormsToFront = False
            End If
        Catch ex As Exception
            ' Any exception is reported, and the flag keeps whatever value it had reached.
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Restacks all open forms and finishes with aForm focused. It runs only once per arming by
    ''' SetBringAllToFront, because the flag is cleared before any work is done.
    ''' </summary>
    Friend Sub BringAllFormsToTheFront(ByVal aForm As EntryWindow)
        If Not IsBringAllFormsToFront Then
            Exit Sub
        End If
        IsBringAllFormsToFront = False

        ' First bring all windows except EntryWindow to front
        For I As Integer = My.Application.OpenForms.Count - 1 To 0 Step -1
            ' Forms are skipped by Name, so every form sharing aForm's Name is left out, as are
            ' all EntryWindow forms.
            Dim Frm As Form = My.Application.OpenForms.Item(I)
            If aForm.Name = Frm.Name Then
                Continue For ' aForm just got the focus
            End If
            If Frm.Name = "EntryWindow" Then
                Continue For
            End If
            ' DigitalMultiRXWindow is skipped when attached RX windows are enabled on either side.
            If DigitalMMTYIo.EnableAttachedRXWins1 And
                        Frm.Name = "DigitalMultiRXWindow" Then
                Continue For
            End If
            If DigitalMMTYIo.EnableAttachedRXWins2 And
                       Frm.Name = "DigitalMultiRXWindow" Then
                Continue For
            End If
            ' Need to handle the following to ensure they come to front because they do not 
            ' do this on their own
            ' Cann't look up based when Enable AttachWindows above so am doing by name
            Select Case Frm.Name
                Case "TelnetClient", "SpectrumWindow", "Grayline"
                    ' Activate is queued before BringToFront for these forms. Forms whose Name
                    ' contains "Available" get the same treatment below.
                    GenericInvoker(Frm, "Activate")
                Case Else
            End Select

            If Frm.Name.Contains("Available") Then
                GenericInvoker(Frm, "Activate")
            End If

            BringToFrontInvoker(Frm)
        Next

        ' The SO2R window is restored and raised only when it exists and aForm is not minimized.
        ' This call is synchronous, unlike the queued ones.
        If SO2RWindow IsNot Nothing And aForm.WindowState <> FormWindowState.Minimized Then
            SO2RWindow.WindowState = FormWindowState.Normal
            SO2RWindow.Visible = True
            SO2RWindow.BringToFront()
        End If

        ' Called directly, so it takes effect before any of the BeginInvoke calls queued above.
        ' Those run on the form's owning thread only after this method returns.
        Station.EntryWindowFor(1).BringToFront() ' Have EW1 come the front

        ' Queued after every other form in the loop, so its BringToFront runs after theirs on the
        ' same UI thread.
        BringToFrontInvoker(aForm) ' Now have the clicked on radio come the front. This is done to ensure it is the last one in the stack.

        ' Spectrum windows are queued after aForm.
        For Each Kvp In SpectrumWindowDictionary
            ' If the windows are not brought to the front to the front it sometimes does not show them.
            ' This ensures that they are shown.
            BringToFrontInvoker(Kvp.Value)
        Next

        ' Set Focus toEntryWindow that was popped to the front.
        If aForm.Name = "EntryWindow" Then
            ' Activation goes to aForm only when it is an EntryWindow; otherwise entry window 1 is
            ' activated.
            GenericInvoker(aForm, "Activate")
        Else
            GenericInvoker(Station.EntryWindowFor(1), "Activate")
        End If
        ' Focus runs immediately, ahead of the queued Activate calls.
        aForm.Focus() ' Give the radio that was supposed to be selected the focus. 
    End Sub

    ''' <summary>
    ''' Posts BringToFront to the form's owning thread. The call is dropped silently while shutting
    ''' down or before the handle exists, because BeginInvoke throws InvalidOperationException on a
    ''' form without a handle.
    ''' </summary>
    Friend Sub BringToFrontInvoker(aForm As Form) ' Because this is a framework type of module we need to take threading into account. ie BeginInvoke
        If IsReadyToProcessInvokeCalls(aForm) Then
            Dim aMethodInvoker As New BringToFrontInvokerDelegate(AddressOf BringMeToFront)
            aForm.BeginInvoke(aMethodInvoker, New Object() {aForm})
        End If
    End Sub

    Private Delegate Sub BringToFrontInvokerDelegate(ByVal aForm As Form)

    ''' <summary>
    ''' Target of BringToFrontInvokerDelegate. It runs on the form's UI thread.
    ''' </summary>
    Private Sub BringMeToFront(aForm As Form)

        aForm.BringToFront()
    End Sub

    ''' <summary>
    ''' Like BringToFrontInvoker, but the method to run is named by a string, for example
    ''' "Activate", and is resolved late-bound when the queued call runs.
    ''' </summary>
    Friend Sub GenericInvoker(aForm As Form, InvokeMethod As String) ' Because this is a framework type of module we need to take threading into account. ie BeginInvoke
        If IsReadyToProcessInvokeCalls(aForm) Then
            Dim aMethodInvoker As New GenericInvokerDelegate(AddressOf GenericMethod)
            aForm.BeginInvoke(aMethodInvoker, New Object() {aForm, InvokeMethod})
        End If
    End Sub

    Private Delegate Sub GenericInvokerDelegate(ByVal aForm As Form, aMethod As String)

    Private Sub GenericMethod(aForm As Form, aMethod As String)
        ' CallByName resolves the name at run time, so a misspelled method name fails only when
        ' the queued call executes on the UI thread.
        CallByName(aForm, aMethod, CallType.Method)
    End Sub
#End Region

    ''' <summary>
    ''' Maps the ToolTipStyle setting onto a tooltip. "None" only deactivates it and leaves
    ''' IsBalloon untouched. Any value other than "None" or "Balloon" gives an active rectangular
    ''' tooltip.
    ''' </summary>
    Friend Sub SetToolTipStyle(ByVal aTooltip As ToolTip)

        Select Case ToolTipStyle
            Case "None"
                aTooltip.Active = False
            Case "Balloon"
                aTooltip.Active = True
                aTooltip.IsBalloon = True
            Case Else
                aTooltip.Active = True
                aTooltip.IsBalloon = False
        End Select
    End Sub

    ''' <summary>
    ''' Raises an exception on purpose. In VB, `/` is floating-point division, so 1/0 gives
    ''' Infinity, and the implicit narrowing to Integer then throws OverflowException rather than
    ''' DivideByZeroException.
    ''' </summary>
    Friend Sub DoRuntimeError()

        Dim ZeroValue As Integer = 0
        Dim ZeroError As Integer
        ZeroError = 1 / ZeroValue

    End Sub
    ''' <summary>
    ''' Sends text to the telnet window only if TryGetFormIfOpen reports it open. Otherwise the text
    ''' is discarded. aStr is not changed here.
    ''' </summary>
    Friend Sub TelnetOutput(ByRef aStr As String)

        Dim aTelnet As TelnetClient = Nothing
        If TryGetFormIfOpen(aTelnet) = True Then
            aTelnet.Output(aStr, True)
        End If
    End Sub

    Friend Sub TalkToAnotherStation()

        IsResetRadios = True ' This is needed to be true because the QSO Data never gets save with this side steps some of the function.

        ' An empty TalkStn is replaced with "*" in the shared variable itself, so the change
        ' persists after this call.
        If Len(TalkStn) = 0 Then
            TalkStn = "*"
        End If
        Dim CallToAdd As String = TalkStn & " "

        Dim aTalk As Talk
        ' Reuses an existing Talk window if WindowNamed finds one; otherwise a new one is created.
        aTalk = WindowNamed("Talk")

        If aTalk Is Nothing Then
            aTalk = New Talk
        End If
        aTalk.WindowState = FormWindowState.Normal
        aTalk.BringToFront()
        aTalk.UserInput.Text = CallToAdd
        ' Places the caret past the prefilled call and its trailing space, so the user types the
        ' message after it.
        aTalk.UserInput.SelectionStart = aTalk.UserInput.Text.Length + 1
        aTalk.Show()
    End Sub

    ''' <summary>
    ''' Turns Environment.OSVersion into a short label. Platform picks the family, then Major and
    ''' Minor pick the release; for example, Win32NT 6.1 gives "Win7". Every Major 10 maps to
    ''' "Win10" regardless of Minor, and any combination not listed gives "Unknown".
    ''' </summary>
    Public Function GetOSVersion() As String

        Dim ver As String
        Try
            Select Case Environment.OSVersion.Platform
                Case PlatformID.Win32S
                    ver = "Win 3.1"
                Case PlatformID.Win32Windows
                    Select Case Environment.OSVersion.Version.Minor
                        Case 0
                            ver = "Win95"
                        Case 10
                            ver = "Win98"
                        Case 90
                            ver = "WinME"
                        Case Else
                            ver = "Unknown"
                    End Select
                Case PlatformID.Win32NT
                    Select Case Environment.OSVersion.Version.Major
                        Case 3
                            ver = "NT 3.51"
                        Case 4
                            ver = "NT 4.0"
                        Case 5
                            Select Case Environment.OSVersion.Version.Minor
                                Case 0
                                    ver = "Win2000"
                                Case 1
                                    ver = "WinXP"
                                Case 2
                                    ver = "Win2003"
                                Case Else
                                    ver = "Unknown"
                            End Select
                        Case 6
                            Select Case Environment.OSVersion.Version.Minor
                                Case 0
                                    ver = "Vista"
                                Case 1
                                    ver = "Win7"
                                Case 2
                                    ver = "Win8"
                                Case 3
                                    ver = "Win8.1"
                                Case Else
                                    ver = "Unknown"
                            End Select
                        Case 10
                            ver = "Win10"
                        Case Else
                            ver = "Unknown"
                    End Select
                Case PlatformID.WinCE
                    ver = "Win CE"
                Case Else
                    ver = "Unknown"
            End Select
        Catch ex As Exception
            ' On failure, logs the raw platform and version numbers and falls back to "Unknown".
            LogError("Unknown OS: Env - " & Environment.OSVersion.Platform & " Major - " & Environment.OSVersion.Version.Major & " Minor - " & Environment.OSVersion.Version.Minor, "", False)
            ver = "Unknown"
        End Try
        Return ver
    End Function

    ''' <summary>
    ''' Renders the control at its full Width and Height. For a form this includes the border and
    ''' title bar. The caller owns the returned Bitmap and must dispose it.
    ''' </summary>
    Friend Function GetControlImage(ctl As Control) As Bitmap
        Dim img As New Bitmap(ctl.Width, ctl.Height)
        ctl.DrawToBitmap(img, New Rectangle(0, 0, ctl.Width, ctl.Height))
        Return img
    End Function

    ''' <summary>
    ''' Crops the full window snapshot down to the client area. The intermediate full bitmap is
    ''' disposed by the Using block, and only the cropped result is returned.
    ''' </summary>
    Friend Function GetFormImageWithoutBorders(frm As Form) As Bitmap
        Using fullFormBitmap = GetControlImage(frm)
            Dim formClientTopLeft = frm.PointToScreen(New Point(0, 0))
            ' The offset is the distance from the window's outer corner to the client origin on
            ' screen. For example, with an 8-pixel border and a 31-pixel title bar, the crop
            ' source starts at (8, 31) and spans ClientSize.
            Dim formClientOffset = formClientTopLeft.X - frm.Left
            Dim formClientHeightOffset = formClientTopLeft.Y - frm.Top

            Dim finalWidth = frm.ClientSize.Width
            Dim finalHeight = frm.ClientSize.Height
            Dim result = New Bitmap(finalWidth, finalHeight)

            Using g = Graphics.FromImage(result)
                g.DrawImage(fullFormBitmap, 0, 0, New Rectangle(formClientOffset, formClientHeightOffset, finalWidth, finalHeight), GraphicsUnit.Pixel)
            End Using
            Return result
        End Using

    End Function

    ''' <summary>
    ''' Gate for every BeginInvoke in this module. It is False during shutdown or before the form's
    ''' window handle is created.
    ''' </summary>
    Friend ReadOnly Property IsReadyToProcessInvokeCalls(aForm As Form) As Boolean
        Get
            If IsShuttingDown Then Return False
            If aForm.IsHandleCreated = False Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    ''' <summary>
    ''' Sizes a combo box to its widest item, measured in the combo's own font, plus 20 pixels and
    ''' any caller-supplied extra.
    ''' </summary>
    Friend Sub SetComboWidth(ByVal aComboBox As ComboBox, Optional FormDependentAdditionalWidth As Integer = 0)
        Dim maxLength As Integer = 0
        ' Measurement borrows a Graphics from the default EntryWindow's CallSign control, not from
        ' the combo box itself.
        Using g As Graphics = EntryWindow.CallSign.CreateGraphics()
            For Each s As Object In aComboBox.Items
                If g.MeasureString(s.ToString, aComboBox.Font).Width > maxLength Then
                    ' MeasureString returns a Single, and assigning it to the Integer rounds it.
                    ' For example, a widest item of 87.6 becomes 88, giving a width of 108. With
                    ' no items the width is 20 plus the extra.
                    maxLength = g.MeasureString(s.ToString, aComboBox.Font).Width
                End If
            Next
        End Using
        aComboBox.Width = maxLength + 20 + FormDependentAdditionalWidth
    End Sub

    Friend Function IsVistaOrNewer() As Boolean

        ' Static cache. GetOSVersion always returns a non-empty label, so the OS lookup happens
        ' only on the first call.
        Static OSVersion As String = ""
        If OSVersion.Length = 0 Then OSVersion = GetOSVersion()
        Select Case OSVersion
            ' Only these labels count as Vista or newer. "Unknown" returns False.
            Case "Win10", "Win7", "Win8", "Win8.1", "Vista"
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Draws a one-pixel outline with four quarter-circle corners of the given diameter, joined by
    ''' straight edges. The method leaves the caller's Graphics set to HighQuality smoothing.
    ''' </summary>
    Public Sub DrawRoundedRectangle(ByVal objGraphics As Graphics, ByVal m_intxAxis As Integer, ByVal m_intyAxis As Integer, ByVal m_intWidth As Integer, ByVal m_intHeight As Integer, ByVal m_diameter As Integer, ByVal ForeColor As Color)

        objGraphics.SmoothingMode = SmoothingMode.HighQuality

        Dim RectRegion As RectangleF = New RectangleF(m_intxAxis, m_intyAxis, m_intWidth, m_intHeight)

        ' A single corner rectangle is moved clockwise from corner to corner. The arcs use GDI+
        ' angles, measured clockwise from the positive x axis: 180 is top-left, 270 top-right, 0
        ' bottom-right and 90 bottom-left.
        Dim Roundcorner As RectangleF = New RectangleF(RectRegion.Location, New SizeF(m_diameter, m_diameter)) ' UpperLeft

        Using myPen = New Pen(ForeColor)
            myPen.Width = 1
            objGraphics.DrawArc(myPen, Roundcorner, 180, 90)
            ' Edges run between the arc endpoints, half a diameter in from each corner. For x=10,
            ' w=100, d=20, the top edge spans x 20 to 100. CInt rounds half to even, so d=5 gives
            ' an inset of 2.
            objGraphics.DrawLine(myPen, m_intxAxis + (CInt(m_diameter / 2)), m_intyAxis, m_intxAxis + m_intWidth - (CInt(m_diameter / 2)), m_intyAxis)
            Roundcorner.X = RectRegion.Right - m_diameter
            objGraphics.DrawArc(myPen, Roundcorner, 270, 90)
            objGraphics.DrawLine(myPen, m_intxAxis + m_intWidth, m_intyAxis + (CInt(m_diameter / 2)), m_intxAxis + m_intWidth, m_intyAxis + m_intHeight - (CInt(m_diameter / 2)))
            Roundcorner.Y = RectRegion.Bottom - m_diameter
            objGraphics.DrawArc(myPen, Roundcorner, 0, 90)
            objGraphics.DrawLine(myPen, m_intxAxis + (CInt(m_diameter / 2)), m_intyAxis + m_intHeight, m_intxAxis + m_intWidth - (CInt(m_diameter / 2)), m_intyAxis + m_intHeight)
            Roundcorner.X = RectRegion.Left
            objGraphics.DrawArc(myPen, Roundcorner, 90, 90)
            objGraphics.DrawLine(myPen, m_intxAxis, m_intyAxis + (CInt(m_diameter / 2)), m_intxAxis, m_intyAxis + m_intHeight - (CInt(m_diameter / 2)))
        End Using
    End Sub

    ''' <summary>
    ''' Keeps only ASCII digits and letters. Every other character, including space, "-", "." and
    ''' "_", becomes %XX, so "A b" becomes "A%20b" and "-" becomes "%2D".
    ''' </summary>
    Public Function URLEncode(ByVal Text As String) As String
        Dim i As Integer
        Dim sTemp As String
        Dim iAsc As Integer

        Dim Result As New StringBuilder(16384)

        Try
            For i = 1 To Len(Text)
                sTemp = Mid(Text, i, 1)
                iAsc = Asc(sTemp)
                Select Case iAsc
                    Case 48 To 57, 65 To 90, 97 To 122
                        Result.Append(sTemp)
                    Case Else
                        sTemp = "%" & Right("00" & Hex(iAsc), 2)
                        Result.Append(sTemp)
                End Select
            Next
        Catch ex As Exception
            ' If an error occurs, it is reported and whatever was encoded so far is returned.
            HandleError(ex, "", "", "")
        End Try
        Return Result.ToString
    End Function

    ''' <summary>
    ''' Two known server names map to fixed post endpoints. For the first, an empty username selects
    ''' the plain endpoint and any other username the authenticated HTTPS one. Any other server name
    ''' is returned unchanged as the URL.
    ''' </summary>
    Public Function SetRunningScoreURL(ByRef servername As String, ByRef username As String) As String
        SetRunningScoreURL = ""

        Select Case servername
            Case "cqcontest.net"
                If username = "" Then
                    SetRunningScoreURL = "http://cqcontest.net/postscore.jsp"
                Else
                    ' New User Score Post
                    SetRunningScoreURL = "https://cqcontest.net/authpostscore.jsp"
                End If
            Case "score distributor server"
                SetRunningScoreURL = "http://scoredistributor.net/"
            Case Else
                SetRunningScoreURL = servername
        End Select

    End Function

    ''' <summary>
    ''' Late-bound on Object, so any control exposing SelectionStart, SelectionLength and Text
    ''' works. Selecting all the text makes the next keystroke replace it.
    ''' </summary>
    Public Sub SetForOverwrite(ByRef exchobj As Object, Optional name As String = "")
        exchobj.SelectionStart = 0
        exchobj.SelectionLength = Len(exchobj.Text)
    End Sub

    Friend Function GetLettersPath() As String

        Dim LetFilePath As String

        ' Every {OPERATOR} and {WAVDIR} token is replaced, without regard to case. For example,
        ' "Letters\{OPERATOR}\" with operator ABC becomes "Letters\ABC\".
        LetFilePath = Replace(LettersFilePath, "{OPERATOR}", OpOrStationCall(False), 1, -1, CompareMethod.Text)
        LetFilePath = Replace(LetFilePath, "{WAVDIR}", WavDir, 1, -1, CompareMethod.Text)
        LetFilePath = Trim(LetFilePath)

        ' A bare "\" means the letters folder itself. Callers append file names directly, so the
        ' result should end with a separator.
        If LetFilePath = "\" Then
            Return FilePathMgr.FolderPathUserLettersNumbersFiles & "\"
        Else
            Return FilePathMgr.FolderPathUserLettersNumbersFiles & "\" & LetFilePath
        End If
    End Function


    ''' <summary>
    ''' Spells a string one character at a time as a comma-separated list of .wav paths. For
    ''' example, "A?" with path P becomes "P\A.wav,P\QUERY.wav".
    ''' </summary>
    Friend Function StringAsCommaString(ByVal aString As String) As String

        Dim s As String = ""
        Dim s1 As String = ""
        Dim i As Short
        Dim letpath As String

        letpath = GetLettersPath()
        For i = 1 To Len(aString)
            s = s & "," & letpath & Mid(aString, i, 1) & ".wav"
        Next i

        ' "?", "/" and character code 28 become word file names, applied to the whole assembled
        ' list.
        s = ReplaceAll(s, "?", "QUERY")
        s = ReplaceAll(s, "/", "STROKE")
        s = ReplaceAll(s, Chr(28), "POINT")
        ' Drops the leading comma. An empty input returns an empty string.
        If Len(s) > 1 Then
            s1 = Mid(s, 2)
        End If

        Return s1
    End Function

    ''' <summary>
    ''' Returns True only when all 30 number recordings exist: 0 to 20, the tens from 30 to 90,
    ''' HUNDRED and THOUSAND. It stops at the first missing file, so at most one message is shown.
    ''' </summary>
    Friend Function AdvancedNumberingFileCheck() As Boolean

        Dim letpath As String = GetLettersPath()

        AdvancedNumberingFileCheck = False

        If Not TryIsFilePathValidAndErrorMessage(letpath & "0.wav") Then Exit Function
        If Not TryIsFilePathValidAndErrorMessage(letpath & "1.wav") Then Exit Function
        If Not TryIsFilePathValidAndErrorMessage(letpath & "2.wav") Then Exit Function
        If Not TryIsFilePathValidAndErrorMessage(letpath & "3.wav") Then Exit Function
        If Not TryIsFilePathValidAndErrorMessage(letpath & "4.wav") Then Exit Function
        If Not TryIsFilePathValidAndErrorMessage(letpath & "5.wav") Then Exit Function
        If Not TryIsFilePathValidAndErrorMessage(letpath & "6.wav") Then Exit Function
        If Not TryIsFilePathValidAndErrorMessage(letpath & "7.wav") Then Exit Function
        If Not TryIsFilePathValidAndErrorMessage(letpath & "8.wav") Then Exit Function
        If Not TryIsFilePathValidAndErrorMessage(letpath & "9.wav") Then Exit Function
        If Not TryIsFilePathValidAndErrorMessage(letpath & "10.wav") Then Exit Function
        If Not TryIsFilePathValidAndErrorMessage(letpath & "11.wav") Then Exit Function
        If Not TryIsFilePathValidAndErrorMessage(letpath & "12.wav") Then Exit Function
        If Not TryIsFilePathValidAndErrorMessage(letpath & "13.wav") Then Exit Function
        If Not TryIsFilePathValidAndErrorMessage(letpath & "14.wav") Then Exit Function
        If Not TryIsFilePathValidAndErrorMessage(letpath & "15.wav") Then Exit Function
        If Not TryIsFilePathValidAndErrorMessage(letpath & "16.wav") Then Exit Function
        If Not TryIsFilePathValidAndErrorMessage(letpath & "17.wav") Then Exit Function
        If Not TryIsFilePathValidAndErrorMessage(letpath & "18.wav") Then Exit Function
        If Not TryIsFilePathValidAndErrorMessage(letpath & "19.wav") Then Exit Function
        If Not TryIsFilePathValidAndErrorMessage(letpath & "20.wav") Then Exit Function
        If Not TryIsFilePathValidAndErrorMessage(letpath & "30.wav") Then Exit Function
        If Not TryIsFilePathValidAndErrorMessage(letpath & "40.wav") Then Exit Function
        If Not TryIsFilePathValidAndErrorMessage(letpath & "50.wav") Then Exit Function
        If Not TryIsFilePathValidAndErrorMessage(letpath & "60.wav") Then Exit Function
        If Not TryIsFilePathValidAndErrorMessage(letpath & "70.wav") Then Exit Function
        If Not TryIsFilePathValidAndErrorMessage(letpath & "80.wav") Then Exit Function
        If Not TryIsFilePathValidAndErrorMessage(letpath & "90.wav") Then Exit Function
        If Not TryIsFilePathValidAndErrorMessage(letpath & "HUNDRED.wav") Then Exit Function
        If Not TryIsFilePathValidAndErrorMessage(letpath & "THOUSAND.wav") Then Exit Function

        Return True

    End Function

    ''' <summary>
    ''' Shows a not-found message for a missing file and returns the test result.
    ''' </summary>
    Private Function TryIsFilePathValidAndErrorMessage(path As String) As Boolean

        Dim Test As Boolean = IsFilePathValid(path)
        If Not Test Then ShowMessage("File " & path & " was not found.")
        Return Test

    End Function

    ''' <summary>
    ''' Converts a digit string into a comma-separated list of spoken .wav paths. Input with a
    ''' leading zero is spelled digit by digit, so "07" gives P0.wav,P7.wav. Lengths 1 to 5 are sent
    ''' to the matching helper, and anything else returns an empty string.
    ''' </summary>
    Public Function NumberStringAsCommaString(ByVal aString As String) As String

        Dim letterspath As String

        NumberStringAsCommaString = ""
        letterspath = GetLettersPath()
        aString = Trim(aString)

        If Left(aString, 1) = "0" Or Left(aString, 2) = "00" Then
            Return OneNumber(letterspath, aString)
        End If

        Select Case Len(Trim(aString))
            Case 1
                Return OneNumber(letterspath, aString)
            Case 2
                Return TwoNumber(letterspath, aString)
            Case 3
                Return ThreeNumber(letterspath, aString)
            Case 4
                Return FourNumber(letterspath, aString)
            Case 5
                Return FiveNumber(letterspath, aString)
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Emits one file per character, in order, with no special handling for numbers.
    ''' </summary>
    Friend Function OneNumber(ByVal LettersPath As String, ByVal aString As String) As String

        Dim i As Short
        Dim s As String = ""

        For i = 1 To Len(aString)
            s = s & "," & LettersPath & Mid(aString, i, 1) & ".wav"
        Next i

        If Len(s) > 1 Then
            Return Mid(s, 2)
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Speaks a two-character number using whole-number recordings where they exist. "15" gives
    ''' P15.wav, "40" gives P40.wav, and "47" gives P40.wav,P7.wav.
    ''' </summary>
    Friend Function TwoNumber(ByVal LettersPath As String, ByVal aString As String) As String

        Dim FirstNum As Double

        TwoNumber = ""
        ' Val returns 0 for a non-digit first character. Such input falls into case 0, and only
        ' the last character is spoken.
        FirstNum = Val(Left(aString, 1))

        Select Case FirstNum
            Case 0
                TwoNumber = OneNumber(LettersPath, Right(aString, 1))
                Exit Function
            Case 1
                ' Ten through nineteen each have a single recording, so the number is not split.
                TwoNumber = LettersPath & "1" & Right(aString, 1) & ".wav"
            Case 2, 3, 4, 5, 6, 7, 8, 9
                ' A zero units digit means the tens recording alone is enough.
                If Right(aString, 1) = 0 Then
                    TwoNumber = LettersPath & Left(aString, 1) & "0" & ".wav"
                Else
                    TwoNumber = LettersPath & Left(aString, 1) & "0" & ".wav" & "," & OneNumber(LettersPath, Right(aString, 1))
                End If
        End Select

    End Function

End Module
End Namespace
