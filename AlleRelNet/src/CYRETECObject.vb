' Base class that gives derived objects text descriptions built on a StringBuilder. Each plain
' method creates a builder, passes it to the matching On method, and then returns the text or
' shows it in a MsgBox. Derived classes override the On methods to append their own text, and
' FullDescriptionOn falls back to DescriptionOn by default. ObjectPropertiesOn uses reflection to
' list the values of public readable string properties.
Imports System.Text

Namespace AlleRel.Net

    Public MustInherit Class CYRETECObject

        Public Overridable Function Description() As String
            Dim aStream As StringBuilder = New StringBuilder
            aStream = DescriptionOn(aStream)
            Return aStream.ToString()
        End Function


        Public Overridable Sub DescriptionBox()
            Dim aStream As StringBuilder = New StringBuilder
            aStream = DescriptionOn(aStream)
            MsgBox(aStream.ToString(), MsgBoxStyle.Information, ToString() & " - Description")
        End Sub

        ''' <summary>
        ''' The default text is the object's ToString. Callers keep the builder this returns, so an
        ''' override should append to aStream and return it.
        ''' </summary>
        Public Overridable Function DescriptionOn(ByVal aStream As StringBuilder) As StringBuilder
            aStream.Append(ToString())
            Return aStream
        End Function

        Public Overridable Function FullDescription() As String
            Dim aStream As StringBuilder = New StringBuilder
            aStream = FullDescriptionOn(aStream)
            Return aStream.ToString()
        End Function

        Public Overridable Sub FullDescriptionBox()
            Dim aStream As StringBuilder = New StringBuilder
            aStream = FullDescriptionOn(aStream)
            MsgBox(aStream.ToString(), MsgBoxStyle.Information, ToString() & " - FullDescription")
        End Sub

        ''' <summary>
        ''' Ignores the value DescriptionOn returns and relies on it appending to aStream in place.
        ''' </summary>
        Public Overridable Function FullDescriptionOn(ByVal aStream As StringBuilder) As StringBuilder
            DescriptionOn(aStream)
            Return aStream

        End Function

        Public Overridable Function ObjectProperties() As String
            Dim aStream As StringBuilder = New StringBuilder
            aStream = ObjectPropertiesOn(aStream)
            Return aStream.ToString()
        End Function

        Public Overridable Sub ObjectPropertiesBox()
            Dim aStream As StringBuilder = New StringBuilder
            aStream = ObjectPropertiesOn(aStream)
            MsgBox(aStream.ToString(), MsgBoxStyle.Information, ("Object Properties"))
        End Sub

        ''' <summary>
        ''' Appends one "Name - value" line, ended by CRLF, for each public readable String property
        ''' whose value is not Nothing; the builder is left unchanged when no property matches.
        ''' </summary>
        Public Overridable Function ObjectPropertiesOn(ByVal aStream As StringBuilder) As StringBuilder

            Dim t As Type = Me.GetType()
            Dim sProps As System.Reflection.PropertyInfo()
            sProps = t.GetProperties()
            For Each sProp As System.Reflection.PropertyInfo In sProps
                If sProp.CanRead Then
                    Dim stPropType As String = sProp.PropertyType.ToString
                    If stPropType = "System.String" Then
                        ' PropertyInfo.ToString begins with the property type's full name, as in
                        ' "System.String Name", so InStr returns 1 for String properties.
                        If InStr(sProp.ToString, "System") = 1 Then
                            ' Skipping Nothing avoids calling ToString on a null value. The getter
                            ' runs twice, once for this test and once for the append.
                            If Not IsNothing(sProp.GetValue(Me, Nothing)) Then
                                aStream.Append(sProp.Name & " - " & sProp.GetValue(Me, Nothing).ToString)
                                aStream.Append(vbCrLf)
                            End If
                        End If
                    End If
                End If
            Next
            Return aStream

        End Function


    End Class
End Namespace
