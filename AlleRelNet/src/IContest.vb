' Defines the default behaviour of a contest: each overridable member returns a neutral value
' (zero points, empty SQL or text, no WARC bands, one multiplier), and a contest subclass replaces
' the members where its rules differ. The only shared state is the api field, which is set through
' LoggerAPI. Several defaults call each other, so overriding one changes others: CheckForIsFilled
' returns QsoErrorString, and DurationOfContest subtracts StartOfContest from EndOfContest, which
' is itself built on StartOfContest. By default a contest runs from midnight on the Saturday on or
' before a date to midnight two days later.
Option Strict On
Option Explicit On

Imports AlleRel.Net

Namespace AlleRel.Net
Friend MustInherit Class IContest
    ''' <summary>
    ''' Backing store for LoggerAPI; because it is Friend, it can also be read or set directly,
    ''' which bypasses any override of the property.
    ''' </summary>
    Friend api As ContestPlugInAPI

    Friend Overridable Property LoggerAPI As ContestPlugInAPI
        Get
            Return api
        End Get
        Set(value As ContestPlugInAPI)
            api = value
        End Set
    End Property

    Friend Overridable ReadOnly Property MultWindowType As String
        Get
            Return "Section"
        End Get
    End Property

    Friend Overridable ReadOnly Property MultType As String
        Get
            Return "Sect"
        End Get
    End Property

    Friend Overridable Function IsShowMyCountryStations() As Boolean
        Return True
    End Function

    Friend Overridable Function IsShowWARCBands() As Boolean
        Return False
    End Function

    Friend Overridable Function ComputePoints(ByRef c As Object) As Integer
        Return 0
    End Function

    Friend Overridable Function ZoneType() As String
        Return "CQ"
    End Function


    Friend Overridable Function SetSentExch(ByRef aStr As Object) As String
        Return CStr(aStr)
    End Function


    Friend Overridable Function SentSerialNrEditAllowed() As Boolean
        Return False
    End Function

    Friend Overridable Function SelfSpotAllowed() As Boolean
        Return False
    End Function

    Friend Overridable Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub


    Friend Overridable Function MultSqlString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overridable Function DupeSqlString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overridable Function Nummults() As Short

        Return 1
    End Function


    Friend Overridable Function ExchLookupQuery() As String
        Return ""
    End Function


    Friend Overridable Function SCPTextBoxName() As String
        Return ""
    End Function


    Friend Overridable Function SentExch(ByRef c As Object) As String
        Return ""
    End Function


    Friend Overridable Function RcvdExch(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overridable Function SectionADIFName() As String
        Return ""
    End Function

    Friend Overridable Function IsCQZoneMultContest() As Boolean
        Return False
    End Function


    Friend Overridable Function QsoErrorString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overridable Function CheckForIsFilled(ByRef c As Object,
                                                 Optional ByRef f As Object = Nothing) As String
        ' The optional f is ignored, and the result is whatever QsoErrorString gives, so a
        ' subclass that overrides only QsoErrorString also changes this check.
        Return QsoErrorString(c)
    End Function

    Friend Overridable Function CreateKeysSQLString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overridable Sub LogInfo(ByRef CObj_Renamed As Object)
    End Sub

    Friend Overridable Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
    End Sub

    Friend Overridable Function FrameText(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overridable Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
    End Sub

    Friend Overridable Sub DerivedColumnFixup(c As Contact)

    End Sub
    Friend Overridable Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
    End Sub

    Friend Overridable Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
    End Sub

    Friend Overridable Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

    End Sub

    Friend Overridable Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub

    Friend Overridable Function Version() As String
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overridable Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function


    Friend Overridable Function CabrilloFormat() As Short
        Return 1
    End Function


    Friend Overridable Function DefaultContestExchange(ByRef ci As Object) As String
        Return ""
    End Function

    Friend Overridable Function IsWorkable(ByRef c As Object) As Boolean
        Return True
    End Function

    Friend Overridable Function SpecialInstructions() As String
        Return ""
    End Function

    Friend Overridable Function StartOfContest(ByRef dte As DateTime) As DateTime
        ' Formatting to yyyy-MM-dd and converting back through CDate drops the time of day.
        ' Weekday counted from Saturday gives 1 for Saturday up to 7 for Friday, and subtracting
        ' that number less one steps back to that week's Saturday. A Wednesday at 14:00 has
        ' weekday 5, so the result is the Saturday four days earlier at 00:00; a Saturday stays on
        ' itself.
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1)
    End Function
    Friend Overridable Function DurationOfContest(ByRef dte As DateTime) As TimeSpan
        ' Uses the overridable start and end, so with the defaults the duration is always two
        ' days; a subclass that overrides only EndOfContest changes the duration too.
        Return EndOfContest(dte).Subtract(StartOfContest(dte))
    End Function
    Friend Overridable Function EndOfContest(ByRef dte As DateTime) As DateTime
        ' Adds two whole OA days to the start, so a contest starting Saturday at 00:00 ends Monday
        ' at 00:00.
        Return DateTime.FromOADate(StartOfContest(dte).ToOADate + 2)
    End Function

    Friend Enum MultPer
        NoMults = 0
        Onceperband = 1
        Oncepermode = 2
        OncePerBandAndMode = 3
        OncePerContest = 4
        Always = 5
        ' The grid windows use these other names: VHF1 or Band counts a square once
        ' per band, VHF2 or BandMode once per band and mode, QSO on every contact. Summit and the
        ' kinds of multiplier below have values of their own.
        Band = Onceperband
        VHF1 = Onceperband
        BandMode = OncePerBandAndMode
        VHF2 = OncePerBandAndMode
        Qso = Always
        Summit = 6
        Continent = 7
        State = 8
        DXCC = 9
        Count_in_list = 10
    End Enum


    ''' <summary>
    ''' The argument is ignored, so every multiplier is treated as counted once per band unless a
    ''' subclass overrides this.
    ''' </summary>
    Friend Overridable Function IsMultPer(ByRef m As Short) As MultPer
        Return MultPer.Onceperband
    End Function

    Friend Overridable Function MinimumOffTime() As Short
        Return 30
    End Function

    Friend Overridable Function UsesWAECountries() As Boolean
        Return False
    End Function

    Friend Overridable Function MultSqlString2(ByRef c As Object) As String
        ' Unlike the other SQL defaults, the second and third multiplier queries return the
        ' literal text EXIT rather than an empty string.
        Return "EXIT"
    End Function

    Friend Overridable Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function

    Friend Overridable Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overridable Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer,
                                             ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' The score is points times the sum of all three multiplier counts; 100 points with counts
        ' 10, 5 and 0 give 1500. The product is formed as an Integer and only then converted to
        ' Decimal.
        Return CDec(PointTotal * (Mult1Count + mult2Count + Mult3Count))
    End Function

    Friend Overridable Function ScoreSqlString() As String
        ' The SQL default counts only the first multiplier, unlike ComputeScore, which adds all
        ' three: it multiplies sum(IsMultiplier1) by the sum of points and names the result
        ' TotalScore.
        Return "sum(IsMultiplier1) * Sum(points) as TotalScore"
    End Function

    Friend Overridable Function ScoreSummaryMultNames() As String
        Return ""
    End Function

    Friend Overridable Function CabrilloString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overridable Function GenericPrintString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overridable Function IsQsoNumbersByBand() As Boolean
        Return False
    End Function

    Friend Overridable Function GenericPrintStringHeader() As String
        Return ""
    End Function

    Friend Overridable Function MultiplierBands() As Short
        Return kAllHFContestBands
    End Function

    Friend Overridable Sub CallsignChanged(ByRef c As Object)

    End Sub

    Friend Overridable Function DigitalModeSqlString(ByRef c As Object) As String
        Return ""
    End Function
    Friend Overridable Function SkipItem(ByRef c As Contact, l As LogItem) As Boolean
        Return False
    End Function

    Friend Overridable Sub Initialize(ByRef interfce As ContestPlugInAPI)
        ' Only resets UsesDigitalTimeRoutine; the interface argument is not stored here, so api
        ' keeps whatever LoggerAPI last set.
        UsesDigitalTimeRoutine = False
    End Sub

    Friend Overridable Function IsRTTY() As Boolean
        ' InStr returns the 1-based position or 0, so any contest whose name contains RTTY
        ' anywhere counts as RTTY.
        Return InStr(Station.CurrentContest.Name, "RTTY") > 0
    End Function

    Friend Overridable Function IsShowYearInLog() As Boolean
        ' True when the current contest instance started in a year other than the present GMT
        ' year, for example an instance from a past year opened now.
        Return Not Station.CurrentContestInstance.StartDate.Year = GMTNow.Year
    End Function
    Friend Overridable Function UseMult2AsSecondSingleMult() As Boolean
        Return False
    End Function
    Friend Overridable Function ExchangeErrorString(aContestName As String, aSentExch As String) As String
        Return ""
    End Function
    Friend Overridable Function OtherCountyMultString() As String
        Return ""
    End Function

    Friend Overridable ReadOnly Property CabrilloSubmissionEmailAddress As String
        Get
            Return "change@@this (THIS MUST BE THE CONTEST SPONSOR)"
        End Get
    End Property

    Friend Overridable Function IsExchTextValid(Str As String) As Boolean
        Return True
    End Function

    Friend Overridable Function IsMixedSerialNumberContest() As Boolean
        Return False
    End Function
    Friend Overridable Function IsMyQPContest() As Boolean
        Return False
    End Function

    Friend Overridable Function IsBonusStation(ByRef c As Object) As Boolean
        Return False
    End Function

    Friend Overridable Function IsValidExchange(ByRef ExchStr As String) As Boolean
        ' The default rejects every exchange, the opposite of IsExchTextValid, which accepts any
        ' text.
        Return False
    End Function

End Class
End Namespace
