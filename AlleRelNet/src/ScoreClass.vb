' Keeps a contest's score table as a keyed Collection of ScoreRow objects, one per band and mode
' plus a totals row under band 900000000, and reads that table to build a plain-text summary, an
' XML results document and several ratios. Rows are loaded from a SQLite reader by init, then
' updated contact by contact through AddContact, which updates both the matching band/mode row and
' the totals row. Text output sorts rows by band and mode. XML output instead walks the collection
' in insertion order and appends QSO text gathered by AddQSOData, which is swapped in by
' ClearQSOData under a shared lock.
Option Explicit On

Imports System.Data.SQLite
Imports System.Security
Imports System.Xml.Serialization

Namespace AlleRel.Net
Class ScoreClass
    Implements IEnumerable

    ''' <summary>
    ''' Rows are keyed by their row name, such as "14 CW" or "900000000 Both". Every lookup through
    ''' Item depends on that string key.
    ''' </summary>
    Private mCol As Collection

    ''' <summary>
    ''' Serialises AddQSOData and ClearQSOData, so text appended during the buffer swap is not lost
    ''' between the two N1MMIF buffers.
    ''' </summary>
    Private [lock] As New Object

    ''' <summary>
    ''' Adds the row without a key, so Item cannot find it afterwards; only enumeration and count
    ''' see it.
    ''' </summary>
    Function Add(ByRef row As ScoreRow) As ScoreRow

        mCol.Add(row)

        Add = row

    End Function

    Public ReadOnly Property Rows() As Collection
        Get
            Rows = mCol
        End Get
    End Property

    ''' <summary>
    ''' A missing key yields Nothing instead of the exception that Collection.Item would throw,
    ''' which callers such as TotalRow and GetRow rely on.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As ScoreRow
        Get
            If mCol.Contains(CStr(vntIndexKey)) Then
                Item = CType(mCol.Item(vntIndexKey), ScoreRow)
            Else
                Item = Nothing
            End If
        End Get
    End Property

    ReadOnly Property count() As Integer
        Get
            count = mCol.Count
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return (mCol.GetEnumerator)
    End Function

    Private Sub Class_Initialize_Renamed()
        mCol = New Collection
    End Sub

    Sub New()


        Class_Initialize_Renamed()

    End Sub

    ''' <summary>
    ''' Rows with an empty Mode are skipped. A second row with the same RowName makes Collection.Add
    ''' throw; the single Try then stops loading every row after it.
    ''' </summary>
    Public Sub init(ByRef rdr As SQLiteDataReader)

        Try
            While rdr.Read
                Dim r As New ScoreRow
                r.FromRow(rdr)
                If r.Mode.Length > 0 Then
                    mCol.Add(r, r.RowName)
                End If
            End While
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Builds the key that init stores rows under. A band of 14 formats as "14.0", loses ".0" (or
    ''' ",0" under a comma-decimal culture), giving "14 CW"; a band of 3.5 stays "3.5 CW".
    ''' </summary>
    Private Function RowName(ByRef c As Contact) As String

        RowName = Replace(Replace(Format(c.Band, "0.0"), ".0", ""), ",0", "") & " " & c.Mode

    End Function

    ''' <summary>
    ''' The totals row carries the pseudo-band 900000000 and mode "Both", with " All" added for WAE
    ''' contests. This returns Nothing when no such row was loaded.
    ''' </summary>
    Function TotalRow() As ScoreRow

        If Station.CurrentContest.IsWAE = True Then
            TotalRow = Me.Item(900000000 & " Both All")
        Else
            TotalRow = Me.Item(900000000 & " Both")
        End If

    End Function


    ''' <summary>
    ''' Each element of the split except the final one is indented six spaces behind a leading
    ''' single space. The score line is added only when the split produced more than one element.
    ''' </summary>
    Function PrintDescription()

        Dim lLines() As String
        Dim i As Int16
        Dim t As String

        lLines = Split(Description, vbCrLf)

        t = " "
        For i = 0 To UBound(lLines) - 1
            t = t & Space(6) & lLines(i) & vbCrLf
        Next i

        If UBound(lLines) > 0 Then
            t = t & vbCrLf & vbCrLf & "            Score : " & ScoreString()
        End If


        PrintDescription = t


    End Function

    Function ScoreString() As String

        ScoreString = Format(Score(), "#,##0")

    End Function


    ''' <summary>
    ''' The header uses fixed-width columns. Each multiplier label is cvt's three characters padded
    ''' to five. Up to three multiplier columns appear, limited by Nummults and, when
    ''' ScoreSummaryMultNames is set, by how many comma-separated names it holds.
    ''' </summary>
    Public Function Description() As String
        Dim row As ScoreRow
        Dim t As String
        Dim l As Int16
        Dim mList() As String

        t = " Band   "
        If IsModeCatgryMixedOrDigital() Then t = t & Left("Mode      ", 4)
        With Station.CurrentContest
            If .IsWAE Then
                t = t & " Q/QTC"
            End If

            t = t & "  QSOs     Pts  "

            l = .Nummults

            If .ScoreSummaryMultNames = "" Then

                If l >= 1 Then t = t & Left(cvt(.Multiplier1Name) & "     ", 5)
                If l >= 2 Then t = t & Left(cvt(.Multiplier2Name) & "     ", 5)
                If l >= 3 Then t = t & Left(cvt(.Multiplier3Name) & "     ", 5)

            Else

                mList = Split(.ScoreSummaryMultNames, ",")

                If l >= 1 And UBound(mList) >= 0 Then t = t & Left(cvt(Trim(mList(0))) & "     ", 5)
                If l >= 2 And UBound(mList) >= 1 Then t = t & Left(cvt(Trim(mList(1))) & "     ", 5)
                If l >= 3 And UBound(mList) >= 2 Then t = t & Left(cvt(Trim(mList(2))) & "     ", 5)


            End If

        End With

        t = t & "Pt/Q"

        t = RTrim(t)

        t = t & vbCrLf

        For Each row In ScoreRowByFreq()
            t = t & row.Description
            t = t & vbCrLf
        Next



        ' Drops the vbCrLf added after the last row so the text ends on that row.
        Description = RTrim(Left(t, Len(t) - 2))

    End Function

    ''' <summary>
    ''' Materialises the LINQ query to a List, so the caller iterates a snapshot sorted first by
    ''' Band and then by Mode.
    ''' </summary>
    Private Function ScoreRowByFreq()

        Dim query = From sr As ScoreRow In mCol Order By sr.Band, sr.Mode Select sr
        ScoreRowByFreq = query.ToList

    End Function


    ''' <summary>
    ''' Keeps only the text after the first "&gt;". When the string has no "&gt;", IndexOf gives -1,
    ''' the substring starts at 0 and the whole string is kept. While an upload is in progress, text
    ''' goes to the pending buffer instead.
    ''' </summary>
    Public Sub AddQSOData(ByVal astr As String)

        Try

            SyncLock [lock]

                If N1MMIF.QSOUploadInProgress Then
                    N1MMIF.PendingQSOData.Append(astr.Substring(astr.IndexOf(">") + 1))
                Else
                    N1MMIF.QSOData.Append(astr.Substring(astr.IndexOf(">") + 1))
                End If

            End SyncLock


        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' The pending text must be copied into QSOData before PendingQSOData is cleared, and the flag
    ''' reset last. This lets anything that arrived during the upload become the next batch.
    ''' </summary>
    Public Sub ClearQSOData()

        Try

            SyncLock [lock]

                N1MMIF.QSOData.Clear()
                N1MMIF.QSOData.Append(N1MMIF.PendingQSOData.ToString())
                N1MMIF.PendingQSOData.Clear()
                N1MMIF.QSOUploadInProgress = False

            End SyncLock


        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    Function XMLDescription(Optional always_band_breakdowns As Boolean = False) As String

        Dim Description As String
        Dim row As ScoreRow

        Dim Operators As String
        Dim StationCategories As String

        Operators = Station.CurrentContestInstance.OperatorCategory
        StationCategories = Station.CurrentContestInstance.StationCategory

        ' Only the ops attribute is reduced to SINGLE-OP. OperatorCategory itself is left
        ' unchanged.
        If Station.CurrentContestInstance.OperatorCategory = "SINGLE-OP-ASSISTED" Then Operators = "SINGLE-OP"

        Description = "<?xml version=""1.0""?>" & vbNewLine

        If N1MMIF.IsRealTimeScoring = True Then
            Description = Description & "<rtc>" & vbNewLine
        End If
        Description = Description & "<dynamicresults>" & vbNewLine

        ' For QSO parties the contest element is the instance SubType joined to the Cabrillo name
        ' with a hyphen.
        If Station.CurrentContest.Name <> "QSOPARTY" Then
            Description = Description & vbTab & "<contest>" & Station.CurrentContest.CabrilloName & "</contest>" & vbNewLine
        Else
            Description = Description & vbTab & "<contest>" & Station.CurrentContestInstance.SubType & "-" & Station.CurrentContest.CabrilloName & "</contest>" & vbNewLine
        End If

        Description = Description & vbTab & "<call>" & SecurityElement.Escape(Trim(Station.MyCall)) & "</call>" & vbNewLine
        Description = Description & vbTab & "<ops>" & SecurityElement.Escape(Station.CurrentContestInstance.Operators) & "</ops>" & vbNewLine
        Description = Description & vbTab & "<class power=""" & SecurityElement.Escape(Station.CurrentContestInstance.PowerCategory)
        Description = Description & """ assisted = """ & SecurityElement.Escape(Station.CurrentContestInstance.AssistedCategory) & """ transmitter="""
        Description = Description & SecurityElement.Escape(Station.CurrentContestInstance.TransmitterCategory) & """ ops=""" & SecurityElement.Escape(Operators) & """ bands="""
        Description = Description & SecurityElement.Escape(Station.CurrentContestInstance.BandCategory) & """ mode="""
        Description = Description & SecurityElement.Escape(Station.CurrentContestInstance.ModeCategory) & """ overlay="""
        Description = Description & SecurityElement.Escape(Station.CurrentContestInstance.OverlayCategory) & """ station=""" & SecurityElement.Escape(StationCategories) & """ ></class>" & vbNewLine
        Description = Description & vbTab & "<club>" & SecurityElement.Escape(Station.Club) & "</club>" & vbNewLine
        Description = Description & vbTab & "<qth>" & vbNewLine
        Description = Description & vbTab & vbTab & "<dxcccountry>" & SecurityElement.Escape(Station.MyCountry.CountryPrefix) & "</dxcccountry>" & vbNewLine
        Description = Description & vbTab & vbTab & "<cqzone>" & Station.CQZone & "</cqzone>" & vbNewLine
        Description = Description & vbTab & vbTab & "<iaruzone>" & Station.IARUZone & "</iaruzone>" & vbNewLine
        If Len(Station.ARRLSection) > 0 Then Description = Description & vbTab & vbTab & "<arrlsection>" & SecurityElement.Escape(Station.ARRLSection) & "</arrlsection>" & vbNewLine
        If Len(Station.State) > 0 Then Description = Description & vbTab & vbTab & "<stprvoth>" & SecurityElement.Escape(Station.State) & "</stprvoth>" & vbNewLine
        ' A grid is emitted only when its length is exactly 4 or 6, as grid4 or grid6. Any other
        ' length omits it.
        If Len(Station.GridSquare) = 4 Then
            Description = Description & vbTab & vbTab & "<grid4>" & Station.GridSquare & "</grid4>" & vbNewLine
        End If
        If Len(Station.GridSquare) = 6 Then
            Description = Description & vbTab & vbTab & "<grid6>" & Station.GridSquare & "</grid6>" & vbNewLine
        End If

        Description = Description & vbTab & "</qth>" & vbNewLine
        Description = Description & vbTab & "<breakdown>" & vbNewLine

        ' Rows come out in collection insertion order, not the band order used by Description.
        ' When IsScoreSumTotalsOnly is set and no override is passed, only rows whose Band is
        ' 900000000 are written.
        For Each row In Rows
            If IsScoreSumTotalsOnly = False Or always_band_breakdowns = True Then
                Description = Description & row.XMLDescription
            Else
                If row.Band = 900000000 Then
                    Description = Description & row.XMLDescription
                End If
            End If

        Next

        Description = Description & vbTab & "</breakdown>" & vbNewLine
        Description = Description & vbTab & "<score>" & Score() & "</score>" & vbNewLine
        Description = Description & vbTab & "<timestamp>" & uTS(GMTNow) & "</timestamp>" & vbNewLine
        Description = Description & "</dynamicresults>" & vbNewLine
        ' The buffered QSO text is placed after the closing dynamicresults tag and, in real-time
        ' scoring, inside the rtc element.
        Description = Description & N1MMIF.QSOData.ToString

        If N1MMIF.IsRealTimeScoring = True Then
            Description = Description & vbNewLine & "</rtc>" & vbNewLine
        End If

        XMLDescription = Description

    End Function

    ''' <summary>
    ''' Three field names get fixed abbreviations. Other names are right-aligned to three characters
    ''' when shorter ("ZN" becomes " ZN") and cut to three when longer ("Prefix" becomes "Pre").
    ''' </summary>
    Private Function cvt(ByRef aStr As String) As String

        Select Case UCase(aStr)
            Case "COUNTRYPREFIX"
                cvt = "Cty"
            Case "CONTINENT"
                cvt = "Cnt"
            Case "GRIDSQUARE"
                cvt = "Grd"
            Case Else
                If aStr.Length < 3 Then aStr = Right("  " & aStr, 3)
                cvt = Left(aStr & "   ", 3)
        End Select

    End Function

    ''' <summary>
    ''' Contacts of type "D" and contacts with no matching band/mode row return Nothing and change
    ''' no totals. A matched contact is counted in its own row and in TotalRow.
    ''' </summary>
    Function AddContact(ByRef c As Contact) As ScoreRow

        Dim r As ScoreRow

        AddContact = Nothing
        If c.ContactType = "D" Then
            Exit Function
        End If


        r = GetRow(c)

        If Not IsNotObject(r) Then

            r.AddContact(c)
            TotalRow.AddContact(c)
            AddContact = r
        End If


    End Function


    ''' <summary>
    ''' Any exception during key building or lookup is swallowed and reported as Nothing.
    ''' </summary>
    Function GetRow(ByRef c As Contact) As ScoreRow

        GetRow = Nothing
        Try
            GetRow = Me.Item(RowName(c))
        Catch ex As Exception
            'Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns the zero-based slot before the first row that has the same band and a later mode, or
    ''' a higher band. With rows 7 CW, 14 CW, 14 SSB, a 14 RTTY contact passes the first two and
    ''' stops at 14 SSB, since "RTTY" &lt; "SSB", returning 2. With no such row it returns the row
    ''' count.
    ''' </summary>
    Function PositionFor(ByRef c As Contact) As Int16
        Dim r As Int16
        Dim row As ScoreRow
        r = 0
        For Each row In mCol
            r = r + 1
            If CInt(c.Band) = CInt(row.Band) And c.Mode < row.Mode Then
                PositionFor = CShort(r - 1)
                Exit Function
            End If
            If CInt(c.Band) < CInt(row.Band) Then
                PositionFor = CShort(r - 1)
                Exit Function
            End If
        Next

        PositionFor = r

    End Function

    ''' <summary>
    ''' Produces QSOs followed by one value per multiplier in use, such as "250/40/12" for two
    ''' multipliers, or "No Score" when there is no totals row.
    ''' </summary>
    Function ScoreBreakdown() As String

        Dim t As String
        Dim r As ScoreRow

        t = ""

        If TotalRow() Is Nothing Then Return ("No Score")

        r = TotalRow()

        t = t & r.ValidQs

        With Station
            If .CurrentContest.Nummults >= 1 Then t = t & "/" & r.Mult1
            If .CurrentContest.Nummults >= 2 Then t = t & "/" & r.Mult2
            If .CurrentContest.Nummults >= 3 Then t = t & "/" & r.Mult3
        End With

        r = Nothing

        ScoreBreakdown = t

    End Function

    Function Score() As Decimal

        If TotalRow() Is Nothing Then Return (0)

        Score = TotalRow.Total

    End Function


    ''' <summary>
    ''' Builds the key with only ".0" removed, then returns the requested multiplier count. It
    ''' returns 0 for an unknown row or a MultNr outside 1 to 3.
    ''' </summary>
    Function MultsWorked(ByRef MultNr As Short, ByRef Band As String, ByRef Mode As String) As Short

        Dim r As ScoreRow

        MultsWorked = 0

        r = Me.Item(Replace(Format(Band, "0.0"), ".0", "") & " " & Mode)

        If Not IsNotObject(r) Then

            Select Case MultNr
                Case 1
                    MultsWorked = CShort(r.Mult1)
                Case 2
                    MultsWorked = CShort(r.Mult2)
                Case 3
                    MultsWorked = CShort(r.Mult3)
            End Select

        End If

    End Function

    ''' <summary>
    ''' Divides valid QSOs by the sum of all three multiplier counts from the totals row. For
    ''' example, 300 QSOs over 40+20+0 multipliers gives 5. It returns 0 when there are no
    ''' multipliers, avoiding a divide by zero.
    ''' </summary>
    Function QsPerMult() As Single
        Dim r As ScoreRow
        r = TotalRow()
        If r Is Nothing Then
            Return 0
        End If

        With r
            If (.Mult1 + .Mult2 + .Mult3) > 0 Then
                Return (.ValidQs / (.Mult1 + .Mult2 + .Mult3))
            Else
                Return (0)
            End If
        End With
    End Function

    ''' <summary>
    ''' Works like QsPerMult but uses TotalPoints, so 1,200 points over 60 multipliers gives 20.
    ''' </summary>
    Function PointsPerMult() As Single

        Dim r As ScoreRow
        r = TotalRow()
        If r Is Nothing Then
            Return 0
        End If

        With r
            If (.Mult1 + .Mult2 + .Mult3) > 0 Then
                PointsPerMult = (.TotalPoints / (.Mult1 + .Mult2 + .Mult3))
            Else
                PointsPerMult = 0
            End If
        End With
    End Function

    ''' <summary>
    ''' Sums ValidQs over rows whose mode is exactly CW, or LSB or USB. The totals row's "Both" mode
    ''' matches neither. Text is returned only when both sums are non-zero, so CW 300 and phone 100
    ''' give "CW = 75.0% SSB = 25.0%". The "0#.0" format pads to two digits, so 5% shows as "05.0".
    ''' </summary>
    Function CW_SSB_Percentage() As String
        Dim r As ScoreRow
        Dim CW As Integer = 0
        Dim Phone As Integer = 0
        Dim CWPercentage As Double
        Dim PhonePercentage As Double

        CW_SSB_Percentage = ""

        For Each r In mCol
            Select Case r.Mode
                Case "CW"
                    CW = CW + CInt(r.ValidQs)
                Case "LSB", "USB"
                    Phone = Phone + CInt(r.ValidQs)
            End Select
        Next

        Dim Total As Integer = CInt(CW + Phone)
        If CW > 0 And Phone > 0 Then
            CWPercentage = 100 * (CW / Total)
            PhonePercentage = 100 * (Phone / Total)
            CW_SSB_Percentage = vbCrLf & "CW = " & Format(CWPercentage, "0#.0") & "%" & " SSB = " & Format(PhonePercentage, "0#.0") & "%"
        End If
    End Function

End Class
End Namespace
