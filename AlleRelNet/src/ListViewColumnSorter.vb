Imports System.Collections
Imports System.Windows.Forms

Namespace AlleRel.Net
''' <summary>
''' Both cells must parse as integers, or else both as dates, before the typed comparison is used.
''' Otherwise the cells are compared as case-insensitive text, so "9" sorts before "10" only when
''' both parse.
''' </summary>
Public Class ListViewColumnSorter
    Implements IComparer

    ''' <summary>
    ''' Specifies the column to be sorted
    ''' </summary>
    Public Property ColumnIndex As Integer = 0

    ''' <summary>
    ''' Specifies the order in which to sort (i.e. 'Ascending').
    ''' </summary>
    Public Property SortingOrder As SortOrder = SortOrder.None

    Private ItemComparer As New CaseInsensitiveComparer()

    ''' <summary>
    ''' Comparer used to sort list items base on their column
    ''' </summary>
    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare

        Dim compareResult As Integer

        ' ColumnIndex must be less than each item's subitem count.
        Dim TextX As String = DirectCast(x, ListViewItem).SubItems(_ColumnIndex).Text
        Dim TextY As String = DirectCast(y, ListViewItem).SubItems(_ColumnIndex).Text

        ' Test if they are integers.
        Dim value1 As Integer
        Dim value2 As Integer
        If Integer.TryParse(TextX, value1) AndAlso Integer.TryParse(TextY, value2) Then
            compareResult = ItemComparer.Compare(value1, value2)

        Else
            ' Test if they are DateTime values.
            Dim date1 As Date
            Dim date2 As Date
            If Date.TryParse(TextX, date1) AndAlso Date.TryParse(TextY, date2) Then
                compareResult = ItemComparer.Compare(date1, date2)

            Else
                ' Compare them as strings.
                compareResult = ItemComparer.Compare(TextX, TextY)
            End If
        End If

        ' Return result of comparison
        If (_SortingOrder = SortOrder.Ascending) Then
            Return compareResult
        ElseIf (_SortingOrder = SortOrder.Descending) Then
            Return (-compareResult)
        Else
            ' SortOrder.None makes every pair equal.
            Return 0
        End If

    End Function

End Class
End Namespace

Namespace AlleRel.Net
''' <summary>
''' Comparison is ordinal: "10" sorts before "9", and "Z" before "a".
''' </summary>
Public Class ListViewComparer
    Implements IComparer


    ' Construct the comparer to use these columns.
    Public Sub New(ByVal column_number As Integer, ByVal secondarycolumn_number As Integer, ByVal sort_order As SortOrder, ByVal secondarysort_order As SortOrder)
        m_ColumnNumber = column_number
        m_SecondaryColumnNumber = secondarycolumn_number
        m_SortOrder = sort_order
        m_SecondarySortOrder = secondarysort_order
    End Sub

    ' The column number to sort.
    Private m_ColumnNumber, m_SecondaryColumnNumber As Integer

    ' The sort order.
    Private m_SortOrder, m_SecondarySortOrder As SortOrder

    ' Compare the items in the appropriate column
    ' for objects x and y.
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim item_x As ListViewItem.ListViewSubItemCollection

        item_x = CType(x, ListViewItem).SubItems
        Dim item_y As ListViewItem.ListViewSubItemCollection
        item_y = CType(y, ListViewItem).SubItems
        Dim result As Integer

        ' Compare the two items.
        If m_SortOrder = SortOrder.Ascending Then

            ' Any primary order other than Ascending, including None, sorts descending.
            result = String.CompareOrdinal(item_x(m_ColumnNumber).Text, item_y(m_ColumnNumber).Text)
            If result <> 0 Then
                ' The items are different.
                Return result
            Else
                ' The items match exactly. Try to resolve using the secondary column
                If m_ColumnNumber = m_SecondaryColumnNumber Then
                    ' When both columns are the same, a tie stays 0.
                    Return result
                Else
                    ' Compare the two items using the column.
                    If m_SecondarySortOrder = SortOrder.Ascending Then
                        ' The secondary column is only used to break an exact tie. Any secondary
                        ' order other than Ascending reverses it.
                        result = String.CompareOrdinal(item_x(m_SecondaryColumnNumber).Text, item_y(m_SecondaryColumnNumber).Text)
                    Else
                        result = String.CompareOrdinal(item_y(m_SecondaryColumnNumber).Text, item_x(m_SecondaryColumnNumber).Text)
                    End If

                    Return result
                End If
            End If

        Else
            ' Compare them in reverse order.
            result = String.CompareOrdinal(item_y(m_ColumnNumber).Text, item_x(m_ColumnNumber).Text)

            If result <> 0 Then
                ' The items are different.
                Return result
            Else
                ' The items match exactly. Try to resolve using the secondary column
                If m_ColumnNumber = m_SecondaryColumnNumber Then
                    Return result
                Else
                    ' Compare the two items using the column.
                    If m_SecondarySortOrder = SortOrder.Ascending Then
                        result = String.CompareOrdinal(item_x(m_SecondaryColumnNumber).Text, item_y(m_SecondaryColumnNumber).Text)
                    Else
                        result = String.CompareOrdinal(item_y(m_SecondaryColumnNumber).Text, item_x(m_SecondaryColumnNumber).Text)
                    End If

                    Return result
                End If
            End If
        End If
    End Function
End Class
End Namespace
