' Handles a user-defined contest: it fills the exchange when the space key is pressed, decides
' whether a station may be worked, and builds the extra filter used by duplicate checks. Every
' rule is read from fields of UserDefContest, such as the default exchange, the workability
' keyword and the dupe mode. SpacePressed writes into the passed text boxes and into the contact,
' then recomputes points. IsWorkable and DupeSqlString both defer to IsWorkableIfTime when
' CDupeQSOMinutesAgo is set.
Namespace AlleRel.Net
Partial Friend Class CUserChoice
    Inherits IContest

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

        Dim GotExch As Boolean
        Dim Dx1 As String = ""

        ' The body runs only when call-history lookup is on or the exchange box is still empty, so
        ' with lookup off a typed exchange is left alone.
        If Not AlleRelCommon.IsCallHistoryLookup And Len(ExchTextBox.Text) <> 0 Then
        Else
            ' With UseLast2L and an empty section box, the grid box gets GetLast2L of the last
            ' logged call, or of the operator's own call when nothing has been logged yet.
            If UseLast2L And SectionTextBox.Text = "" Then
                Dx1 = DBSupport.LastContact.CallSign
                If Dx1 = "" Then
                    GridSquareTextBox.Text = GetLast2L(api.MyCall)
                Else
                    GridSquareTextBox.Text = GetLast2L(Dx1)
                End If
                GridSquareTextBox.SelectionStart = 2
                ' A sent string of 2 or 3 characters gets the grid text appended after a space, so
                ' "599" becomes "599 " followed by that text.
                If Len(c.SNT) = 2 Or Len(c.SNT) = 3 Then
                    c.SNT = c.SNT & " " & GridSquareTextBox.Text
                End If
            End If

            ' Falls back to "QRP" when there is no last contact; the result is kept in
            ' LastCallSuff and also stored as the contact's GridSquare.
            If UseLastCallSuff Then
                Dx1 = DBSupport.LastContact.CallSign
                If Dx1 = "" Then
                    GridSquareTextBox.Text = "QRP"
                    LastCallSuff = "QRP"
                Else
                    GridSquareTextBox.Text = AlleRelCommon.GetLastCallSuff(Dx1)
                    LastCallSuff = AlleRelCommon.GetLastCallSuff(Dx1)
                End If
                c.GridSquare = LastCallSuff
            End If

            Dx1 = DBSupport.GetColumn(c.CallSign, "Exchange1")

            ' GotExch is true when the default exchange starts or ends with "001" or "#", or the
            ' contest name starts with "UCC".
            GotExch = ((Left(UserDefContest.CDefaultcontestexchange, 3) = "001") Or (Right(UserDefContest.CDefaultcontestexchange, 3) = "001") Or
                       (Left(UserDefContest.CDefaultcontestexchange, 1) = "#") Or (Right(UserDefContest.CDefaultcontestexchange, 1) = "#") Or
                       (Left(UserDefContest.CName, 3) = "UCC"))

            ' A stored exchange is copied as is when GotExch is false; when GotExch is true it is
            ' copied only if it is not numeric.
            If Dx1 <> "" Then
                If Not GotExch Then
                    ExchTextBox.Text = Dx1
                Else
                    If Not GotExch And (Not UseLast2L And Not UseLastCallSuff) Then ExchTextBox.Text = Dx1
                End If

                If GotExch And Not IsNumeric(Dx1) Then ExchTextBox.Text = Dx1
            Else
                ' With no stored exchange, the fallbacks in order are the call-history section,
                ' then the oblast or LU province lookup, then a CQ or IARU zone if the frame text
                ' names it, otherwise a lookup of c.Sect.
                If Len(ExchTextBox.Text) = 0 And AlleRelCommon.IsCallHistoryLookup Then
                    ExchTextBox.Text = AlleRelCommon.Station.ActiveContact.CallHist.Sect
                End If
                If Len(ExchTextBox.Text) = 0 Then
                    If UserDefContest.CMultWindowType = "OBLAST" And IsRus(c) Then
                        ExchTextBox.Text = api.ValidateViaLookup(UserDefContest.CMultWindowType, CallAreaAndLetterFor(c.CallSign))
                    ElseIf UserDefContest.CMultWindowType = "LU-PROVIN" And c.CountryPrefix = "LU" Then
                        ExchTextBox.Text = AlleRelCommon.Station.ActiveContact.CallHist.Exchange1
                        If Len(ExchTextBox.Text) = 0 Then
                            ExchTextBox.Text = api.ValidateViaLookup(UserDefContest.CMultWindowType, CallAreaAndLetterFor(c.CallSign))
                        End If
                    Else
                        Select Case UserDefContest.CZoneType
                            Case "CQ"
                                If InStr(UserDefContest.CFrameText, "CQZone") <> 0 Then
                                    ExchTextBox.Text = CStr(c.Country.CQZone)
                                End If
                            Case "IARU"
                                If InStr(UserDefContest.CFrameText, "IARUZone") <> 0 Then
                                    ExchTextBox.Text = CStr(c.Country.IARUZone)
                                End If
                            Case Else
                                ExchTextBox.Text = api.ValidateViaLookup(UserDefContest.CMultWindowType, c.Sect)
                        End Select
                    End If
                End If
            End If

            ' Any non-empty exchange is marked for overwrite, so typing replaces the prefilled
            ' text.
            If Len(ExchTextBox.Text) Then
                AlleRelCommon.Station.FocusWindow().SetForOverwrite(ExchTextBox, "")
            End If

            ' A stored comment is filled in only when GotExch is false, the comment box is visible
            ' and empty, and a call sign exists.
            If (Not GotExch) And AlleRelCommon.Station.FocusWindow.CommentText.Visible = True Then
                If Len(AlleRelCommon.Station.FocusWindow.CommentText.Text) = 0 And Len(c.CallSign) Then
                    AlleRelCommon.Station.FocusWindow().CommentText.Text = DBSupport.GetColumn(c.CallSign, "Comment")
                End If
            End If
            ' Only when not re-editing and radio 1's misc box is visible: the last QSO's exchange
            ' is cut to 5 characters if MiscText is not numeric, otherwise to 3.
            If UserDefContest.CUsesLASTEXCHmacro AndAlso (AlleRelCommon.ReEditRadioNr = 0 And AlleRelCommon.Station.EntryWindowFor(1).MiscText.Visible = True) Then
                If Not IsNumeric(c.MiscText) Then
                    c.Exchange1 = Left(DBSupport.LastQSOExchange(), 5)
                Else
                    c.Exchange1 = Left(DBSupport.LastQSOExchange(), 3)
                End If
            End If
            ' The force flag is set before computing, so points are recalculated for this contact.
            UserDefContest.CForceComputePoints = True
            c.Points = ComputePoints(c)
        End If
    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    ''' <summary>
    ''' Builds Major.Minor.Revision and leaves out the Build part.
    ''' </summary>
    Friend Overrides Function Version() As String

        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision

    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String

        Return ""

    End Function

    Friend Overrides Function CabrilloFormat() As Short

        Dim s As Short

        s = UserDefContest.CCabrilloFormat

        ' Besides returning the configured format, a MEMORY contest with a non-numeric sent
        ' exchange gets its overlay category set to "MEMORY".
        If AlleRelCommon.Station.CurrentContestInstance.ContestName = "MEMORY" Then
            If Not IsNumeric(AlleRelCommon.Station.CurrentContestInstance.SentExchange) Then
                AlleRelCommon.Station.CurrentContestInstance.OverlayCategory = "MEMORY"
            End If
        End If
        Return s

    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Return UserDefContest.CDefaultcontestexchange
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean

        Dim q As Boolean
        Dim i As Short
        Dim parts() As String

        ' A time-based dupe rule overrides every other rule: spots are refreshed and
        ' IsWorkableIfTime decides.
        If UserDefContest.CDupeQSOMinutesAgo <> "" Then
            RefreshSpots30sec(c)
            q = IsWorkableIfTime(c)
            Return q
        End If

        ' An unknown country prefix is never workable, while an empty rule allows all stations.
        If c.CountryPrefix = "" Then Return False

        q = True

        If Len(Trim(UserDefContest.CIsWorkable)) = 0 Then Return q

        ' The uppercased rule is written back into UserDefContest, so later calls already see it
        ' in upper case.
        UserDefContest.CIsWorkable = UCase(UserDefContest.CIsWorkable)

        Select Case UCase(UserDefContest.CIsWorkable)

            Case "ANY"
                Exit Select

            Case "MYCOUNTRYONLY"
                If api.MyCountryPrefix <> c.CountryPrefix Then q = False

            Case "MYCONTINENTONLY"
                If c.Country.Continent <> api.MyContinent Then q = False

            Case "ASIAONLY"
                If c.Country.Continent <> "AS" Then q = False
            Case "NAONLY"
                If c.Country.Continent <> "NA" Then q = False
            Case "SAONLY"
                If c.Country.Continent <> "SA" Then q = False

            Case "EUONLY"
                If c.Country.Continent <> "EU" Then q = False

            Case "AFONLY"
                If c.Country.Continent <> "AF" Then q = False
            Case "OCONLY"
                If c.Country.Continent <> "OC" Then q = False

            Case "EXCEPTMYCOUNTRY"
                If api.MyCountryPrefix = c.CountryPrefix Then q = False

            ' Any other value is a comma list of prefixes; for example "DL, OE" matches DL or OE
            ' after trimming, and anything else is refused.
            Case Else
                parts = Split(UserDefContest.CIsWorkable, ",")
                q = False

                For i = 0 To UBound(parts)
                    If c.CountryPrefix = Trim(parts(i)) Then q = True
                Next
        End Select
        Return q

    End Function

    Friend Overrides Function SpecialInstructions() As String

        Return UserDefContest.CSpecialInstructions
    End Function

    ''' <summary>
    ''' Returns a clause that is appended to the dupe query; it is empty for non-Contact objects and
    ''' for mode 0.
    ''' </summary>
    Friend Overrides Function DupeSqlString(ByRef c As Object) As String

        Dim S As String = ""

        If TypeName(c) = "Contact" Then
            If UserDefContest.CDupeQSOMinutesAgo <> "" Then

                ' When the time rule allows the contact, a complete query on a fixed call string
                ' is returned instead of a clause.
                If IsWorkableIfTime(c) Then
                    S = "SqlStr= select ts from DXLog where call='LMNOPQRSTU===+++'"
                    Return S
                End If
            End If

            Select Case UserDefContest.CDupeSqlString

                Case 0
                Case 1
                    ' Single quotes are doubled so the value stays inside the SQL string literal.
                    S = " and sect = '" & Replace(c.Sect, "'", "''") & "'"
                Case 2
                    S = " and exchange1 = '" & Replace(c.Exchange1, "'", "''") & "' "
                Case 3
                    S = " and Mode = '" & Replace(c.Mode, "'", "''") & "' "
                Case 4
                    S = " and GridSquare = '" & Replace(c.GridSquare, "'", "''") & "' "
            End Select
        End If
        Return S
    End Function

End Class


End Namespace
