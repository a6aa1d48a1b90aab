Imports System.IO

''' <summary>
''' Reads and writes one INI file ([section] lines, then key=value lines). Section and key names
''' ignore case. Each call reads the file again, so changes by other programs are seen; a write
''' replaces the key's line in place or adds it at the end of its section.
''' </summary>
Public Class IniFileAccessor
    Private ReadOnly _filePath As String

    ''' <param name="createIfMissing">True creates an empty file when there is none.</param>
    Public Sub New(ByVal filePath As String, ByVal createIfMissing As Boolean)
        _filePath = filePath
        If createIfMissing Then EnsureFileExists(filePath)
    End Sub

    Public Shared Sub EnsureFileExists(ByVal filePath As String)
        If Not File.Exists(filePath) Then
            File.Create(filePath).Dispose()
        End If
    End Sub

    ''' <summary>
    ''' The trimmed value, or defaultValue when the file, the section or the key is missing.
    ''' </summary>
    Public Function GetValue(ByVal key As String, ByVal section As String, Optional ByVal defaultValue As String = "") As String
        SyncLock Me
            Dim lines As List(Of String) = ReadLines()
            Dim index As Integer = FindKey(lines, key, section, Nothing)
            If index < 0 Then Return defaultValue
            Return lines(index).Substring(lines(index).IndexOf("="c) + 1).Trim()
        End SyncLock
    End Function

    Public Sub SetValue(ByVal key As String, ByVal section As String, ByVal value As String)
        SyncLock Me
            Dim lines As List(Of String) = ReadLines()
            Dim sectionEnd As Integer
            Dim index As Integer = FindKey(lines, key, section, sectionEnd)
            If index >= 0 Then
                lines(index) = key & "=" & value
            ElseIf sectionEnd >= 0 Then
                lines.Insert(sectionEnd, key & "=" & value)
            Else
                lines.Add("[" & section & "]")
                lines.Add(key & "=" & value)
            End If
            File.WriteAllLines(_filePath, lines)
        End SyncLock
    End Sub

    Public Sub SaveValue(ByVal key As String, ByVal section As String, ByVal value As String)
        SetValue(key, section, value)
    End Sub

    ''' <summary>Removes every [section] block of that name with its lines, up to the next section.</summary>
    Public Sub RemoveSection(ByVal section As String)
        SyncLock Me
            Dim lines As List(Of String) = ReadLines()
            Dim kept As New List(Of String)
            Dim inSection As Boolean = False
            For Each l As String In lines
                Dim line As String = l.Trim()
                If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                    inSection = String.Equals(line.Substring(1, line.Length - 2).Trim(), section, StringComparison.OrdinalIgnoreCase)
                End If
                If Not inSection Then kept.Add(l)
            Next
            If kept.Count <> lines.Count Then File.WriteAllLines(_filePath, kept)
        End SyncLock
    End Sub

    Private Function ReadLines() As List(Of String)
        If Not File.Exists(_filePath) Then Return New List(Of String)
        Return File.ReadAllLines(_filePath).ToList()
    End Function

    ''' <summary>
    ''' The line index of the key in the section, or -1. sectionEnd is where a new key of the
    ''' section goes (after its last non-blank line), or -1 when the section is missing.
    ''' </summary>
    Private Shared Function FindKey(ByVal lines As List(Of String), ByVal key As String, ByVal section As String, ByRef sectionEnd As Integer) As Integer
        Dim inSection As Boolean = False
        sectionEnd = -1
        For i As Integer = 0 To lines.Count - 1
            Dim line As String = lines(i).Trim()
            If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                inSection = String.Equals(line.Substring(1, line.Length - 2).Trim(), section, StringComparison.OrdinalIgnoreCase)
                If inSection Then sectionEnd = i + 1
            ElseIf inSection AndAlso line.Length > 0 Then
                sectionEnd = i + 1
                Dim eq As Integer = line.IndexOf("="c)
                If eq > 0 AndAlso Not line.StartsWith(";") AndAlso String.Equals(line.Substring(0, eq).Trim(), key, StringComparison.OrdinalIgnoreCase) Then
                    Return i
                End If
            End If
        Next
        Return -1
    End Function
End Class
