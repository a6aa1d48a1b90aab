Imports System.Data.SQLite

Namespace AlleRel.Net
''' <summary>
''' Reads and writes the Admin database's lookup table (AdminDb.LookupTable): rows of Type,
''' SubType, Abbreviation and Key numbered by AutoNR, which hold the function key macros, band
''' plans, blacklists, sections and the other lists the program keeps. Values are passed as
''' parameters; orderBy and columns are SQL text that the callers give (column names,
''' expressions such as "count(distinct key) as Cnt"), "" meaning no order and every column.
''' </summary>
Public Class LookUpTableDataAccessLayer

    Private ReadOnly db As DBInterface

    Public Sub New(ByVal database As DBInterface)
        db = database
    End Sub

    Private Function Query(ByVal where As String, ByVal orderBy As String, ByVal columns As String, ByVal ParamArray values() As Object) As SQLiteDataReader
        Dim sql As String = "Select " & If(Len(Trim(columns)) = 0, "*", columns) & " from lookup"
        If where.Length > 0 Then sql &= " where " & where
        If Len(Trim(orderBy)) > 0 Then sql &= " order by " & orderBy
        Return db.ExecuteQuery(sql, Parameters(values))
    End Function

    Private Shared Function Parameters(ByVal values() As Object) As List(Of SQLiteParameter)
        Dim p As New List(Of SQLiteParameter)
        For i As Integer = 0 To values.Length - 1
            p.Add(New SQLiteParameter("@p" & i, If(values(i), "")))
        Next
        Return p
    End Function

    Private Sub Execute(ByVal sql As String, ByVal ParamArray values() As Object)
        db.ExecuteNonQuery(sql, Parameters(values))
    End Sub

#Region "Select"
    ''' <summary>Every row of a type, or of the whole table when aType is "".</summary>
    Public Function [Select](ByVal aType As String, ByVal columns As String) As SQLiteDataReader
        If Len(aType) = 0 Then Return Query("", "", columns)
        Return Query("Type = @p0", "", columns, aType)
    End Function

    Public Function SelectByType(ByVal aType As String, Optional ByVal orderBy As String = "", Optional ByVal columns As String = "") As SQLiteDataReader
        Return Query("Type = @p0", orderBy, columns, aType)
    End Function

    Public Function SelectByTypeAndAbbreviation(ByVal aType As String, ByVal abbreviation As String, Optional ByVal orderBy As String = "", Optional ByVal columns As String = "") As SQLiteDataReader
        Return Query("Type = @p0 and Abbreviation = @p1", orderBy, columns, aType, abbreviation)
    End Function

    Public Function SelectByTypeAndSubType(ByVal aType As String, ByVal subType As String, Optional ByVal orderBy As String = "", Optional ByVal columns As String = "") As SQLiteDataReader
        Return Query("Type = @p0 and SubType = @p1", orderBy, columns, aType, subType)
    End Function

    Public Function SelectByTypeAndSubTypeAndAbbreviation(ByVal aType As String, ByVal subType As String, ByVal abbreviation As String, Optional ByVal orderBy As String = "", Optional ByVal columns As String = "") As SQLiteDataReader
        Return Query("Type = @p0 and SubType = @p1 and Abbreviation = @p2", orderBy, columns, aType, subType, abbreviation)
    End Function

    Public Function SelectByTypeAndSubTypeAndKey(ByVal aType As String, ByVal subType As String, ByVal key As String, Optional ByVal orderBy As String = "", Optional ByVal columns As String = "") As SQLiteDataReader
        Return Query("Type = @p0 and SubType = @p1 and Key = @p2", orderBy, columns, aType, subType, key)
    End Function

    ''' <summary>The macros of one set of function key buttons, in button order.</summary>
    Public Function GetReaderByMacroButtonName(ByVal buttonSetName As String) As SQLiteDataReader
        Return Query("Type = @p0", "AutoNR", "", buttonSetName)
    End Function
#End Region

#Region "Insert and delete"
    Public Sub InsertInto(ByVal aType As String, ByVal abbreviation As String, ByVal key As String, Optional ByVal subType As String = "")
        Execute("Insert into lookup (Type, Abbreviation, Key, SubType) Values (@p0, @p1, @p2, @p3)", aType, abbreviation, key, subType)
    End Sub

    Public Sub ReplaceInto(ByVal autoNr As Integer, ByVal aType As String, ByVal abbreviation As String, ByVal key As String, ByVal subType As String)
        Execute("Replace into lookup (AutoNR, Type, Abbreviation, Key, SubType) Values (@p0, @p1, @p2, @p3, @p4)", autoNr, aType, abbreviation, key, subType)
    End Sub

    Public Sub DeleteByType(ByVal aType As String)
        Execute("Delete from lookup where Type = @p0", aType)
    End Sub

    Public Sub DeleteByTypeAndAbbreviation(ByVal aType As String, ByVal abbreviation As String)
        Execute("Delete from lookup where Type = @p0 and Abbreviation = @p1", aType, abbreviation)
    End Sub

    Public Sub DeleteByTypeAndSubType(ByVal aType As String, ByVal subType As String)
        Execute("Delete from lookup where Type = @p0 and SubType = @p1", aType, subType)
    End Sub

    Public Sub DeleteByTypeAndSubTypeAndAbbreviation(ByVal aType As String, ByVal subType As String, ByVal abbreviation As String)
        Execute("Delete from lookup where Type = @p0 and SubType = @p1 and Abbreviation = @p2", aType, subType, abbreviation)
    End Sub
#End Region

End Class
End Namespace
