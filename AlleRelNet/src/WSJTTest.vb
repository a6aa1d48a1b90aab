Imports System.Drawing
Imports System.Windows.Forms

Namespace AlleRel.Net
''' <summary>The developer list of the messages the digital programs send (DevTools menu).</summary>
Public Class WSJTTest
    Inherits SingletonWinform

    Private ReadOnly Messages As New ListBox With {.Dock = DockStyle.Fill, .Font = New Font(FontFamily.GenericMonospace, 9.0!)}

    Public Sub New()
        Name = "WSJTTest"
        Text = "WSJT-X / JTDX UDP messages"
        ClientSize = New Size(560, 300)
        Controls.Add(Messages)
    End Sub

    Public Sub AddMessage(ByVal text As String)
        If IsDisposed OrElse Not IsHandleCreated Then Return
        BeginInvoke(Sub()
                        Messages.Items.Add(Format(Now, "HH:mm:ss ") & text)
                        Messages.TopIndex = Math.Max(0, Messages.Items.Count - 1)
                    End Sub)
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        If DigitalMMTYIo.WSJTwin Is Me Then DigitalMMTYIo.WSJTwin = Nothing
        MyBase.OnFormClosed(e)
    End Sub

End Class
End Namespace
