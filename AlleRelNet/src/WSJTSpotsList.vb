Imports System.Drawing
Imports System.Windows.Forms

Namespace AlleRel.Net
''' <summary>
''' The band list of the digital program of one radio: what it decodes, newest on top, calls
''' already worked in the dupe colour.
''' </summary>
Public Class WSJTSpotsList
    Inherits Form

    Private Const MaxRows As Integer = 300
    Private ReadOnly List As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}

    Public Sub New()
        ClientSize = New Size(430, 300)
        List.Columns.Add("UTC", 60)
        List.Columns.Add("dB", 40)
        List.Columns.Add("DF", 50)
        List.Columns.Add("Message", 260)
        Controls.Add(List)
    End Sub

    Public Sub Initialize(ByVal radioNr As Integer)
        Name = "WSJTBandDetails" & radioNr
        Text = "Digital band list - radio " & radioNr
        If AppStyles IsNot Nothing Then
            List.BackColor = AppStyles.GridMainColor
            List.ForeColor = AppStyles.GridForeColor
        End If
    End Sub

    Public Sub AddDecode(ByVal at As String, ByVal snr As Integer, ByVal df As UInteger, ByVal message As String)
        If IsDisposed OrElse Not IsHandleCreated Then Return
        BeginInvoke(Sub()
                        Dim item As New ListViewItem({at, CStr(snr), CStr(df), message})
                        Dim words() As String = message.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                        ' "CQ K1ABC FN42" or "W1XYZ K1ABC -12": the second word is the calling station.
                        If words.Length >= 2 AndAlso DBSupport.Calls IsNot Nothing AndAlso DBSupport.Calls.Contains(words(1)) AndAlso AppStyles IsNot Nothing Then
                            item.ForeColor = AppStyles.DupeColor
                        End If
                        List.Items.Insert(0, item)
                        While List.Items.Count > MaxRows
                            List.Items.RemoveAt(List.Items.Count - 1)
                        End While
                    End Sub)
    End Sub

End Class
End Namespace
