' Extends a logged contact with helpers for copying fields from another contact, testing country
' prefixes, counting multipliers, checking duplicates, building fixed-column print lines and a
' field string that follows the database layout, describing bearing and distance from grid
' squares, comparing contacts, and broadcasting XML through N1MMIF. Most checks read the shared
' Station.CurrentContest, so the same contact can give different answers under a different active
' contest. IsDupe writes ContactType as it checks, so anything that calls it, such as IsValidQ,
' also changes that field. ClearFields gives a contact a fresh Id, while CopyFrom copies the
' source's Id.
Imports System.IO
Imports System.Xml
Imports NorveNix

Namespace AlleRel.Net
    Partial Public Class Contact

        ''' <summary>
        ''' Copies each field one by one. SNT and RCV are read through BaseSNT and BaseRCV and
        ''' stored straight into the mvarSNT and mvarRCV backing fields, not assigned through the
        ''' SNT and RCV properties. The parameter is ByRef but is never reassigned here.
        ''' </summary>
        Public Sub CopyFrom(ByRef aContact As Contact)
            With aContact
                Me.IsChanged = .IsChanged
                Me.Timestamp = .Timestamp
                Me.CallSign = .CallSign
                Me.Freq = .Freq
                Me.XmitFrequency = .XmitFrequency
                Me.Mode = .Mode
                Me.ContestName = .ContestName
                Me.mvarSNT = .BaseSNT
                Me.mvarRCV = .BaseRCV
                Me.CountryPrefix = .CountryPrefix
                Me.StationPrefix = .StationPrefix
                Me.QTH = .QTH
                Me.Name = .Name
                Me.Comment = .Comment
                Me.NR = .NR
                Me.Sect = .Sect
                Me.Prec = .Prec
                Me.CK = .CK
                Me.ZN = .ZN
                Me.SentNR = .SentNR
                Me.Points = .Points
                Me.IsMultiplier1 = .IsMultiplier1
                Me.IsMultiplier2 = .IsMultiplier2
                Me.Power = .Power
                Me.WPXPrefix = .WPXPrefix
                Me.Exchange1 = .Exchange1
                Me.RadioNr = .RadioNr
                Me.ContestNR = .ContestNR
                Me.GridSquare = .GridSquare
                Me.IsMultiplier3 = .IsMultiplier3
                Me.MiscText = .MiscText
                Me.Continent = .Continent
                Me.ContactType = .ContactType
                Me.Run1Run2 = .Run1Run2
                Me.RoverLocation = .RoverLocation
                Me.RadioInterfaced = .RadioInterfaced
                Me.ContactNetworkedCompNr = .ContactNetworkedCompNr
                Me.IsOriginal = .IsOriginal
                Me.NetBiosName = .NetBiosName
                Me.IsRunQSO = .IsRunQSO
                Me.Op = .Op
                ' Copying mvarId gives both contacts the same Id value, which QSOString writes
                ' out. Only ClearFields assigns a new Guid.
                Me.mvarId = .mvarId

                Me.IsClaimedQso = .IsClaimedQso
            End With
        End Sub


        ''' <summary>
        ''' This and the next two checks each forward to one DBSupport query at call time. They do
        ''' not read the stored IsMultiplier1/2/3 fields.
        ''' </summary>
        Public Function IsMult() As Boolean
            Return DBSupport.IsMultiplier(Me)
        End Function

        Public Function IsMultZN() As Boolean
            Return DBSupport.IsMultiplierTwo(Me)
        End Function

        Public Function IsMultCT() As Boolean
            Return DBSupport.IsMultiplierThree(Me)
        End Function

        Public Function IsAnyMult() As Boolean
            Return CachedMultCount() > 0
        End Function

        ''' <summary>
        ''' Counts how many of the three DBSupport multiplier tests pass, giving 0 to 3, and runs
        ''' all three queries on every call. For example, if the first and third pass, the result is
        ''' 2.
        ''' </summary>
        Public Function CachedMultCount() As Integer

            ' The Int16 total is widened to Integer on return. Since it can reach at most 3, it
            ' cannot overflow.
            Dim retValue As Int16 = 0
            If DBSupport.IsMultiplier(Me) Then
                retValue += 1
            End If

            If DBSupport.IsMultiplierTwo(Me) Then
                retValue += 1
            End If

            If DBSupport.IsMultiplierThree(Me) Then
                retValue += 1
            End If

            Return retValue
        End Function


        ''' <summary>
        ''' Counts the same way as CachedMultCount: one point for each of the three DBSupport tests
        ''' that passes.
        ''' </summary>
        Public Function MultCount() As Integer

            Dim retValue As Int16 = 0
            If DBSupport.IsMultiplier(Me) Then
                retValue += 1
            End If

            If DBSupport.IsMultiplierTwo(Me) Then
                retValue += 1
            End If

            If DBSupport.IsMultiplierThree(Me) Then
                retValue += 1
            End If

            Return retValue
        End Function


        ''' <summary>
        ''' Only acts when QTCMode is "QSO"; in any other mode it returns False and leaves
        ''' ContactType alone. Otherwise it also sets ContactType: "D" for a duplicate, "" for a
        ''' workable non-duplicate, and "N" for a non-duplicate the contest will not accept.
        ''' </summary>
        Public Function IsDupe() As Boolean

            IsDupe = False
            If QTCMode = "QSO" Then

                If DBSupport.IsDuplicate(Me) Then
                    IsDupe = True
                    ContactType = "D"
                Else
                    IsDupe = False
                    If IsWorkable() Then
                        ContactType = ""
                    Else
                        ContactType = "N"
                    End If
                End If
            End If
        End Function


        ''' <summary>
        ''' Uses the same QTCMode gate as IsDupe, but it only reads state and sets no fields.
        ''' </summary>
        Public Function IsQTCSR() As Boolean

            IsQTCSR = False
            If QTCMode = "QSO" Then

                If DBSupport.IsQTCSntRcvd(Me) Then
                    IsQTCSR = True
                Else
                    IsQTCSR = False

                End If

            End If

        End Function

        ''' <summary>
        ''' A contest object can supply its own line. An empty result, which Len also reports for
        ''' Nothing, falls back to the base layout.
        ''' </summary>
        Public Function GenericPrintString() As String
            Dim retval As String = Station.CurrentContest.contestobj.GenericPrintString(Me)
            If Len(retval) = 0 Then
                Return BaseGenericPrintString()
            Else
                Return retval
            End If
        End Function

        Public Function GenericPrintStringHeader() As String
            Dim retval As String = Station.CurrentContest.contestobj.GenericPrintStringHeader()
            If Len(retval) = 0 Then
                Return BaseGenericPrintStringHeader()
            Else
                Return retval
            End If
        End Function

        ''' <summary>
        ''' These column widths match the layout that BaseGenericPrintString builds: the Cabrillo
        ''' columns, a 6-character exchange column, then points.
        ''' </summary>
        Public Function BaseGenericPrintStringHeader() As String
            BaseGenericPrintStringHeader = "Freq  Md Date       Time MyCall        Exch       Call          Exch              Pt "
        End Function

        ''' <summary>
        ''' Takes the Cabrillo line without its first five characters, because Mid starts at
        ''' position 6. It then adds a 6-character multiplier column and the points. For example,
        ''' Exchange1 "ON" becomes "ON    " and "ABCDEFGH" is cut to "ABCDEF". On any exception the
        ''' error is handled and "" is returned, since the function result was set first.
        ''' </summary>
        Public Function BaseGenericPrintString() As String

            BaseGenericPrintString = ""
            Dim retval = ""
            Try
                retval = Mid(CabrilloString(False), 6)

                If IsMultiplier1 Then
                    Select Case Station.CurrentContest.Name
                        ' For these two contest names the exchange column is always blank, even
                        ' for a multiplier.
                        Case "QSOPARTY", "ARRL-SCR"
                            retval &= Space(6)
                        Case Else
                            retval &= Microsoft.VisualBasic.Left(Exchange1 + Space(6), 6)
                    End Select
                Else
                    retval &= Space(6)
                End If

                retval &= " " + CStr(Points)

                BaseGenericPrintString = retval
            Catch exSQL As Exception
                HandleError(exSQL, "", "", "")
            End Try

        End Function

        ''' <summary>
        ''' Resets the contact for a new entry. CountryPrefix becomes the own station's prefix
        ''' rather than empty. NR becomes -1 when the contest name starts with "WAE", and IsEmpty
        ''' treats -1 as an empty NR.
        ''' </summary>
        Public Sub ClearFields()

            CallSign = ""
            SNT = ""
            RCV = ""
            CountryPrefix = Station.MyCountry.CountryPrefix
            QTH = ""
            Name = ""
            Comment = ""
            NR = 0
            If Microsoft.VisualBasic.Left(Station.CurrentContest.Name, 3) = "WAE" Then NR = -1
            Sect = ""
            Prec = ""
            CK = 0
            ZN = 0
            SentNR = 0
            Points = 0
            IsMultiplier1 = 0
            IsMultiplier2 = 0
            Power = ""
            WPXPrefix = ""
            Exchange1 = ""
            RadioNr = 0
            GridSquare = ""
            IsMultiplier3 = 0
            MiscText = ""
            Continent = ""
            ' CStr(0) stores the text "0", not an empty string.
            ContactType = CStr(0)
            Run1Run2 = 1
            RoverLocation = ""
            RadioInterfaced = 1
            ContactNetworkedCompNr = 0
            IsOriginal = False
            NetBiosName = String.Empty
            IsRunQSO = 0
            ' A cleared contact gets a new identity, so it is written out under a different Id
            ' from the one it had before.
            mvarId = System.Guid.NewGuid()

        End Sub

        ''' <summary>
        ''' If CountryPrefix is empty, it is first filled from Country as a side effect. The test is
        ''' then an exact match, so only "K" counts.
        ''' </summary>
        Public Function IsUS() As Boolean

            If Len(CountryPrefix) = 0 Then CountryPrefix = Country.CountryPrefix
            IsUS = CountryPrefix = "K"

        End Function

        Public Function IsVE() As Boolean

            If Len(CountryPrefix) = 0 Then CountryPrefix = Country.CountryPrefix
            IsVE = CountryPrefix = "VE"

        End Function

        Public Function IsUSVE() As Boolean
            ' Or evaluates both calls, so IsVE also runs and may fill CountryPrefix.
            IsUSVE = IsUS() Or IsVE()
        End Function

        ''' <summary>
        ''' Reads the active contest's flag, not anything stored on this contact.
        ''' </summary>
        Public Function IsWAE() As Boolean

            Return Station.CurrentContest.IsWAE
        End Function

        ''' <summary>
        ''' True for US, VE or KL, or for any prefix starting with "KH". For example, "KH2" gives
        ''' True and "KP4" gives False.
        ''' </summary>
        Public Function IsUSVEKLKH() As Boolean

            IsUSVEKLKH = True
            If IsUSVEKL() = False Then
                If Microsoft.VisualBasic.Left(CountryPrefix, 2) <> "KH" Then
                    IsUSVEKLKH = False
                End If
            End If

        End Function

        ''' <summary>
        ''' Prefix tests use leading characters. "KH6" matches, but "KH2" does not, so a "KH2"
        ''' prefix gives False.
        ''' </summary>
        Public Function IsUSVEKLKH6KP4KP2() As Boolean

            IsUSVEKLKH6KP4KP2 = True
            If IsUSVE() = False Then
                If Microsoft.VisualBasic.Left(CountryPrefix, 2) <> "KL" Then
                    If Microsoft.VisualBasic.Left(CountryPrefix, 3) <> "KH6" Then
                        If Microsoft.VisualBasic.Left(CountryPrefix, 3) <> "KP4" Then
                            If Microsoft.VisualBasic.Left(CountryPrefix, 3) <> "KP2" Then
                                IsUSVEKLKH6KP4KP2 = False
                            End If
                        End If
                    End If
                End If
            End If

        End Function

        ''' <summary>
        ''' Same as IsUSVEKLKH6KP4KP2 except that VE is left out, so a "VE" prefix returns False
        ''' here.
        ''' </summary>
        Public Function IsUSKLKH6KP4KP2() As Boolean

            IsUSKLKH6KP4KP2 = True
            If IsUS() = False Then
                If Microsoft.VisualBasic.Left(CountryPrefix, 2) <> "KL" Then
                    If Microsoft.VisualBasic.Left(CountryPrefix, 3) <> "KH6" Then
                        If Microsoft.VisualBasic.Left(CountryPrefix, 3) <> "KP4" Then
                            If Microsoft.VisualBasic.Left(CountryPrefix, 3) <> "KP2" Then
                                IsUSKLKH6KP4KP2 = False
                            End If
                        End If
                    End If
                End If
            End If

        End Function

        ''' <summary>
        ''' Same as IsUSVEKLKH6KP4KP2 except that KH6 is left out, so a "KH6" prefix returns False
        ''' here.
        ''' </summary>
        Public Function IsUSVEKLKP4KP2() As Boolean

            IsUSVEKLKP4KP2 = True
            If IsUSVE() = False Then
                If Microsoft.VisualBasic.Left(CountryPrefix, 2) <> "KL" Then
                    If Microsoft.VisualBasic.Left(CountryPrefix, 3) <> "KP4" Then
                        If Microsoft.VisualBasic.Left(CountryPrefix, 3) <> "KP2" Then
                            IsUSVEKLKP4KP2 = False
                        End If
                    End If
                End If
            End If

        End Function

        Public Function IsCommonwealth() As Boolean
            Return IsCommonwealthCountry(CountryPrefix)
        End Function

        ''' <summary>
        ''' If CountryPrefix already ends in a digit, it is returned as is. Otherwise the last
        ''' character of WPXPrefix is added. For example, prefix "K" with WPXPrefix "W6" gives "K6",
        ''' and prefix "AB1" gives "AB1".
        ''' </summary>
        Public Function Callarea() As String

            If IsNumeric(Microsoft.VisualBasic.Right(CountryPrefix, 1)) Then
                Callarea = CountryPrefix
            Else
                Callarea = CountryPrefix & Microsoft.VisualBasic.Right(WPXPrefix, 1)
            End If

        End Function

        Public Function IsWorkable() As Boolean

            Return Station.CurrentContest.IsWorkable(Me)

        End Function

        ''' <summary>
        ''' No return type is declared, so the Boolean comes back as Object. And does not
        ''' short-circuit, so IsDupe always runs and updates ContactType.
        ''' </summary>
        Public Function IsValidQ()
            Return Station.CurrentContest.IsWorkable(Me) And Not IsDupe()
        End Function

        Public Function WPXCallArea() As String
            WPXCallArea = WPXCallAreaString(CountryPrefix, WPXPrefix)
        End Function

        Public Function LatFromGridSquare() As Double

            LatFromGridSquare = LatFromGrid(GridSquare)

        End Function

        Public Function LongFromGridSquare() As Double

            LongFromGridSquare = LongFromGrid(GridSquare)

        End Function

        ''' <summary>
        ''' Returns 0 unless this contact's GridSquare has 4 or 6 characters. Only this contact's
        ''' GridSquare length is checked, not the grid passed in.
        ''' </summary>
        Public Function KMDistance(ByRef aGridSquare As String) As Double

            KMDistance = 0
            If Len(GridSquare) = 4 Or Len(GridSquare) = 6 Then
                KMDistance = DistanceFrom(LatFromGridSquare, LongFromGridSquare, LatFromGrid(aGridSquare), LongFromGrid(aGridSquare))
            End If

        End Function

        Public Function IsQTC() As Boolean
            ' Matches any Exchange1 that ends in "QTC", for example "12QTC".
            Return Microsoft.VisualBasic.Right(Exchange1, 3) = "QTC"
        End Function

        ''' <summary>
        ''' A ZN of 0 is treated as unset and replaced by the country's CQ or IARU zone, depending
        ''' on the contest. That only happens when a Country object is present. The numeric zone is
        ''' returned as text.
        ''' </summary>
        Public Function ZnOrDefaultZn() As String
            ZnOrDefaultZn = ZN
            If ZN = 0 AndAlso Not IsNotObject(Country) Then
                If Station.CurrentContest.IsCQZoneMultContest Then
                    ZnOrDefaultZn = Country.CQZone
                Else
                    ZnOrDefaultZn = Country.IARUZone
                End If
            End If
        End Function

        ''' <summary>
        ''' Fields are joined in a fixed order with PctAppend. Free-text fields have "%" replaced
        ''' with "!" first, so no "%" from them reaches the joined string. Inserting or reordering a
        ''' field shifts every column after it.
        ''' </summary>
        Public Function QSOString() As String

            ' Always must be in sync with database layout
            QSOString = "" _
            & PctAppend(uTS(Timestamp)) _
            & PctAppend(CallSign) _
            & PctAppend(uNum(Freq)) _
            & PctAppend(uNum(XmitFrequency)) _
            & PctAppend(Mode) _
            & PctAppend(ContestName) _
            & PctAppend(ReplaceAll(SNT, "%", "!")) _
            & PctAppend(ReplaceAll(RCV, "%", "!")) _
            & PctAppend(CountryPrefix) _
            & PctAppend(StationPrefix) _
            & PctAppend(ReplaceAll(QTH, "%", "!")) _
            & PctAppend(ReplaceAll(Name, "%", "!")) _
            & PctAppend(ReplaceAll(Comment, "%", "!")) _
            & PctAppend(NR) _
            & PctAppend(ReplaceAll(Sect, "%", "!")) _
            & PctAppend(Prec) _
            & PctAppend(CK) _
            & PctAppend(ZN) _
            & PctAppend(SentNR) _
            & PctAppend(Points) _
            & PctAppend(IsMultiplier1) _
            & PctAppend(IsMultiplier2) _
            & PctAppend(ReplaceAll(Power, "%", "!")) _
            & PctAppend(uNum(Band)) _
            & PctAppend(WPXPrefix) _
            & PctAppend(ReplaceAll(Exchange1, "%", "!")) _
            & PctAppend(RadioNr) _
            & PctAppend(Op) _
            & PctAppend(GridSquare) _
            & PctAppend(ContestNR) _
            & PctAppend(IsMultiplier3) _
            & PctAppend(MiscText) _
            & PctAppend(Continent) _
            & PctAppend(ContactType) _
            & PctAppend(Run1Run2) _
            & PctAppend(RoverLocation) _
            & PctAppend(RadioInterfaced) _
            & PctAppend(ContactNetworkedCompNr) _
            & PctAppend(NetBiosName)


            ' IsOriginal is written as 1 or 0 in the column that follows NetBiosName.
            Dim yearOfOriginalColumnName As Int16 = 0
            If IsOriginal Then
                yearOfOriginalColumnName = 1
            End If

            ' Id.ToString("N") gives 32 hex digits with no hyphens.
            QSOString += PctAppend(yearOfOriginalColumnName) _
                & PctAppend(IsRunQSO) _
                & PctAppend(Id.ToString("N")) _
                & PctAppend(IsClaimedQso)
        End Function

        ''' <summary>
        ''' A grid square of 4 or more characters gives a bearing and distance. Otherwise Sect is
        ''' looked up, and if that gives "", the callsign is looked up instead. With no Sect at all,
        ''' the callsign is used directly.
        ''' </summary>
        Public Function BearingDescription() As String
            If Len(GridSquare) >= 4 Then
                BearingDescription = GridBearingDescription()
            Else
                If Len(Sect) > 0 Then
                    BearingDescription = Country.BearingDescription(Sect, False)
                    If BearingDescription = "" Then BearingDescription = Country.BearingDescription(CallSign, False)
                Else
                    BearingDescription = Country.BearingDescription(CallSign, False)
                End If
            End If
        End Function

        ''' <summary>
        ''' The reverse bearing is (bearing + 180) Mod 360; for example, 300 gives 120. It is
        ''' labelled "Rev" for VHF/UHF contests and "LP" otherwise. A 5- or 8-character grid passes
        ''' the caller's length test, but KMDistance gives 0 for it.
        ''' </summary>
        Function GridBearingDescription() As String
            Dim aDistance As Double = KMDistance(Station.GridSquare)
            GridBearingDescription = "Bearing = " & Format(GridBearing(Station.GridSquare, GridSquare), "####0") & "°, " & Format(aDistance * MilePerKM, "####0") & " mi, " & Format(aDistance, "####0") & If(Station.CurrentContest.IsVhfUhf, " km, Rev = ", " km, LP = ") & Format((GridBearing(Station.GridSquare, GridSquare) + 180) Mod 360, "####0") & "°"
        End Function

        ''' <summary>
        ''' When both the country text and the bearing text are empty, the joined string is just ",
        ''' ". That is treated as no description, and "" is returned.
        ''' </summary>
        Public Function Description() As String
            Dim retVal As String = ""
            Description = ""
            retVal = Country.CountryDescription(False) & ", " & BearingDescription()
            If retVal <> ", " Then Description = retVal

        End Function


        ''' <summary>
        ''' Unlike ZnOrDefaultZn, this ignores ZN and always takes the country default for the
        ''' contest's zone type.
        ''' </summary>
        Public Function ZoneForCurrentContest() As Int16
            If (Station.CurrentContest.IsCQZoneMultContest()) Then
                ZoneForCurrentContest = Country.DefaultCQZone(Me)
            Else
                ZoneForCurrentContest = Country.DefaultIARUZone(Me)
            End If
        End Function


        ''' <summary>
        ''' True for US or VE, or for any prefix whose first two characters are "KL".
        ''' </summary>
        Public Function IsUSVEKL() As Boolean
            IsUSVEKL = True
            If IsUSVE() = False Then
                If Microsoft.VisualBasic.Left(CountryPrefix, 2) <> "KL" Then
                    IsUSVEKL = False
                End If
            End If
        End Function


        ''' <summary>
        ''' Starts as True and becomes False on any mismatch. In QSOPARTY, a Sect of "ERR" on this
        ''' contact does not cause a mismatch. An Exchange1 of "QSO" on this contact never causes
        ''' one. In WAE contests, only this contact's Exchange1 is checked: anything other than ""
        ''' or "QSO" makes it unequal. CallSign, NR, QTH, MiscText and Comment are not compared
        ''' here; IsEmpty checks them.
        ''' </summary>
        Public Function IsEqual(ByRef c As Contact) As Boolean
            ' Compare this contact with another contact object and return TRUE if they are the same
            ' based on the rules about how much information needs to match for different contests

            IsEqual = True
            If GridSquare <> c.GridSquare Then
                IsEqual = False
            End If

            If Station.CurrentContest.Name = "QSOPARTY" Then
                If Sect <> c.Sect Then
                    If Sect <> "ERR" Then
                        IsEqual = False
                    End If
                End If
            Else
                If Sect <> c.Sect Then
                    IsEqual = False
                End If
            End If

            If IsWAE() Then
                If Exchange1 <> "" Then
                    If Exchange1 <> "QSO" Then
                        IsEqual = False
                    End If
                End If
            Else
                If Exchange1 <> c.Exchange1 Then
                    If Exchange1 <> "QSO" Then
                        IsEqual = False
                    End If
                End If
            End If

            If RoverLocation <> c.RoverLocation Then
                IsEqual = False
            End If

            If ZN <> c.ZN Then
                IsEqual = False
            End If

            If Prec <> c.Prec Then
                IsEqual = False
            End If

            If CK <> c.CK Then
                IsEqual = False
            End If

            If Power <> c.Power Then
                IsEqual = False
            End If

            If Name <> c.Name Then
                IsEqual = False
            End If
        End Function

        ''' <summary>
        ''' Compares against a newly constructed Contact, using IsEqual first and then CallSign,
        ''' MiscText, NR, QTH and Comment. An NR of -1 counts as empty in both branches. For
        ''' example, NR 0 or -1 leaves the contact empty, while NR 5 does not.
        ''' </summary>
        Public Function IsEmpty() As Boolean
            ' Returns true if the contact object has no contact information and only might contain things like
            ' "transmit this" or other settings.

            Dim c As New Contact

            IsEmpty = IsEqual(c)

            If CallSign <> c.CallSign Then
                IsEmpty = False
            End If
            If MiscText <> c.MiscText Then
                IsEmpty = False
            End If

            If IsWAE() Then
                If (NR <> -1) And (NR <> c.NR) Then
                    IsEmpty = False
                End If
            Else
                If NR <> c.NR Then
                    If NR <> -1 Then
                        IsEmpty = False
                    End If
                End If
            End If
            If QTH <> c.QTH Then
                IsEmpty = False
            End If
            If Comment <> c.Comment Then
                IsEmpty = False
            End If
        End Function


        Public Function NormalizedCall() As String
            NormalizedCall = NormalizeCall(CallSign)
        End Function


        ''' <summary>
        ''' Does nothing unless N1MMIF reports that contact broadcasting is on. A replacement is
        ''' sent as "contactreplace" keyed by oldcall and oldtimestamp, while a new contact is keyed
        ''' by its current CallSign and Timestamp. The Using block logs timing through
        ''' PerformanceTraceHelper.
        ''' </summary>
        Public Sub BroadcastContactIfEnabled(Optional ByVal IsReplacement As Boolean = False, Optional ByVal oldcall As String = "", Optional ByVal oldtimestamp As DateTime = #1/1/1900#)
            If N1MMIF.IsBroadcastContact() Then
                Using (PerformanceTraceHelper.LogStart("Contact.BroadcastContact = {0}", CallSign))
                    Dim xml As String
                    If (IsReplacement) Then
                        xml = BuildContactXml("contactreplace", oldcall, oldtimestamp)
                    Else
                        xml = BuildContactXml("contactinfo", CallSign, Timestamp)
                    End If
                    N1MMIF.BroadcastContactIfEnabled(xml)
                End Using
            End If
        End Sub


        ''' <summary>
        ''' SetAllIsMult runs before the XML is built, so the lookup carries freshly computed
        ''' multiplier flags. An empty call and the 1900 date are passed as the key.
        ''' </summary>
        Public Sub BroadcastExternalLookupIfEnabled()
            If (N1MMIF.IsBroadcastExternalLookup) Then
                Using (PerformanceTraceHelper.LogStart("Contact.BroadcastLookup = {0}", CallSign))
                    SetAllIsMult()
                    Dim xml As String
                    xml = Me.BuildContactXml("lookupinfo", "", #1/1/1900#)
                    N1MMIF.BroadcastExternalLookupIfEnabled(xml)
                End Using
            End If
        End Sub

        ''' <summary>
        ''' Builds a "deletelog" element with a single "app" child. Closing the writer flushes it
        ''' before the stream's bytes are read. MemoryStream.ToArray still returns the data even if
        ''' the stream was closed along with the writer. The bytes are then decoded as UTF-8.
        ''' </summary>
        Public Function BuildDeleteLog() As String
            Using memoryStream = New MemoryStream()
                Dim writer As XmlWriter = SharedCode.NewWriter(memoryStream)

                writer.WriteStartElement("deletelog")
                With writer
                    WriteXMLElement(writer, "app", "CYRETEC")
                    .WriteEndElement()

                    .Close()
                End With

                Return System.Text.Encoding.UTF8.GetString(memoryStream.ToArray())
            End Using
        End Function

    End Class
End Namespace
