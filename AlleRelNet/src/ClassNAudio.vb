' Converts between linear ratios and decibels with a natural log or exponential scaled by
' reciprocal constants; NAudioSupport is empty.
Namespace AlleRel.Net
    Public Class NAudioSupport
    End Class
End Namespace

Namespace AlleRel.Net.NAudio.Utils
    Public Class Decibels
        Private Const LOG_2_DB As Double = 8.68588963806504
        Private Const DB_2_LOG As Double = 0.115129254649702

        Public Shared Function LinearToDecibels(lin As Double) As Double
            ' For lin = 10: ln 10 × 8.686 ≈ 20 dB; zero gives negative infinity and a negative
            ' input gives NaN.
            Return Math.Log(lin) * LOG_2_DB
        End Function

        Public Shared Function DecibelsToLinear(dB As Double) As Double
            Return Math.Exp(dB * DB_2_LOG)
        End Function
    End Class
End Namespace
