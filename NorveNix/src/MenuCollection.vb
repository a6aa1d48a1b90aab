' Holds menu items that are either created here or passed in, without attaching any of them to a
' menu or form, so the caller must place them. NumItems tracks adds minus removals.
Option Strict On
Imports System.Collections
Imports System
Imports System.Windows.Forms

Public Class MenuCollection
    Inherits CollectionBase

    Private ReadOnly HostForm As Form
    Private num_items As Integer

    Default Public ReadOnly Property Item(ByVal Index As Int32) As ToolStripMenuItem
        Get
            Return (CType(List(Index), ToolStripMenuItem))
        End Get
    End Property

    Function col() As Array
        Dim boxes As New List(Of ToolStripMenuItem)
        For Each box In MyBase.List
            boxes.Add(CType(box, ToolStripMenuItem))
        Next
        Return boxes.ToArray()
    End Function

    Public Function AddNewMenuItem() As ToolStripMenuItem
        Dim NewItem As New ToolStripMenuItem
        List.Add(NewItem)
        ' Count already includes the new item, so the first item gets Tag 1. Removals do not
        ' renumber tags.
        NewItem.Tag = Count
        num_items += 1
        Return NewItem
    End Function

    Public Function AddExistingMenuItem(AItem As ToolStripMenuItem) As ToolStripMenuItem
        List.Add(AItem)
        num_items += 1
        Return AItem
    End Function

    Public Sub RemoveBox(ByVal Index As Int32)
        ' An out-of-range index throws here, before the counter changes, so NumItems stays in step
        ' with Count.
        List.RemoveAt(Index)
        num_items -= 1
    End Sub

    Public Sub New(host As Form)
        MyBase.New()
        HostForm = host
        num_items = 0
    End Sub

    Public Function NumItems() As Integer
        Return num_items
    End Function

End Class
