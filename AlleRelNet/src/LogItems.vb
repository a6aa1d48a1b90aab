' Keeps the ordered list of LogItem columns in a VB Collection: Add creates and appends an item,
' the default Item property and Remove reach items through the collection, and Contains checks
' whether a database column name is present.
Option Strict Off
Option Explicit On
Namespace AlleRel.Net
Class LogItems
    Implements IEnumerable

    Private mCol As Collection

    Function Add(ByRef ItemName As LogItem.LogItemNameType, ByRef ItemWidth As Short) As LogItem

        Dim objNewMember As LogItem
        objNewMember = New LogItem()

        objNewMember.ItemName = ItemName
        objNewMember.ItemWidth = ItemWidth
        ' No key is given, so items are reached by their 1-based position in the order they were
        ' added.
        mCol.Add(objNewMember)


        Add = objNewMember
        objNewMember = Nothing


    End Function

    Default ReadOnly Property Item(ByVal vntIndexKey As Object) As LogItem
        Get

            Item = CType(mCol.Item(vntIndexKey), LogItem)
        End Get
    End Property

    ReadOnly Property count() As Integer
        Get

            count = mCol.Count()
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator

        GetEnumerator = mCol.GetEnumerator

    End Function

    Sub Remove(ByRef vntIndexKey As Object)

        mCol.Remove(vntIndexKey)
    End Sub

    Private Sub Class_Initialize_Renamed()

        mCol = New Collection

    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()

        mCol = Nothing

    End Sub
    Protected Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub
    Friend Function Contains(ByVal aString As String) As Boolean

        For Each thisItem As LogItem In mCol

            ' Compares the column text, not the enum name: "Sect" finds a Section item, but
            ' "Section" does not.
            If thisItem.ItemNameText = aString Then
                Return True
            End If
        Next

        Return False
    End Function
End Class
End Namespace
