Namespace AlleRel.Net
''' <summary>
''' Carries a font change of the entry window over to the sked windows: every open SkedNotify
''' takes the entry window's font. Made once per layout change and run on the forms' UI thread.
''' </summary>
Public Class SkedFontsChange

    Private ReadOnly Source As Form

    Public Sub New(ByVal entryWindow As Form)
        Source = entryWindow
    End Sub

    Public Sub ApplySkedFontChanges()
        Try
            If Source Is Nothing OrElse Source.IsDisposed Then Exit Sub
            For Each f As Form In Application.OpenForms.OfType(Of SkedNotify)().ToList()
                If Not f.IsDisposed AndAlso Not f.Font.Equals(Source.Font) Then f.Font = Source.Font
            Next
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
End Class
End Namespace
