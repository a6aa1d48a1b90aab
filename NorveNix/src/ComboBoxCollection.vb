' Creates combo boxes, adds each to both this list and the host form's controls, and numbers each
' through its Tag.
Option Strict On
Imports System.Collections
Imports System
Imports System.Windows.Forms

Public Class ComboBoxCollection
    Inherits CollectionBase

    Private ReadOnly HostForm As Form
    Private num_boxes As Integer

    Default Public ReadOnly Property Item(ByVal Index As Int32) As ComboBox
        Get
            Return (CType(List(Index), ComboBox))
        End Get
    End Property

    Public Function AddNewBox() As ComboBox
        Dim NewBox As New ComboBox
        List.Add(NewBox)
        HostForm.Controls.Add(NewBox)
        ' Count already includes the new box, so tags start at 1: the first box gets Tag 1, the
        ' second Tag 2.
        NewBox.Tag = Count
        num_boxes += 1
        Return NewBox
    End Function

    Public Sub New(host As Form)
        MyBase.New()
        HostForm = host
        num_boxes = 0
    End Sub

End Class
