Imports System.Data.SQLite

Namespace AlleRel.Net
    Partial Public Class DXLogDatabase

        ''' <summary>
        ''' True while the file still lacks something ModifyLegacySchemaOneLastTime adds: the
        ''' Station table or the NetBiosName and IsOriginal columns of DXLog, or while it still
        ''' holds the DXSATELLIT(E) contest rows that it deletes.
        ''' </summary>
        Private ReadOnly Property LegacySchemaOneLastTimeModificationIsNeeded As Boolean
            Get
                Try
                    Using conn As New SQLiteConnection("Data Source=" & DBFileDetails.FilePath & ";Read Only=True", True)
                        conn.Open()
                        Using cmd As New SQLiteCommand("Select count(*) from sqlite_master where type='table' and name='Station'", conn)
                            If CInt(cmd.ExecuteScalar()) = 0 Then Return True
                        End Using
                        Dim columns As New List(Of String)
                        Using cmd As New SQLiteCommand("Pragma table_info('DXLog')", conn)
                            Using reader As SQLiteDataReader = cmd.ExecuteReader()
                                While reader.Read()
                                    columns.Add(CStr(reader.Item(1)))
                                End While
                            End Using
                        End Using
                        If Not columns.Contains("NetBiosName") OrElse Not columns.Contains("IsOriginal") Then Return True
                        Using cmd As New SQLiteCommand("Select count(*) from contest where name in ('DXSATELLIT', 'DXSATELLITE')", conn)
                            Return CInt(cmd.ExecuteScalar()) > 0
                        End Using
                    End Using
                Catch ex As SQLiteException
                    ' A table the checks read is missing, so the old schema still needs the fixes.
                    Return True
                End Try
            End Get
        End Property

    End Class
End Namespace
