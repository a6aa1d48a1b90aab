' Holds buttons that are either created here, which go onto the host form and get a numbered Tag,
' or passed in ready-made, which are only listed and left as they are. RemoveBox takes a button
' out of both the list and the form.
Option Strict On
Imports System.Collections
Imports System
Imports System.Windows.Forms

Public Class CommandButtonCollection
    Inherits CollectionBase

    Private ReadOnly HostForm As Form
    Private num_boxes As Integer

    Default Public ReadOnly Property Item(ByVal Index As Int32) As Button
        Get
            Return (CType(List(Index), Button))
        End Get
    End Property

    Function col() As Array
        Dim boxes As New List(Of Control)
        For Each box In MyBase.List
            boxes.Add(CType(box, Control))
        Next
        Return boxes.ToArray()
    End Function

    Public Function AddNewBox() As Button
        Dim NewBox As New Button
        List.Add(NewBox)
        HostForm.Controls.Add(NewBox)
        ' Count already includes the new button, so tags start at 1. Tags are set only here and
        ' never renumbered, so after a removal a tag may no longer match the button's position.
        NewBox.Tag = Count
        num_boxes += 1
        Return NewBox
    End Function

    Public Function AddExistingBox(AButton As Button) As Button
        List.Add(AButton)
        num_boxes += 1
        Return AButton
    End Function

    Public Sub RemoveBox(ByVal Index As Int32)
        Dim box As Button = Item(Index)
        List.RemoveAt(Index)
        ' Removes this same button from the form's controls, wherever it sits there.
        HostForm.Controls.Remove(box)
        num_boxes -= 1
    End Sub

    Public Sub New(host As Form)
        MyBase.New()
        HostForm = host
        num_boxes = 0
    End Sub

End Class
