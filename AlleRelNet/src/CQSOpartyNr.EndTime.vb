' Works out a CQSOpartyNr contest's end time and minimum off-time from the api.SubType code, and
' reports that the contest does not use WAE countries. EndOfContest adds a fixed span in days to
' the result of StartOfContest. Each subtype string maps to its own span, and any code not listed
' falls back to a default. MinimumOffTime also branches on the same api.SubType value.
Namespace AlleRel.Net
Partial Class CQSOpartyNr
    Inherits IContest
#Region "Declarations"

#End Region
#Region "Overrides"
    ''' <summary>
    ''' The end is always StartOfContest(dte) plus a fractional number of days, so the end's time of
    ''' day is set by the start. dte is passed ByRef straight into StartOfContest and is not
    ''' otherwise used here.
    ''' </summary>
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        Dim enddte As Date
        ' The subtype is matched as an exact string. A code with different spelling or padding
        ' falls through to Case Else.
        Select Case api.SubType
            Case "AC"
                ' Whole-hour spans are stored as fractions of a day. For example,
                ' 0.5416666666666666 × 24 = 13 hours, 0.5 = 12 hours, 1.3333333333333333 = 32
                ' hours and 0.2916666666666667 = 7 hours.
                enddte = StartOfContest(dte).AddDays(0.5416666666666666)
            Case "AL"
                enddte = StartOfContest(dte).AddDays(0.5)
            Case "AR"
                enddte = StartOfContest(dte).AddDays(0.5)
            Case "AZ"
                enddte = StartOfContest(dte).AddDays(1.3333333333333333)
            Case "BC"
                enddte = StartOfContest(dte).AddDays(1.3333333333333333)
            Case "CA"
                enddte = StartOfContest(dte).AddDays(1.25)
            Case "CO"
                enddte = StartOfContest(dte).AddDays(0.5833333333333334)
            Case "CP"
                enddte = StartOfContest(dte).AddDays(0.4166666666666667)
            Case "CT"
                ' Some spans stop a minute short of a whole hour. Here 0.9993055555555556 × 1440 =
                ' 1439 minutes, which is 23 h 59 min.
                enddte = StartOfContest(dte).AddDays(0.9993055555555556)
            Case "DE"
                ' 1.2909722222222222 × 1440 = 1859 minutes, which is 30 h 59 min. Likewise
                ' 1.2493055555555554 gives 29 h 59 min, 0.41597222222222224 gives 9 h 59 min and
                ' 0.45763888888888893 gives 10 h 59 min.
                enddte = StartOfContest(dte).AddDays(1.2909722222222222)
            Case "FL"
                enddte = StartOfContest(dte).AddDays(1.2493055555555554)
            Case "GA"
                enddte = StartOfContest(dte).AddDays(1.2493055555555554)
            Case "HI"
                enddte = StartOfContest(dte).AddDays(1.4166666666666667)
            Case "IA"
                enddte = StartOfContest(dte).AddDays(0.5)
            Case "ID"
                enddte = StartOfContest(dte).AddDays(1)
            Case "IL"
                enddte = StartOfContest(dte).AddDays(0.3333333333333333)
            Case "IN"
                enddte = StartOfContest(dte).AddDays(0.5)
            Case "KS"
                enddte = StartOfContest(dte).AddDays(1.25)
            Case "KY"
                enddte = StartOfContest(dte).AddDays(0.5)
            Case "LA"
                enddte = StartOfContest(dte).AddDays(0.5)
            Case "MARAC"
                ' 1.9986111111111113 × 1440 = 2878 minutes, which is 47 h 58 min, two minutes
                ' short of two days.
                enddte = StartOfContest(dte).AddDays(1.9986111111111113)
            Case "MCC"
                enddte = StartOfContest(dte).AddDays(0.5)
            Case "MD"
                enddte = StartOfContest(dte).AddDays(0.5833333333333334)
            Case "ME"
                enddte = StartOfContest(dte).AddDays(0.9993055555555556)
            Case "MI"
                enddte = StartOfContest(dte).AddDays(0.5)
            Case "MN"
                enddte = StartOfContest(dte).AddDays(0.4166666666666667)
            Case "MO"
                enddte = StartOfContest(dte).AddDays(1.25)
            Case "MS"
                enddte = StartOfContest(dte).AddDays(0.5)
            Case "MT"
                enddte = StartOfContest(dte).AddDays(1)
            Case "NC"
                enddte = StartOfContest(dte).AddDays(0.41597222222222224)
            Case "ND"
                enddte = StartOfContest(dte).AddDays(1)
            Case "NE"
                enddte = StartOfContest(dte).AddDays(1.375)
            Case "NEWE"
                enddte = StartOfContest(dte).AddDays(1.1666666666666667)
            Case "NH"
                enddte = StartOfContest(dte).AddDays(1.25)
            Case "NJ"
                enddte = StartOfContest(dte).AddDays(0.5)
            Case "NM"
                enddte = StartOfContest(dte).AddDays(0.5)
            Case "NV"
                enddte = StartOfContest(dte).AddDays(1.75)
            Case "NY"
                enddte = StartOfContest(dte).AddDays(0.5)
            Case "OH"
                enddte = StartOfContest(dte).AddDays(0.5)
            Case "OK"
                enddte = StartOfContest(dte).AddDays(1.25)
            Case "ON"
                enddte = StartOfContest(dte).AddDays(1)
            Case "PA"
                enddte = StartOfContest(dte).AddDays(1.25)
            Case "QC"
                enddte = StartOfContest(dte).AddDays(0.3333333333333333)
            Case "SC"
                enddte = StartOfContest(dte).AddDays(0.45763888888888893)
            Case "SD"
                enddte = StartOfContest(dte).AddDays(1)
            Case "TN"
                enddte = StartOfContest(dte).AddDays(0.4166666666666667)
            Case "TX"
                enddte = StartOfContest(dte).AddDays(1.25)
            Case "VA"
                enddte = StartOfContest(dte).AddDays(1.4166666666666667)
            Case "VT"
                enddte = StartOfContest(dte).AddDays(2)
            Case "WA"
                enddte = StartOfContest(dte).AddDays(1.3333333333333333)
            Case "WI"
                enddte = StartOfContest(dte).AddDays(0.2916666666666667)
            Case "WV"
                enddte = StartOfContest(dte).AddDays(0.4166666666666667)
            Case "7QP"
                enddte = StartOfContest(dte).AddDays(0.75)
            ' Any unlisted subtype, including an empty one, gets a two-day span. This is the same
            ' span as "VT", so the two cases give identical results.
            Case Else
                enddte = StartOfContest(dte).AddDays(2)
        End Select
        Return enddte
    End Function

    ''' <summary>
    ''' Only "CA" gets 15. Every other subtype, including unknown ones, gets 30.
    ''' </summary>
    Friend Overrides Function MinimumOffTime() As Int16
        Dim offmin As Int16
        Select Case api.SubType
            Case "CA"
                offmin = 15
            Case Else
                offmin = 30
        End Select
        Return offmin
    End Function
    ''' <summary>
    ''' Always False, whatever the subtype.
    ''' </summary>
    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function
#End Region
#Region "Abstract Functions"

#End Region

End Class
End Namespace
