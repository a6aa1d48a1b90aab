' Gives each rotor description a slot number from 0 to 20 and tracks its holders, storing both in
' one "index:count" string per description. Add hands out the lowest free slot or reuses the one
' already held. Remove frees a slot only when its last holder goes, and GetIndex looks up a slot.
Namespace AlleRel.Net
Public Class RotorFormManager
    Private mColRotorForms As Dictionary(Of String, String)

    Public Sub New()
        'index, reference count
        mColRotorForms = New Dictionary(Of String, String)

    End Sub

    Public Function Add(ByRef rotordesc As String) As Int16
        If Not mColRotorForms.ContainsKey(rotordesc) Then
            Dim index As Int16, istring As String
            index = Unusedindex()
            If index = -1 Then Return -1
            istring = index & ":1"
            mColRotorForms.Add(rotordesc, istring)
            Add = index
        Else
            Dim istring As String = GetIndex(rotordesc)
            Dim i() As String = Split(istring, ":")
            ' The count is set to 2 rather than incremented, so a third Add still leaves 2, and
            ' two Removes free the slot.
            istring = i(0) & ":2"
            mColRotorForms.Item(rotordesc) = istring
            Return CShort(i(0))
        End If
    End Function

    Public Function Remove(ByRef rotordesc As String) As Int16
        Dim istring As String
        Remove = -1
        If rotordesc <> "" Then
            If mColRotorForms.ContainsKey(rotordesc) Then
                istring = mColRotorForms.Item(rotordesc)
                Dim i() As String = Split(istring, ":")
                ' With one holder, the entry is dropped and its index returned. Otherwise the
                ' count falls to 1 and -1 comes back, as it also does for an empty or unknown
                ' description.
                If i(1) = "1" Then
                    mColRotorForms.Remove(rotordesc)
                    Remove = CShort(i(0))
                Else
                    istring = i(0) & ":1"
                    mColRotorForms.Item(rotordesc) = istring
                End If
            End If
        End If

    End Function

    Public Function Unusedindex() As Int16
        Dim index(20) As Boolean, i As Int16
        For i = 0 To 20
            index(i) = False
        Next

        For Each r As KeyValuePair(Of String, String) In mColRotorForms
            Dim istring As String
            istring = r.Value
            Dim j() As String = Split(istring, ":")
            ' Val reads the number before the colon, so "3:1" marks slot 3 as taken.
            index(Val(j(0))) = True
        Next

        For i = 0 To 20
            If Not index(i) Then
                Unusedindex = i
                Exit Function
            End If
        Next

        Return -1

    End Function

    Public Function GetIndex(ByRef rotordesc As String) As Int16
        GetIndex = -1
        If mColRotorForms.ContainsKey(rotordesc) Then
            GetIndex = Val(Split(mColRotorForms.Item(rotordesc), ":")(0))
        End If
    End Function

End Class
End Namespace
