' Computes a start moment from a given date by stepping back to the Saturday or Sunday of that
' week and adding a fixed time of day picked by the code in api.SubType. Every branch uses the
' same arithmetic on OLE Automation day numbers: drop the time of day, step back to the anchor
' weekday on or before the date, then add a fraction of a day for the clock time. Codes not listed
' fall back to Saturday at midnight.
Namespace AlleRel.Net
Partial Class CQSOpartyNr
  Inherits IContest

  ''' <summary>
  ''' dte is only read and never assigned, so passing it ByRef leaves the caller's variable
  ''' unchanged. The result depends only on the calendar day of dte, not its time. Any moment in the
  ''' same Saturday-to-Friday week therefore gives the same result for Saturday-anchored codes.
  ''' </summary>
  Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
    ' Codes must match one of the listed strings. Any other value takes the Case Else branch
    ' instead of raising an error.
    Select Case api.SubType
      Case "AC"
        ' Format followed by CDate gives dte at midnight, and ToOADate turns it into a day count
        ' so that whole days and fractions can be added. Weekday with vbSunday numbers Sunday 1
        ' through Saturday 7, so subtracting it and adding 1 lands on the Sunday on or before dte.
        ' Example: a Wednesday gives 4 and moves back 3 days to Sunday, and 14/24 makes it Sunday
        ' 14:00.
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSunday) + 1 + (14 / 24))
      Case "AL"
        ' With vbSaturday, Saturday is 1 and Friday is 7, so the same step lands on the Saturday
        ' on or before dte. Example: a Wednesday gives 5 and moves back 4 days, while a Saturday
        ' gives 1 and stays put. 15/24 then adds 15:00.
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (15 / 24))
      Case "AR"
        ' 14/24 cannot be held exactly as a Double, but DateTime.FromOADate rounds to the nearest
        ' millisecond, so the result is exactly 14:00:00.
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (14 / 24))
      Case "AZ"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (16 / 24))
      Case "BC"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (16 / 24))
      Case "CA"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (16 / 24))
      Case "CO"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (14 / 24))
      Case "CP"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (17 / 24))
      Case "CT"
        ' With no fraction added, the result is midnight at the start of that Saturday.
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1)
      Case "DE"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (17 / 24))
      Case "FL"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (16 / 24))
      Case "GA"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (18 / 24))
      Case "HI"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (16 / 24))
      Case "IA"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (14 / 24))
      Case "ID"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (19 / 24))
      Case "IL"
        ' Like the AC, NC, TN and WI branches, this one anchors on Sunday through vbSunday rather
        ' than on Saturday, here at 17:00.
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSunday) + 1 + (17 / 24))
      Case "IN"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (15 / 24))
      Case "KS"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (14 / 24))
      Case "KY"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (13 / 24))
      Case "LA"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (15 / 24))
      Case "MARAC"
        ' 1/1440 is one minute of a day, so the start is Saturday at 00:01 rather than exactly
        ' midnight.
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (1 / 1440))
      Case "MCC"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (12 / 24))
      Case "MD"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (14 / 24))
      Case "ME"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1)
      Case "MI"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (16 / 24))
      Case "MN"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (14 / 24))
      Case "MO"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (14 / 24))
      Case "MS"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (14 / 24))
      Case "MT"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1)
      Case "NC"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSunday) + 1 + (15 / 24))
      Case "ND"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (18 / 24))
      Case "NE"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (13 / 24))
      Case "NEWE"
        ' 20/24 gives Saturday 20:00, the latest hour among the branches.
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (20 / 24))
      Case "NH"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (16 / 24))
      Case "NJ"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (14 / 24))
      Case "NM"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (14 / 24))
      Case "NV"
        ' 3/24 puts the start at Saturday 03:00, much earlier than most other branches.
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (3 / 24))
      Case "NY"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (14 / 24))
      Case "OH"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (16 / 24))
      Case "OK"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (13 / 24))
      Case "ON"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (18 / 24))
      Case "PA"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (16 / 24))
      Case "QC"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (12 / 24))
      Case "SC"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (15 / 24))
      Case "SD"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (18 / 24))
      Case "TN"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSunday) + 1 + (17 / 24))
      Case "TX"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (14 / 24))
      Case "VA"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (14 / 24))
      Case "VT"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1)
      Case "WA"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (16 / 24))
      Case "WI"
        ' A Sunday anchor with 18/24 gives Sunday 18:00. For a Saturday input, Weekday returns 7
        ' and the date moves back 6 days to the previous Sunday.
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSunday) + 1 + (18 / 24))
      Case "WV"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (16 / 24))
      Case "7QP"
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (13 / 24))
      Case Else
        ' Any unlisted code gets Saturday midnight, the same result as the CT, ME, MT and VT
        ' branches.
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1)
    End Select

  End Function

End Class
End Namespace
