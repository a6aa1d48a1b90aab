' Shuts down radio links by closing any TCP connection, then sending the radio's de-initialisation
' code if it is valid and closing the serial port.
Option Strict Off
Option Explicit On

Imports System.Runtime.Caching
Imports System.Data.SQLite


Namespace AlleRel.Net
Partial Public Class RadioInterface

    Public Sub ClosePort()

        If tcpRadio IsNot Nothing Then
            tcpRadio.Close()
        End If

        ' TypeName yields "Nothing" for a null reference, so this skips everything when no port
        ' object exists.
        If TypeName(Port) <> "Nothing" Then

            If IsRadioCode(RadioCodes.sDeInitRadio(RadioNr)) Then

                Output(RadioCodes.sDeInitRadio(RadioNr))

            End If

            If Port.CYRETECCommPort.PortOpen = True Then
                Port.CYRETECCommPort.PortOpen = False
            End If

        End If

    End Sub

End Class

End Namespace
