Imports System.Globalization
Imports System.Runtime.CompilerServices

Namespace AlleRel.Net
Module StringExtensions

    ''' <summary>
    ''' Reads a number written with a decimal point whatever the culture ("14.0255"), as ADIF and
    ''' the digital programs write them.
    ''' </summary>
    <Extension()>
    Public Function TryParseFromCultureIndependentString(ByVal s As String, ByRef value As Double) As Boolean
        Return Double.TryParse(Trim(s & ""), NumberStyles.Float, CultureInfo.InvariantCulture, value)
    End Function

End Module
End Namespace
