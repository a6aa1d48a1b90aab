' Packs a frequency into a five-byte array: four bytes of binary-coded decimal digit pairs, then
' one byte supplied by the caller.
Namespace AlleRel.Net

    Partial Public Class RadioInterface
        Private Function FreqToByteArray(ByRef Freq As Double, ByRef LastByte As Byte, Optional ByVal Reverse As Boolean = False) As Byte()
            Dim bytarr As Byte() = {}
            Dim tmpstr As String
            Dim tmparr(4) As Object

            ' Starts as five zero bytes, so a frequency below 0.1 returns all zeros.
            bytarr = New Byte(4) {}

            If Not Freq < 0.1 Then
                tmpstr = Format(Freq * 1000, "0")
                ' Pads or trims the value to nine digits; for example, 145.5 gives "000145500".
                tmpstr = (Right("000000000" & tmpstr, 9))

                ' Each byte holds two decimal digits, with the first digit in the upper nibble;
                ' "000145500" gives 00 01 45 50, or 50 45 01 00 when reversed.
                If Reverse = True Then
                    tmparr(3) = (CByte(Mid(tmpstr, 1, 1)) << 4 Or CByte(Mid(tmpstr, 2, 1)))
                    tmparr(2) = (CByte(Mid(tmpstr, 3, 1)) << 4 Or CByte(Mid(tmpstr, 4, 1)))
                    tmparr(1) = (CByte(Mid(tmpstr, 5, 1)) << 4 Or CByte(Mid(tmpstr, 6, 1)))
                    tmparr(0) = (CByte(Mid(tmpstr, 7, 1)) << 4 Or CByte(Mid(tmpstr, 8, 1)))
                Else
                    tmparr(0) = (CByte(Mid(tmpstr, 1, 1)) << 4 Or CByte(Mid(tmpstr, 2, 1)))
                    tmparr(1) = (CByte(Mid(tmpstr, 3, 1)) << 4 Or CByte(Mid(tmpstr, 4, 1)))
                    tmparr(2) = (CByte(Mid(tmpstr, 5, 1)) << 4 Or CByte(Mid(tmpstr, 6, 1)))
                    tmparr(3) = (CByte(Mid(tmpstr, 7, 1)) << 4 Or CByte(Mid(tmpstr, 8, 1)))
                End If

                ' The fifth byte is passed through unchanged after the four digit bytes.
                tmparr(4) = LastByte
                tmparr.CopyTo(bytarr, 0)
            End If

            Return bytarr
        End Function

    End Class

End Namespace
