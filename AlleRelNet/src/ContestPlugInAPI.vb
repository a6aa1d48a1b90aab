' Exposes station and contest settings to contest plug-ins through one class whose members each
' forward to a single call or expression. Most read properties of the shared Station object, its
' CurrentContest or its CurrentContestInstance, so their results follow whichever contest instance
' is current when called; the rest forward to module-level helpers such as ValidateInLookup,
' AddChangeContest, GetColumn and GetElement. Several members are aliases returning the same value
' under different names, and StrPad and StrPadRightJustify format text locally.
Imports System.Data.SQLite

Namespace AlleRel.Net
Class ContestPlugInAPI


    Function IsUSVE() As Boolean
        IsUSVE = Station.IsUSVE()
    End Function

    Function IsUS() As Boolean
        IsUS = Station.IsUS()
    End Function
    Function IsVE() As Boolean
        ' Unlike IsUS and IsUSVE, this tests the country prefix here rather than asking Station.
        IsVE = Station.MyCountry.CountryPrefix = "VE"
    End Function
    Function IsCommonwealth() As Boolean
        IsCommonwealth = Station.IsCommonwealth()
    End Function

    Function ContestPointsPerContact() As Integer

        ContestPointsPerContact = Station.CurrentContest.PointsPerContact

    End Function

    Function ContestSentExch() As String
        ContestSentExch = Station.CurrentContestInstance.SentExchange
    End Function

    Function ValidateViaLookup(ByRef Typ As String, ByRef abbreviation As String) As String

        ' Passes an empty string and False as the two remaining ValidateInLookup arguments.
        ValidateViaLookup = ValidateInLookup(Typ, abbreviation, "", False)
    End Function

    ''' <summary>
    ''' No return type is declared, so the result is returned as Object and c is passed on untyped.
    ''' </summary>
    Function IsSameCountry(ByRef c)
        IsSameCountry = Station.IsSameCountry(c)
    End Function

    Function IsSameContinent(ByRef c)
        IsSameContinent = Station.IsSameContinent(c)
    End Function

    Function MyContinent() As String
        MyContinent = Station.MyCountry.Continent
    End Function

    Function MyCountryPrefix() As String
        MyCountryPrefix = Station.MyCountry.CountryPrefix
    End Function

    Function ContestName() As String
        ContestName = Station.CurrentContest.Name
    End Function

    Function PowerCategory() As String
        PowerCategory = Station.CurrentContestInstance.PowerCategory
    End Function

    Function MyCallArea() As String
        MyCallArea = Station.MyCallArea()
    End Function

    ''' <summary>
    ''' Forwards every argument unchanged; a plug-in that omits CabrilloVersion gets "3.0".
    ''' </summary>
    Sub AddChgContest(ByRef name As String, ByRef DisplayName As String, ByRef CabrilloName As String, ByRef Mode As String, ByRef DupeType As Short, ByRef Multiplier1Name As String, _
                   ByRef Multiplier2Name As String, ByRef Multiplier3Name As String, ByRef Period As Short, ByRef PointsPerContact As Short, Optional ByRef CabrilloVersion As String = "3.0")
        AddChangeContest(name, DisplayName, CabrilloName, Mode, DupeType, Multiplier1Name, Multiplier2Name, Multiplier3Name, Period, PointsPerContact, CabrilloVersion)
    End Sub

    Function LogGetColumn(ByRef CallSign As String, ByRef ColName As String) As String
        LogGetColumn = GetColumn(CallSign, ColName)
    End Function

    Function MyCall() As String
        MyCall = Station.MyCall
    End Function

    Function IARUZone() As Short
        ' CShort narrows the stored zone and throws if it cannot be converted to a Short.
        IARUZone = CShort(Station.IARUZone)
    End Function

    Function CQZone() As Short
        CQZone = CShort(Station.CQZone)
    End Function

    Function SubType() As String
        SubType = Station.CurrentContestInstance.SubType
    End Function

    Function MyStateContest() As Boolean
        MyStateContest = Station.MyStateContest
    End Function

    ''' <summary>
    ''' Returns the same CQ zone as CQZone, but converted to String instead of Short.
    ''' </summary>
    Function MyZone() As String
        MyZone = Station.CQZone
    End Function

    ''' <summary>
    ''' Alias of SubType.
    ''' </summary>
    Function ContestSubType() As String
        ContestSubType = Station.CurrentContestInstance.SubType
    End Function

    Function ARRLSection() As String
        ARRLSection = Station.ARRLSection
    End Function

    Function MyState() As String
        MyState = Station.MyState
    End Function

    Function MyGridSquare() As String
        MyGridSquare = Station.GridSquare
    End Function
    ''' <summary>
    ''' Returns the same value as ModeCategory.
    ''' </summary>
    Function Mode() As String
        Mode = Station.CurrentContestInstance.ModeCategory

    End Function

    ''' <summary>
    ''' Alias of PowerCategory.
    ''' </summary>
    Function ContestPower() As String
        ContestPower = Station.CurrentContestInstance.PowerCategory
    End Function

    Function ModeCategory() As String
        ModeCategory = Station.CurrentContestInstance.ModeCategory
    End Function

    Function IsValidGrid(ByRef grid As String, ByRef length As Short) As Boolean
        IsValidGrid = IsValidGridCheck(grid, length)
    End Function

    Function GridErrorString(ByRef grid As String, ByRef length As Short) As String
        GridErrorString = ComputeGridErrorString(grid, length)
    End Function

    ''' <summary>
    ''' Pads with spaces or truncates to length, then appends one separator space: StrPad("AB", 4)
    ''' gives "AB" plus three spaces, and StrPad("ABCDEF", 3) gives "ABC ".
    ''' </summary>
    Function StrPad(ByRef aStr As String, ByRef length As Short) As String
        StrPad = Left(aStr + Space(length), length) + " "
    End Function

    ''' <summary>
    ''' Keeps the rightmost length characters after left padding: StrPadRightJustify("AB", 4) gives
    ''' "  AB" and ("ABCDEF", 3) gives "DEF"; no separator space is added.
    ''' </summary>
    Function StrPadRightJustify(ByRef aStr As String, ByRef length As Short) As String

        StrPadRightJustify = Right(Space(length) + aStr, length)

    End Function
    ''' <summary>
    ''' Declared without a return type, so the focus contact is returned as Object.
    ''' </summary>
    Function FocusContact()
        FocusContact = Station.FocusContact
    End Function

    Function OperatorCategory() As String
        OperatorCategory = Station.CurrentContestInstance.OperatorCategory
    End Function

    Function IsMultiOp() As Boolean
        IsMultiOp = Station.CurrentContestInstance.IsMultiOp()
    End Function

    Function IsMultiMulti() As Boolean
        IsMultiMulti = Station.CurrentContestInstance.IsMultiMulti()
    End Function

    Function IsMultiTwo() As Boolean
        IsMultiTwo = Station.CurrentContestInstance.IsMultiTwo()
    End Function
    Function IsMultiOne() As Boolean
        IsMultiOne = Station.CurrentContestInstance.IsMultiOne()
    End Function

    Function IsMultiOneOrTwo() As Boolean
        IsMultiOneOrTwo = Station.CurrentContestInstance.IsMultiOneOrTwo()
    End Function

    Function IsSingleOp() As Boolean
        IsSingleOp = Station.CurrentContestInstance.IsSingleOp()
    End Function

    Function IsRoverMode() As Boolean
        IsRoverMode = Station.CurrentContestInstance.IsRoverMode()
    End Function

    Function VEBasePrefix(ByRef prefix As String) As String

        VEBasePrefix = VEBasePrefixPrim(prefix)
    End Function

    ''' <summary>
    ''' Alias of OperatorCategory.
    ''' </summary>
    Function ContestOperatorCategory() As String
        ContestOperatorCategory = Station.CurrentContestInstance.OperatorCategory
    End Function

    ''' <summary>
    ''' Returns "0" when IsNotObject reports no MultiOpMgr; the Integer 0 is converted to String on
    ''' assignment.
    ''' </summary>
    Function MyStationNr() As String
        MyStationNr = 0
        If Not IsNotObject(MultiOpMgr) Then
            MyStationNr = MultiOpMgr.MyStationNr
        End If

    End Function

    Function Run1Run2Val() As Short
        ' CShort narrows the Run1Run2Value result to Short and throws if it does not fit.
        Run1Run2Val = CShort(Run1Run2Value())
    End Function

    ''' <summary>
    ''' Passes the caller's reader through to GetElement together with the call and the element
    ''' name.
    ''' </summary>
    Function GetQSOElement(ByRef aCall As String, ByRef element As String, ByRef rdr As SQLiteDataReader) As String
        GetQSOElement = GetElement(aCall, element, rdr)
    End Function

End Class
End Namespace
