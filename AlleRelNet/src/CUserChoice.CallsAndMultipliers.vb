' Answers the contest-rule questions for a user-defined contest by reading the settings held in
' UserDefContest. It covers QSO numbering, the print header, the multiplier band set, SQL filter
' fragments, call-sign parsing, a lookup in a support file, bonus parsing and a family of point
' multipliers that default to 1. StringExistsInFile leaves its matched line in FoundString, and
' AddBonusPoints sets the AddBonus and MultBonus flags, so callers read those fields after the
' call. Each multiplier setting is a comma-separated list of key,value pairs, scanned the same way
' in each CalcPointsMultBy function.
Option Strict Off
Option Explicit On

Imports System.Data.SQLite
Imports AlleRel.Net
Imports AlleRelNet.Common.Types
Imports AlleRelNet.Net.Util
Imports AlleRelNet.Util

Namespace AlleRel.Net
Partial Friend Class CUserChoice
    Inherits IContest

    ''' <summary>
    ''' Setting "1" numbers QSOs per band in every case; "2" does so only when the current contest
    ''' instance is multi-multi; any other value gives False.
    ''' </summary>
    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        IsQsoNumbersByBand = False
        Select Case Trim(UserDefContest.CQsoNumbersByBand)
            Case "1"
                IsQsoNumbersByBand = True
            Case "2"
                If Station.CurrentContestInstance.IsMultiMulti Then IsQsoNumbersByBand = True
        End Select
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        GenericPrintStringHeader = UserDefContest.CGenericPrintStringHeader
    End Function

    ''' <summary>
    ''' Maps the setting code to one of the band-set constants.
    ''' </summary>
    Friend Overrides Function MultiplierBands() As Int16

        MultiplierBands = kAllHFContestBands
        ' Values outside "1" to "4" fall back to kAllHFContestBands.
        Select Case Trim(UserDefContest.CMultiplierBands)
            Case "1"
                MultiplierBands = kAllHFContestBands
            Case "2"
                MultiplierBands = kAllHFBands
            Case "3"
                MultiplierBands = kAllHFContestAnd6And2
            Case "4"
                MultiplierBands = kAllVHFBands
        End Select
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)
    End Sub
    ''' <summary>
    ''' Returns a fragment that starts with " and ", meant to be appended to an existing WHERE
    ''' clause. It is built only for a mode that is neither CW nor phone and only when the setting
    ''' converts to True under Option Strict Off; otherwise it returns "".
    ''' </summary>
    Friend Overrides Function DigitalModeSqlString(ByRef c As Object) As String
        DigitalModeSqlString = ""
        If Not IsCWMode(c.mode) And Not IsPhoneMode(c.mode) And UserDefContest.CDigitalModeSqlString Then
            DigitalModeSqlString = " and (Mode = 'RTTY' or Mode = 'PSK31' or Mode = 'PSK63' or Mode = 'PSK125' or Mode = 'PSK250' or Mode = 'QPSK31' or Mode = 'QPSK63' or Mode = 'QPSK125' or Mode = 'QPSK250' or Mode = 'FSK' or Mode = 'MT63' or Mode = 'OLIVIA' or Mode = 'MFSK8' or Mode = 'GMSK' or Mode = 'MFSK16' or Mode = 'THOR' or Mode = 'FT8' or Mode = 'FT4' or Mode = 'FT2')"
        End If
    End Function
    ''' <summary>
    ''' A call with a slash whose fourth-last character is "/" returns "", so "W1AW/QRP" yields "".
    ''' If the call has no digit, the scan ends at Len + 1 and Mid returns "".
    ''' </summary>
    Friend Function CallAreaAndLetterFor(ByRef CallSign As String) As String
        'Gets the call area digit and the letter after it. W1AW returns 1A.
        Dim Pos As Short
        If InStr(CallSign, "/") > 0 Then
            If Mid(CallSign, Len(CallSign) - 3, 1) = "/" Then
                CallAreaAndLetterFor = ""
            Else
                ' The scan stops at the first digit anywhere in the string, so for "DL/W1AW" it
                ' stops at position 5 and returns "1A".
                For Pos = 1 To Len(CallSign)
                    If IsNumeric(Mid(CallSign, Pos, 1)) Then Exit For
                Next
                CallAreaAndLetterFor = Mid(CallSign, Pos, 2)
            End If
        Else
            For Pos = 1 To Len(CallSign)
                If IsNumeric(Mid(CallSign, Pos, 1)) Then Exit For
            Next
            CallAreaAndLetterFor = Mid(CallSign, Pos, 2)
        End If
    End Function
    ''' <summary>
    ''' Empty Case bodies keep the initial True. A call is counted as Russian when its country
    ''' prefix is listed, it starts with R1AN or RI1AN, or it ends in /ANT and starts with R or UA
    ''' to UI. For example, "UA1ABC/ANT" returns True.
    ''' </summary>
    Private Function IsRus(ByRef c As Object) As Boolean

        IsRus = True
        Select Case c.Country.CountryPrefix
            Case "UA", "UA2", "UA9", "R1MV", "R1FJ"

            Case Else
                Select Case True
                    Case Left(c.CallSign, 4) = "R1AN"
                    Case Left(c.CallSign, 5) = "RI1AN"
                    Case Right(c.CallSign, 4) = "/ANT" And (Left(c.CallSign, 1) = "R" Or IsRusU(c))

                    Case Else
                        IsRus = False

                End Select
        End Select
    End Function
    ''' <summary>
    ''' True only when the first two letters are UA through UI.
    ''' </summary>
    Private Function IsRusU(ByRef c As Object) As Boolean
        IsRusU = True
        Select Case Left(c.CallSign, 2)
            Case "UA", "UB", "UC", "UD", "UE", "UF", "UG", "UH", "UI"
            Case Else
                IsRusU = False
        End Select
    End Function
    ''' <summary>
    ''' Reads the whole file, found under the user support-files folder, and searches for TheString
    ''' directly followed by a comma. On a match it sets FoundString to the text from the match up
    ''' to the next CRLF. A match on a final line that has no CRLF returns True but leaves
    ''' FoundString "". An empty TheString returns False. Errors go to HandleError, and the result
    ''' stays False.
    ''' </summary>
    Friend Function StringExistsInFile(ByVal TheString As String, ByVal TheFile As String) As Boolean
        Dim filecontents As String
        StringExistsInFile = False
        FoundString = ""

        If TheString = "" Then Exit Function
        Try
            Dim FileNum As Short = FreeFile()
            TheFile = FilePathMgr.FolderPathUserSupportFiles & "\" & Trim(TheFile)
            FileOpen(FileNum, TheFile, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)

            filecontents = Space(LOF(FileNum))
            FileGet(FileNum, filecontents)
            FileClose(FileNum)

            Dim Pos As Integer = InStr(1, filecontents, TheString & ",")
            If Pos > 0 Then
                StringExistsInFile = True
                Dim Pos2 As Integer = InStr(Pos, filecontents, vbCrLf)
                If Pos2 > Pos Then
                    FoundString = Mid(filecontents, Pos, Pos2 - Pos)
                End If
            End If
        Catch ex As Exception
            HandleError(ex, "", "User Defined contest, BonusPoints2 error!", "")
        End Try
    End Function
    ''' <summary>
    ''' Builds an OR group over CountryPrefix values and doubles any single quotes. For example, "K,
    ''' VE" gives " and (CountryPrefix  = 'K' or CountryPrefix  = 'VE') ". An empty input returns
    ''' "".
    ''' </summary>
    Friend Function MultForSql(ByRef Countries As String) As String
        Dim Temp2 As String
        Dim ICount As Short
        MultForSql = ""

        Dim theArray() As String = Split(Countries, ",")

        If Countries <> "" Then
            If UBound(theArray) >= 1 Then
                Temp2 = " and (CountryPrefix  = '" & Trim(theArray(0)).Replace("'", "''") & "'"
                For ICount = 1 To UBound(theArray)
                    Temp2 = Temp2 & " or CountryPrefix  = '" & Trim(theArray(ICount)).Replace("'", "''") & "'"
                Next
                Temp2 = Temp2 & ") "
            Else
                Temp2 = " and (CountryPrefix  = '" & Trim(theArray(0)).Replace("'", "''") & "') "
            End If
            MultForSql = Temp2
        End If
    End Function

    ''' <summary>
    ''' Returns the space-separated token at index 0, 1 or 2, or "" if that token is missing or
    ''' Number is any other value. Consecutive spaces create empty tokens, so in "599  05" token 1
    ''' is "".
    ''' </summary>
    Private Function TokenNumber(ByRef SentExch As String, ByRef Number As Int16) As String

        TokenNumber = ""

        Dim theArray() As String = Split(SentExch, " ")
        If Number = 0 And (UBound(theArray) >= 0) Then TokenNumber = Trim(theArray(0))
        If Number = 1 And (UBound(theArray) >= 1) Then TokenNumber = Trim(theArray(1))
        If Number = 2 And (UBound(theArray) >= 2) Then TokenNumber = Trim(theArray(2))

    End Function

    ''' <summary>
    ''' Starts from the country's IARU zone. Only for prefix K without a specific zone does it use
    ''' the last character of the WPX prefix: 1, 2, 3, 4, 8 or 9 gives 8; 5 or 0 gives 7; anything
    ''' else gives 6. An empty prefix keeps the country zone.
    ''' </summary>
    Friend Function ConvertZone(ByRef c As Object) As Short
        With c
            ConvertZone = .Country.IARUZone
            If .CountryPrefix = "K" And Not .Country.IsSpecificIARUZone Then
                Dim w As String = WpxPrefixFromCall(.CallSign)
                If w = "" Then Exit Function
                Select Case Mid(w, Len(w))
                    Case "1", "2", "3", "4", "8", "9"
                        ConvertZone = 8
                    Case "5", "0"
                        ConvertZone = 7
                    Case Else
                        ConvertZone = 6
                End Select
            End If
        End With
    End Function

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

    ''' <summary>
    ''' Returns the two characters before the first slash, for example "W1AW/P" gives "AW". If a
    ''' second slash follows, it takes the two characters before that one instead, so "DL/W1AW/P"
    ''' gives "AW". With no slash, or a slash in first position, it returns the last two characters
    ''' of the whole call.
    ''' </summary>
    Friend Function GetLast2L(ByVal Callsign As String) As String
        Dim pos As Integer
        pos = InStr(Callsign, "/")
        If pos >= 2 Then
            If InStr(Right(Callsign, Len(Callsign) - pos), "/") > 0 Then
                Callsign = Right(Callsign, Len(Callsign) - pos)
                pos = InStr(Callsign, "/")
                GetLast2L = Right(Left(Callsign, pos - 1), 2)
            Else
                GetLast2L = Right(Left(Callsign, pos - 1), 2)
            End If
        Else
            GetLast2L = Right(Callsign, 2)
        End If
    End Function

    ''' <summary>
    ''' Resets both flags on every call. "+5" returns 5 with AddBonus set, "*2" returns 2 with
    ''' MultBonus set, and "3" returns 3 with both flags False. A non-numeric value raises a
    ''' conversion exception.
    ''' </summary>
    Friend Function AddBonusPoints(ByVal BonusValue As String) As Single
        AddBonus = False
        MultBonus = False

        Select Case Left(Trim(BonusValue), 1)
            Case "+"
                AddBonusPoints = CType(Right(Trim(BonusValue), Len(Trim(BonusValue)) - 1), Single)
                AddBonus = True
            Case "*"
                AddBonusPoints = CType(Right(Trim(BonusValue), Len(Trim(BonusValue)) - 1), Single)
                MultBonus = True
            Case Else
                AddBonusPoints = CSng(BonusValue)
        End Select
    End Function

    ''' <summary>
    ''' Compares only the time of day against PointsMultAtTimeGMTBegin and PointsMultAtTimeGMTEnd,
    ''' using a half-open window, and takes the multiplier from the third comma field. Each
    ''' non-empty setting needs at least three fields. When both settings are present, the GMT check
    ''' runs last, so its value wins.
    ''' </summary>
    Private Function CalcPointsMultAtTime(ByRef c As Object) As Single

        Dim contactTime As Date = c.Timestamp

        CalcPointsMultAtTime = 1

        'for CUserChoice only
        Dim theArray() As String
        If UserDefContest.CPointsMultAtTimeLocal <> "" Then
            theArray = Split(UserDefContest.CPointsMultAtTimeLocal, ",")
            If contactTime.TimeOfDay >= PointsMultAtTimeGMTBegin.TimeOfDay And contactTime.TimeOfDay < PointsMultAtTimeGMTEnd.TimeOfDay Then
                If IsNumeric(theArray(2)) Then CalcPointsMultAtTime = CSng(theArray(2))
            End If
        End If
        If UserDefContest.CPointsMultAtTimeGMT <> "" Then
            theArray = Split(UserDefContest.CPointsMultAtTimeGMT, ",")
            If contactTime.TimeOfDay >= PointsMultAtTimeGMTBegin.TimeOfDay And contactTime.TimeOfDay < PointsMultAtTimeGMTEnd.TimeOfDay Then
                If IsNumeric(theArray(2)) Then CalcPointsMultAtTime = CSng(theArray(2))
            End If
        End If

    End Function

    ''' <summary>
    ''' Tests every adjacent pair of a non-numeric key and a numeric value. There is no exit, so the
    ''' last match wins. The key is uppercased but c.Mode is not, so for "CW,2,SSB,1.5" an "SSB"
    ''' contact gets 1.5.
    ''' </summary>
    Private Function CalcPointsMultByMode(ByRef c As Object) As Single
        Dim theArray() As String
        Dim i As Integer

        CalcPointsMultByMode = 1
        theArray = Split(UserDefContest.CPointsMultByMode, ",")
        If UBound(theArray) >= 1 Then
            For i = 0 To UBound(theArray) - 1
                If Not IsNumeric(theArray(i)) And IsNumeric(theArray(i + 1)) Then
                    If True = (UCase(Trim(theArray(i))) = c.Mode) Then CalcPointsMultByMode = CType(theArray(i + 1), Single)
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Band keys and values must both be numeric. A comma in the band text is replaced with a dot
    ''' before the compare, so keys written as "3.5" also match in cultures with a decimal comma.
    ''' The last matching pair wins.
    ''' </summary>
    Private Function CalcPointsMultByBand(ByRef c As Object) As Single
        Dim theArray() As String
        Dim i As Integer

        CalcPointsMultByBand = 1
        theArray = Split(UserDefContest.CPointsMultByBand, ",")
        If UBound(theArray) >= 1 Then
            For i = 0 To UBound(theArray) - 1
                If IsNumeric(theArray(i)) And IsNumeric(theArray(i + 1)) Then
                    If True = (UCase(Trim(theArray(i))) = c.Band.ToString.Replace(",", ".")) Then CalcPointsMultByBand = CType(theArray(i + 1), Single)
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' SAMECONTINENT and OTHERCONTINENT test api.IsSameContinent; any other key is compared to the
    ''' country's continent. The first match exits. Values for the two special keys are converted
    ''' through Short, so they come out as whole numbers.
    ''' </summary>
    Private Function CalcPointsMultByContinent(ByRef c As Object) As Single
        Dim theArray() As String
        Dim i As Integer
        CalcPointsMultByContinent = 1
        theArray = Split(UserDefContest.CPointsMultByContinent, ",")
        If UBound(theArray) >= 1 Then
            For i = 0 To UBound(theArray) - 1
                If Not IsNumeric(theArray(i)) And IsNumeric(theArray(i + 1)) Then
                    If True = (UCase(Trim(theArray(i))) = "SAMECONTINENT") Then
                        If api.IsSameContinent(c) Then CalcPointsMultByContinent = CType(theArray(i + 1), Short) : Exit For
                    ElseIf True = (UCase(Trim(theArray(i))) = "OTHERCONTINENT") Then
                        If Not api.IsSameContinent(c) Then CalcPointsMultByContinent = CType(theArray(i + 1), Short) : Exit For
                    Else
                        If True = (UCase(Trim(theArray(i))) = c.Country.Continent) Then CalcPointsMultByContinent = CType(theArray(i + 1), Single) : Exit For
                    End If
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' The first key equal to the contact's country prefix returns its value immediately.
    ''' </summary>
    Private Function CalcPointsMultByCountry(ByRef c As Object) As Single
        Dim theArray() As String
        Dim i As Integer

        CalcPointsMultByCountry = 1
        theArray = Split(UserDefContest.CPointsMultByCountry, ",")
        If UBound(theArray) >= 1 Then
            For i = 0 To UBound(theArray) - 1
                If Not IsNumeric(theArray(i)) And IsNumeric(theArray(i + 1)) Then
                    If True = (UCase(Trim(theArray(i))) = c.CountryPrefix) Then CalcPointsMultByCountry = CType(theArray(i + 1), Single) : Exit Function
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Applies only when the call contains "QRP". Each key is compared to the last three or four
    ''' characters of the call, so "W1AW/QRP" matches a "QRP" key. The last match wins.
    ''' </summary>
    Private Function CalcPointsMultByCategory(ByRef c As Object) As Single
        Dim theArray() As String
        Dim i As Integer

        CalcPointsMultByCategory = 1

        If Not InStr(c.callsign, "QRP") = 0 Then
            theArray = Split(UserDefContest.CPointsMultByCategory, ",")
            If UBound(theArray) >= 1 Then
                For i = 0 To UBound(theArray) - 1
                    If Not IsNumeric(theArray(i)) And IsNumeric(theArray(i + 1)) Then
                        If True = (UCase(Trim(theArray(i))) = Right(c.callsign, 3)) Then
                            CalcPointsMultByCategory = CType(theArray(i + 1), Single)
                        ElseIf True = (UCase(Trim(theArray(i))) = Right(c.callsign, 4)) Then
                            CalcPointsMultByCategory = CType(theArray(i + 1), Single)
                        End If
                    End If
                Next
            End If
        End If
    End Function

End Class
End Namespace
