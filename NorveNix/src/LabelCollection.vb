' Keeps a list of Labels and the host form's Controls in step: each add or remove changes both.
Option Strict On

Imports System.Windows.Forms

Public Class LabelCollection
    Inherits CollectionBase
    Private ReadOnly HostForm As Form
    Private num_boxes As Integer

    Public Function AddNewBox() As Label
        Dim c As New Label
        List.Add(c)
        HostForm.Controls.Add(c)
        ' The tag is set after adding, so the first label gets 1. Tags are never renumbered, so
        ' adding three labels, removing one, then adding another reuses tag 3.
        c.Tag = Me.Count
        num_boxes = num_boxes + 1
        Return (c)
    End Function
    Public Sub RemoveBox(ByVal Index As Integer)
        Dim old_box As Label = CType(List(Index), Label)
        List.RemoveAt(Index)
        HostForm.Controls.Remove(old_box)
        ' num_boxes follows Count through every add and remove.
        num_boxes = num_boxes - 1
    End Sub
    Public Sub New(ByVal host As Form)
        HostForm = host
        num_boxes = 0
    End Sub
    Default Public ReadOnly Property Item(ByVal Index As Integer) As Label
        Get
            Return CType(List(Index), Label)
        End Get
    End Property


End Class
