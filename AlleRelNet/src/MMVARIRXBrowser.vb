Namespace AlleRel.Net
''' <summary>
''' The MMVARI multi-channel receive browser of a PSK engine ("MMVARI Multi-RX Browser-N", N the
''' digital interface): one row per side channel (1 to the channel count of the settings), with
''' the channel's frequency (set by the engine), the last call decoded there and the decoded text.
''' The engine hands each channel's characters to RecieveDatafromMMVARI; they are printed and
''' searched for calls as in the other receive windows (DigitalProcessing, host name myName).
''' </summary>
Public Class MMVARIRXBrowser
    Inherits CYRETECBaseForm

    Public MyInterfaceNumber As Integer
    Public myName As String = ""
    Public ChannelFrequency(24) As RichTextBox
    Public CallSign(24) As Label
    Public rtfRX(24) As RichTextBox
    Private Hostform As Object
    Private oDigi As DigitalProcessing
    Private ReadOnly Rows As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 3, .AutoScroll = True}

    Public Sub New()
        Name = "MMVARIRXBrowser"
        ClientSize = New Size(560, 300)
        Rows.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 80))
        Rows.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 80))
        Rows.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
        Controls.Add(Rows)
    End Sub

    ''' <summary>
    ''' Ties the browser to its engine (interface nr, host name "frmMultiRXBrowser" &amp; nr) and
    ''' makes a row for each channel; the title names the interface, as the engine looks for it.
    ''' </summary>
    Public Sub InitializeHostForm(ByVal aHostForm As Object, ByVal nr As Integer, ByVal aName As String)
        Hostform = aHostForm
        MyInterfaceNumber = nr
        myName = aName
        Text = "MMVARI Multi-RX Browser-" & nr
        Dim channels As Integer = Math.Max(1, Math.Min(24, CInt(Val(GetCYRETECSetting("PSKMultiRXNumofChannels", 10)))))
        Rows.SuspendLayout()
        Rows.Controls.Clear()
        Rows.RowCount = channels
        For i As Integer = 1 To channels
            ChannelFrequency(i) = New RichTextBox With {.Dock = DockStyle.Fill, .ReadOnly = True, .Multiline = False, .ScrollBars = RichTextBoxScrollBars.None, .BorderStyle = BorderStyle.None}
            CallSign(i) = New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft}
            rtfRX(i) = New RichTextBox With {.Dock = DockStyle.Fill, .ReadOnly = True, .ScrollBars = RichTextBoxScrollBars.None, .BorderStyle = BorderStyle.None, .Tag = CStr(i)}
            Rows.RowStyles.Add(New RowStyle(SizeType.Absolute, 22))
            Rows.Controls.Add(ChannelFrequency(i), 0, i - 1)
            Rows.Controls.Add(CallSign(i), 1, i - 1)
            Rows.Controls.Add(rtfRX(i), 2, i - 1)
        Next
        Rows.ResumeLayout()
        RestoreFormPosition(Me, " " & nr)
        RestoreFormSize(Me, " " & nr)
        oDigi = New DigitalProcessing
        oDigi.InitHostForm(Me, nr, 0, "")
    End Sub

    ''' <summary>Decoded characters of channel nIndex, printed and checked for calls.</summary>
    Public Sub RecieveDatafromMMVARI(ByVal strChar As String, ByVal nIndex As Integer)
        If IsDisposed OrElse oDigi Is Nothing OrElse nIndex < 1 OrElse nIndex > 24 OrElse rtfRX(nIndex) Is Nothing Then Exit Sub
        InvokeIfRequired(Me, Sub() oDigi.RxComData(strChar, nIndex))
    End Sub

    ''' <summary>Marks the row of a channel (IsOn) and unmarks the others; channel 0 unmarks all.</summary>
    Public Sub HighlightChannelNumber(ByVal Channel As Integer, ByVal IsOn As Boolean)
        For i As Integer = 1 To 24
            If rtfRX(i) Is Nothing Then Continue For
            Dim c As Color = If(IsOn AndAlso i = Channel, SystemColors.Highlight, SystemColors.Window)
            ChannelFrequency(i).BackColor = c
            CallSign(i).BackColor = c
            rtfRX(i).BackColor = c
        Next
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        SaveFormPosition(Me, " " & MyInterfaceNumber)
        SaveFormSize(Me, " " & MyInterfaceNumber)
        MyBase.OnFormClosed(e)
    End Sub

End Class
End Namespace
