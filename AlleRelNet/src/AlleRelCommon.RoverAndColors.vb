' Shared helpers for the main module: changing the rover location, looking up language text,
' closing lost-communication dialogs, logging message pumps, loading key mappings, and applying
' theme fonts and colors. ChangeRoverQTH validates the new location according to the current
' contest, may update the station's grid and coordinates, then saves the rover location and
' re-spots the bandmap. The font and color routines walk a form's control tree recursively and
' depend on AppStyles holding the active theme. Option Strict Off is needed here because SetColors
' and BackGroundColorFor use late-bound members on Object and untyped values.
Option Strict Off
Option Explicit On

Imports System.Data.SQLite
Imports System.IO.Ports
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports AlleRel.AlleRelSE
Imports AlleRel.RadioNameSpace

Namespace AlleRel.Net


Partial Module AlleRelCommon
#Region "Common Declarations"


#End Region

#Region "Common Functions"

    ''' <summary>
    ''' Returns True unless a rejection path returns False. The county/grid line state and the
    ''' radio-reset flag are cleared before the prompt, so they stay cleared even when the input is
    ''' rejected.
    ''' </summary>
    Function ChangeRoverQTH() As Boolean
        ChangeRoverQTH = True

        CountyGridLineStr = ""
        CountyGridLineIncrSerNum = False
        IsResetRadios = True
        Dim NewRoverQth = InputBox("Enter the new Rover QTH.")
        NewRoverQth = UCase(NewRoverQth)

        ' QSO party and WFD entries are checked against the county or section lookup, not as
        ' grids. They jump straight to do_recalc untrimmed, where trimming and the 10-character
        ' cap are applied.
        If Station.CurrentContest.Name = "QSOPARTY" Then
            If Len(ValidateInLookup("QSOPARTY", NewRoverQth, Station.CurrentContestInstance.SubType, False)) = 0 Then
                MsgBox("  Invalid county, no change made.  ", MsgBoxStyle.Critical, "Invalid County")
                Return False
            End If
            GoTo do_recalc
        End If

        If Station.CurrentContest.Name = "WFD" Then
            If Len(ValidateInLookup("SECTION", NewRoverQth, Station.CurrentContestInstance.SubType, False)) = 0 Then
                MsgBox("  Invalid Section, no change made.  ", MsgBoxStyle.Critical, "Invalid Section")
                Return False
            End If
            GoTo do_recalc
        End If

        ' The four-character check is tried first. Whether or not the user accepts the station
        ' update, control falls through to do_recalc with the entry cut to at most six characters.
        If IsValidGridCheck(NewRoverQth, 4) Then
            NewRoverQth = Left(Trim(NewRoverQth), 6)

            If CStr(MsgBox("Would you like the Station Long/Lat changed so '" & NewRoverQth & "' is used for beam heading calculations?", MsgBoxStyle.YesNo, "Change Station Information?")) = vbYes Then
                Station.GridSquare = NewRoverQth
                Station.Latitude = LatFromGrid(NewRoverQth)
                Station.Longitude = LongFromGrid(NewRoverQth)

                Station.ToRow()
            End If

        ElseIf IsValidGridCheck(NewRoverQth, 6) Then

            ' In this contest the station grid and coordinates are overwritten without asking.
            If Station.CurrentContest.Name = "ECLIPSE" Then
                NewRoverQth = Left(Trim(NewRoverQth), 6)
                Station.GridSquare = NewRoverQth
                Station.Latitude = LatFromGrid(NewRoverQth)
                Station.Longitude = LongFromGrid(NewRoverQth)

                Station.ToRow()
                NewRoverQth = Left(NewRoverQth, 6)
                GoTo do_recalc

            End If

            ' The new location must be at least 16 units from the current station coordinates,
            ' which the message reports as km. For example, a distance of 12.3 is rejected and
            ' nothing changes. A distance of 20 goes on to the confirmation prompt.
            If Station.CurrentContest.Name = "ARRL10GHZ" Then
                NewRoverQth = Left(Trim(NewRoverQth), 6)
                Dim dist As Double = DistanceFrom(Station.Latitude, Station.Longitude, LatFromGrid(NewRoverQth), LongFromGrid(NewRoverQth))
                If dist < 16 Then
                    MsgBox("Entered location (" & NewRoverQth & ") is less than 16 km away from previouse one (" & Station.GridSquare & "): " & dist & "km. Input ignored." & vbCr & vbCr & "Note: Mixing four and six character grid square Rover QTH entries will cause dupe check errors.", MsgBoxStyle.Information, "Distance Check")
                    ShowStatus("RoverQth, input ignored.", False, False, StatusType.Info, False)
                    Return False
                Else
                    ' Declining here rejects the whole change rather than keeping the rover
                    ' location. The station coordinates and RoverQTH are only updated together.
                    If CStr(MsgBox("Would you like the Station Long/Lat changed so '" & NewRoverQth & "' is used for beam heading calculations?" & vbCr & vbCr & "The RoverQTH will be set to '" & Left(NewRoverQth, 6) & "'.", MsgBoxStyle.YesNo, "Change Station Information?")) = vbYes Then
                        Station.GridSquare = NewRoverQth
                        Station.Latitude = LatFromGrid(NewRoverQth)
                        Station.Longitude = LongFromGrid(NewRoverQth)
                        Station.ToRow()
                        NewRoverQth = Left(NewRoverQth, 6)
                        GoTo do_recalc
                    Else
                        MsgBox("Open the Station Information window and set Rover QTH and your Grid Square for beam heading calculations." & vbCr & vbCr & "Note: Mixing four and six character grid square Rover QTH entries will cause dupe check errors.", MsgBoxStyle.Information, "Manual Entry Required")
                        ShowStatus("RoverQth, input ignored.", False, False, StatusType.Info, False)
                        Return False
                    End If
                End If
            End If

            ' Same confirmation flow as ARRL10GHZ but without the distance check.
            If Station.CurrentContest.Name = "ARRL-222" Then
                NewRoverQth = Left(Trim(NewRoverQth), 6)

                If CStr(MsgBox("Would you like the Station Long/Lat changed so '" & NewRoverQth & "' is used for beam heading calculations?" & vbCr & vbCr & "The RoverQTH will be set to '" & Left(NewRoverQth, 6) & "'.", MsgBoxStyle.YesNo, "Change Station Information?")) = vbYes Then
                    Station.GridSquare = NewRoverQth
                    Station.Latitude = LatFromGrid(NewRoverQth)
                    Station.Longitude = LongFromGrid(NewRoverQth)
                    Station.ToRow()
                    NewRoverQth = Left(NewRoverQth, 6)
                    GoTo do_recalc
                Else
                    MsgBox("Open the Station Information window and set Rover QTH and your Grid Square for beam heading calculations." & vbCr & vbCr & "Note: Mixing four and six character grid square Rover QTH entries will cause dupe check errors.", MsgBoxStyle.Information, "Manual Entry Required")
                    ShowStatus("RoverQth, input ignored.", False, False, StatusType.Info, False)
                    Return False
                End If
            End If


            ' For all other contests the station gets the full six-character grid but the rover
            ' location keeps only four. For example, "FN31PR" sets Station.GridSquare to "FN31PR"
            ' and RoverQTH to "FN31".
            NewRoverQth = Left(Trim(NewRoverQth), 6)

            If CStr(MsgBox("Would you like the Station Long/Lat changed so '" & NewRoverQth & "' is used for beam heading calculations?" & vbCr & vbCr & "The RoverQTH will be set to '" & Left(NewRoverQth, 4) & "'.", MsgBoxStyle.YesNo, "Change Station Information?")) = vbYes Then
                Station.GridSquare = NewRoverQth
                Station.Latitude = LatFromGrid(NewRoverQth)
                Station.Longitude = LongFromGrid(NewRoverQth)
                Station.ToRow()

                NewRoverQth = Left(NewRoverQth, 4)
            Else
                MsgBox("Open the Station Information window and set Rover QTH and your Grid Square for beam heading calculations." & vbCr & vbCr & "Note: Mixing four and six character grid square Rover QTH entries will cause dupe check errors.", MsgBoxStyle.Information, "Manual Entry Required")
                ShowStatus("RoverQth, input ignored.", False, False, StatusType.Info, False)
                Return False
            End If

        Else
            MsgBox("  Invalid Grid Square Entered: " & NewRoverQth & vbCr & vbCr & " Input ignored, no change made.  ", MsgBoxStyle.Critical, "Invalid Grid Square")
            Return False
        End If

' Every accepted path reaches here. An empty value makes no change but still returns True.
do_recalc:
        If Len(NewRoverQth) > 0 Then
            ShowStatus("Recalculating Bandmap spots.....", False, False, StatusType.Info, False)

            ' Saved trimmed and capped at 10 characters, then persisted before the bandmap is
            ' recalculated, so re-spotting uses the new location.
            Station.RoverQTH = Left(Trim(NewRoverQth), 10)

            Station.ToRow()

            PacketManager.ReSpotAll()

            ShowStatus("", False, False, StatusType.Info, False)

        End If

    End Function

    ''' <summary>
    ''' Looks up the text for an abbreviation under the current language and falls back to the
    ''' abbreviation itself when no row is found. There is no Catch, so lookup errors propagate to
    ''' the caller. The Finally still closes the reader on both the early Return and an exception.
    ''' </summary>
    Function GetLangText(anAbbreviation As String) As String
        Dim mySQLreader As SQLiteDataReader = Nothing
        Try
            mySQLreader = AdminDb.LookupTable.SelectByTypeAndAbbreviation(CurrentLanguage, anAbbreviation, "", "key")

            If mySQLreader.Read Then
                Return mySQLreader.Item("Key")
            End If

            ' If we get here then we failed to read a value
            Return anAbbreviation
        Finally
            CloseSQLiteDataReader(mySQLreader)
        End Try
    End Function

    ''' <summary>
    ''' Searches by window title for the lost-communication dialogs of radio 1 and radio 2 and posts
    ''' WM_CLOSE to any found. The handle variable is reused to hold SendMessage's result, which is
    ''' then ignored.
    ''' </summary>
    Sub KillLostCommunicationWindow()
        Dim CyretecHwnd As Long

        CyretecHwnd = FindWindowContaining("CYRETEC Logger Lost Communication with Radio 1", False)

        If CyretecHwnd <> 0 Then
            CyretecHwnd = SendMessage(CyretecHwnd, WM_CLOSE, 0, 0)
        End If

        CyretecHwnd = FindWindowContaining("CYRETEC Logger Lost Communication with Radio 2", False)

        If CyretecHwnd <> 0 Then
            CyretecHwnd = SendMessage(CyretecHwnd, WM_CLOSE, 0, 0)
        End If

    End Sub

    ''' <summary>
    ''' The caller's member name and line number are filled in at the call site. StackTrace(1) skips
    ''' this method's own frame, so frame 0 is the direct caller and frame 1 its caller. The log
    ''' entry is written before messages are pumped.
    ''' </summary>
    Sub LoggedDoEvents(<CallerMemberName> Optional caller As String = "", <CallerLineNumber> Optional line As Integer = 0)
        Dim st As StackTrace = New StackTrace(1, False)
        Dim f1 = If(st.FrameCount > 0, st.GetFrame(0).GetMethod.Name, "")
        Dim f2 = If(st.FrameCount > 1, st.GetFrame(1).GetMethod.Name, "")
        LogError(String.Format("DoEvents: {0} line {1} <- {2} <- {3}", caller, line, f1, f2), "", False)

        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Colors only the direct drop-down items of one menu, not nested sub-menus; items are
    ''' late-bound Objects. Separators always stay visible when the form background equals the
    ''' system Control color. Otherwise they are hidden only when IsRemoveSeparators is True.
    ''' </summary>
    Friend Sub SetColors(aMenu As ToolStripMenuItem, Optional IsRemoveSeparators As Boolean = False)
        Dim aItem As Object
        For Each aItem In aMenu.DropDownItems
            Dim anItemType = TypeName(aItem)
            If anItemType = "ToolStripSeparator" Then
                If AppStyles.FormBackColor.ToArgb = SystemColors.Control.ToArgb Then
                    aItem.visible = True
                Else
                    aItem.visible = Not IsRemoveSeparators
                End If
            End If
            aItem.backcolor = AppStyles.FormBackColor
            aItem.forecolor = AppStyles.FormForeColor
        Next
        aMenu.ForeColor = AppStyles.FormForeColor
        aMenu.BackColor = AppStyles.FormBackColor
    End Sub

    ''' <summary>
    ''' Clears the caller's list first, so it ends up holding only database mappings. Each entry is
    ''' {Abbreviation, Key}. Returns True if at least one row was read, even if an error occurs
    ''' afterwards. Errors go to HandleError instead of propagating.
    ''' </summary>
    Friend Function LoadKeyMappings(keymaps As List(Of String())) As Boolean

        keymaps.Clear()
        LoadKeyMappings = False
        Dim mySQLReader As SQLiteDataReader = Nothing
        Try

            mySQLReader = AdminDb.ExecuteQuery("Select Key, Abbreviation from lookup where type = 'KEYMAPS'")
            ' The header message is shown only when mappings exist, before the per-mapping lines.
            If mySQLReader.HasRows Then
                ShowMessage("Key mappings in effect for: " & OpOrStationCall(False))
            End If

            While mySQLReader.Read
                Dim aMap() As String = {"", ""}
                aMap(0) = mySQLReader("Abbreviation")
                aMap(1) = mySQLReader("Key")
                keymaps.Add(aMap)
                LoadKeyMappings = True
                ShowMessage(aMap(0) & " --> " & aMap(1))
            End While
        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            CloseSQLiteDataReader(mySQLReader)
        End Try
    End Function

    ''' <summary>
    ''' Matches on the exact runtime type name, so classes derived from these controls are not
    ''' restyled. Recurses into every child collection, including containers whose own type is not
    ''' listed.
    ''' </summary>
    Friend Sub SetFormFonts(ctls As Control.ControlCollection)
        With AppStyles
            For Each ctl As Control In ctls
                Dim ctlType = TypeName(ctl)
                Select Case ctlType
                    Case "CheckBox", "ComboBox", "Label", "TextBox"
                        ctl.Font = .SmallFont
                    Case "Button"
                        ctl.Font = .SmallFont
                        CType(ctl, Button).FlatStyle = .ButtonStyle
                End Select
                If ctl.HasChildren Then
                    SetFormFonts(ctl.Controls)
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Same walk as SetFormFonts, but applies SmallFont2 and also restyles GroupBox controls.
    ''' </summary>
    Friend Sub SetFormFonts2(ctls As Control.ControlCollection)
        With AppStyles
            For Each ctl As Control In ctls
                Dim ctlType = TypeName(ctl)
                Select Case ctlType
                    Case "CheckBox", "ComboBox", "Label", "TextBox", "GroupBox"
                        ctl.Font = .SmallFont2
                    Case "Button"
                        ctl.Font = .SmallFont2
                        CType(ctl, Button).FlatStyle = .ButtonStyle
                End Select
                If ctl.HasChildren Then
                    SetFormFonts2(ctl.Controls)
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Recursively applies theme colors to every control in the collection. Each nested call has
    ''' its own Try, so an error in a child collection is reported and this level carries on. An
    ''' error at this level skips the remaining controls in this collection.
    ''' </summary>
    Friend Sub SetFormColors(aForm As Form, aCollection As Control.ControlCollection)
        Dim aMainMenuItem, aSubMenuItem, aSubSubMenuItem, aSubSubSubMenuItem As Object

        Try
            For Each ctl As Control In aCollection
                If Not IsNothing(ctl) Then
                    Dim ctlType = TypeName(ctl)
                    Select Case ctlType
                        Case "Button"
                            ctl.BackColor = AppStyles.Buttonbackcolor
                            ctl.ForeColor = forecolorfor(ctl.BackColor)

                            CType(ctl, Button).FlatAppearance.BorderSize = 0
                            ctl.ForeColor = forecolorfor(ctl.BackColor)
                            CType(ctl, Button).FlatAppearance.MouseOverBackColor = AppStyles.HighlightColor
                            CType(ctl, Button).FlatStyle = AppStyles.ButtonStyle
                            FixDarkThemeControl(ctl)
                        Case "TextBox"
                            ' A white grid foreground is treated as the dark-theme signal. Text
                            ' boxes then take the grid colors without a border. Otherwise
                            ' SetTextBoxBackColor picks the background and the foreground is
                            ' chosen for contrast.
                            If AppStyles.GridForeColor.ToArgb = Color.White.ToArgb Then
                                ctl.BackColor = AppStyles.GridMainColor
                                ctl.ForeColor = AppStyles.GridForeColor
                                CType(ctl, TextBox).BorderStyle = BorderStyle.None
                            Else
                                SetTextBoxBackColor(aForm, CType(ctl, TextBox))
                                ctl.ForeColor = forecolorfor(ctl.BackColor)
                            End If
                            FixDarkThemeControl(ctl)
                        Case "MenuStrip"
                            ctl.ForeColor = AppStyles.FormForeColor
                            ctl.BackColor = AppStyles.FormBackColor

                            ' Menu items are walked four levels deep through late binding. Only
                            ' ToolStripMenuItem entries are colored, so separators and deeper
                            ' levels keep their existing colors.
                            Dim aMenuStrip As Object = ctl
                            For Each aMainMenuItem In aMenuStrip.Items
                                If TypeOf aMainMenuItem Is ToolStripMenuItem Then
                                    aMainMenuItem.BackColor = AppStyles.FormBackColor
                                    aMainMenuItem.ForeColor = AppStyles.FormForeColor
                                    For Each aSubMenuItem In aMainMenuItem.DropDownItems
                                        If TypeOf aSubMenuItem Is ToolStripMenuItem Then
                                            aSubMenuItem.BackColor = AppStyles.FormBackColor
                                            aSubMenuItem.ForeColor = AppStyles.FormForeColor
                                            For Each aSubSubMenuItem In aSubMenuItem.DropDownItems
                                                If TypeOf aSubSubMenuItem Is ToolStripMenuItem Then
                                                    aSubSubMenuItem.BackColor = AppStyles.FormBackColor
                                                    aSubSubMenuItem.ForeColor = AppStyles.FormForeColor
                                                    For Each aSubSubSubMenuItem In aSubSubMenuItem.DropDownItems
                                                        If TypeOf aSubSubSubMenuItem Is ToolStripMenuItem Then
                                                            aSubSubSubMenuItem.BackColor = AppStyles.FormBackColor
                                                            aSubSubSubMenuItem.ForeColor = AppStyles.FormForeColor
                                                        End If
                                                    Next
                                                End If
                                            Next
                                        End If
                                    Next
                                End If
                            Next
                        ' Grids are left uncolored here, but the recursion below still runs for
                        ' them.
                        Case "DataGridView"
                        Case Else
                            Select Case ctl.Name
                                Case "OKCall"
                                    If AppStyles.GridForeColor.ToArgb = Color.White.ToArgb Then
                                        ctl.BackColor = AppStyles.GridMainColor
                                        ctl.ForeColor = AppStyles.GridForeColor
                                    Else
                                        ctl.BackColor = Color.White
                                        ctl.ForeColor = Color.Black
                                    End If
                                ' These named indicators keep their own colors.
                                Case "Reddot", "Greendot"
                                Case Else
                                    ctl.ForeColor = AppStyles.FormForeColor
                                    ctl.BackColor = AppStyles.FormBackColor
                                    FixDarkThemeControl(ctl)
                            End Select
                    End Select
                    If ctl.HasChildren Then
                        SetFormColors(aForm, ctl.Controls)
                    End If
                End If
            Next
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns black for a light background and white for a dark one, using Islightcolor's
    ''' threshold.
    ''' </summary>
    Friend Function ForeColorFor(aBackcolor As Color) As Color
        If Islightcolor(aBackcolor) Then
            Return Color.FromArgb(0, 0, 0)
        Else
            Return Color.FromArgb(255, 255, 255)
        End If
    End Function

    ''' <summary>
    ''' Light means the sum of R, G and B is strictly above 384; alpha is ignored. For example,
    ''' (200, 200, 0) sums to 400 and counts as light, while mid-grey (128, 128, 128) sums to
    ''' exactly 384 and does not.
    ''' </summary>
    Friend Function Islightcolor(aColor As Color) As Boolean
        Dim Total = CInt(aColor.R) + CInt(aColor.G) + CInt(aColor.B)
        Return Total > 128 * 3
    End Function

    ''' <summary>
    ''' The parameter is untyped, so the color members are late-bound. Each channel moves 93% of the
    ''' way toward 255 and alpha is kept. For example, R = 100 gives 155 × 0.93 + 100 = 244.15,
    ''' which rounds to 244, and R = 0 gives 237.
    ''' </summary>
    Friend Function BackGroundColorFor(aForecolor) As Color
        Dim adjustment As Single = 0.93
        Dim newRed As Single = (255 - aForecolor.r) * adjustment + aForecolor.r
        Dim newGreen As Single = (255 - aForecolor.g) * adjustment + aForecolor.g
        Dim newBlue As Single = (255 - aForecolor.b) * adjustment + aForecolor.b

        Return Drawing.Color.FromArgb(aForecolor.a, CInt(newRed), CInt(newGreen), CInt(newBlue))

    End Function


#End Region

End Module

End Namespace
