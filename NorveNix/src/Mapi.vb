Imports System.IO

''' <summary>
''' A mail with attachments, handed to the desktop's mail program for the user to finish and send
''' (xdg-email, which takes attachments; elsewhere a mailto: link, which can't carry them).
''' SendMailPopup returns as the mail interface did: 0 when the mail program opened, 2 when not.
''' </summary>
Public Class Mapi
    Private ReadOnly attachments As New List(Of String)
    Private ReadOnly recipientsCC As New List(Of String)

    Public Sub New(ByVal attachmentPath As String)
        AddAttachment(attachmentPath)
    End Sub

    Public Sub AddAttachment(ByVal path As String)
        attachments.Add(path)
    End Sub

    Public Sub AddRecipientCC(ByVal address As String)
        recipientsCC.Add(address)
    End Sub

    Public Function SendMailPopup(ByVal subject As String) As Integer
        Try
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                Dim args As New Text.StringBuilder("--utf8 --subject """ & subject & """")
                For Each address In recipientsCC
                    args.Append(" --cc """ & address & """")
                Next
                For Each path In attachments.Where(AddressOf File.Exists)
                    args.Append(" --attach """ & path & """")
                Next
                Using p As Process = Process.Start("xdg-email", args.ToString())
                    p.WaitForExit()
                    Return If(p.ExitCode = 0, 0, 2)
                End Using
            End If
            Process.Start("mailto:?subject=" & Uri.EscapeDataString(subject) & "&cc=" & Uri.EscapeDataString(String.Join(",", recipientsCC)))
            Return 0
        Catch ex As Exception When TypeOf ex Is ComponentModel.Win32Exception OrElse TypeOf ex Is InvalidOperationException
            Return 2
        End Try
    End Function
End Class
