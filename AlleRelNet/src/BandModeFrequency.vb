' Holds one frequency and mode pair, which is read from a data reader row or written as a new row
' of the BandModeFrequency table for a radio number.
Imports NorveNix

Namespace AlleRel.Net
    Class BandModeFrequency
        Function Band() As Double
            Return BandFor(Frequency)
        End Function
        Public Property Frequency As Double
        Public Property Mode As String
        Sub New()
            ' Assigning Nothing to a Double stores 0.
            Frequency = Nothing
            Mode = ""
        End Sub

        Sub FromRow(ByRef rdr As SQLite.SQLiteDataReader)
            Mode = CStr(rdr("Mode"))
            Frequency = CDbl(rdr("Frequency"))
        End Sub

        Sub ToRow(ByRef RadioNR As Int16)
            Dim sql2 As New Text.StringBuilder

            Try
                With sql2
                    .Append("Insert into BandModeFrequency  (RadioNr, Mode, Frequency) values (")
                    .Append(RadioNR & ",")
                    ' Single quotes in the mode are doubled so the text stays a valid SQL string
                    ' literal.
                    .Append("'" & Replace(Mode, "'", "''") & "',")
                    .Append(uNum(Me.Frequency) & ")")
                    AdminDb.ExecuteNonQuery(sql2.ToString)
                End With

            Catch ex As Exception
                HandleError(ex, "", "", "")
            End Try
        End Sub

        Friend Function Description() As String
            Return "BMF Band=" & Frequency & ", Mode = " & Mode

        End Function
    End Class
End Namespace
