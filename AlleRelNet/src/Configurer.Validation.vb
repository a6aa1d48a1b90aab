' Checks the configuration form's values before they are accepted and returns True only when all
' of them pass. Port-manager checks run first, then a single If/ElseIf chain tests one field per
' branch in a fixed order. The first failing branch shows one message box and leaves the result
' False, so only the earliest problem is reported. Message and title text come from the form's
' default member, indexed by key.
Option Strict Off
Option Explicit On

Namespace AlleRel.Net
Partial Friend Class Configurer
    Inherits System.Windows.Forms.Form

    Public Function ValidateConfigControls(ByRef portmgr As CYRETECPortManager) As Boolean
        Dim ValidateConfigControlsRet As Boolean = False
        ' A Nothing manager skips the port checks. AndAlso runs the CW/other-port check only after
        ' the duplicate-radio check passes. If either fails, no message is shown here and False is
        ' returned.
        If portmgr Is Nothing OrElse (portmgr.CheckForDuplicateRadioNr() AndAlso portmgr.CheckForValidCW_OtherPort()) Then
            ' Val reads only the leading number and gives 0 for empty or non-numeric text. So ""
            ' fails as 0 < 30, while "45abc" passes as 45.
            If Val(CWWeightText.Text) < 30 Or Val(CWWeightText.Text) > 70 Then
                MsgBox("CW Weight is not between 30 and 70", MsgBoxStyle.Critical, Me("CONFIGERR"))
            ElseIf Rtty1TuType.Text <> "None" AndAlso Rtty1TuType.Text <> "Soundcard" AndAlso Rtty1TuType.Text <> "Winkey" AndAlso Rtty1BaudRate.Text = "" Then
                MsgBox(Me("SELBAUD1"), MsgBoxStyle.Critical, Me("CONFIGERR"))
            ElseIf Rtty1TuType.Text <> "None" AndAlso Rtty1TuType.Text <> "Soundcard" AndAlso Rtty1TuType.Text <> "Winkey" AndAlso Rtty1Parity.Text = "" Then
                MsgBox(Me("SELPARITY1"), MsgBoxStyle.Critical, Me("CONFIGERR"))
            ElseIf Rtty1TuType.Text <> "None" AndAlso Rtty1TuType.Text <> "Soundcard" AndAlso Rtty1TuType.Text <> "Winkey" AndAlso Rtty1DataBits.Text = "" Then
                MsgBox(Me("SELDATA1"), MsgBoxStyle.Critical, Me("CONFIGERR"))
            ElseIf Rtty1TuType.Text <> "None" AndAlso Rtty1TuType.Text <> "Soundcard" AndAlso Rtty1TuType.Text <> "Winkey" AndAlso Rtty1StopBits.Text = "" Then
                MsgBox(Me("SELSTOP1"), MsgBoxStyle.Critical, Me("CONFIGERR"))
            ElseIf Rtty1TuType.Text <> "None" AndAlso Rtty1TuType.Text <> "Soundcard" AndAlso Rtty1TuType.Text <> "Winkey" AndAlso Rtty1FlowCtrl.Text = "" Then
                MsgBox(Me("SELFC1"), MsgBoxStyle.Critical, Me("CONFIGERR"))
            ElseIf Not ((Rtty1TuType.Text = "Mortty2R" And Rtty2TuType.Text = "TinyFSK")) AndAlso Rtty2TuType.Text <> "None" AndAlso Rtty2TuType.Text <> "Soundcard" AndAlso Rtty2TuType.Text <> "Winkey" AndAlso Rtty2BaudRate.Text = "" Then
                MsgBox(Me("SELBAUD2"), MsgBoxStyle.Critical, Me("CONFIGERR"))
            ElseIf Not ((Rtty1TuType.Text = "Mortty2R" And Rtty2TuType.Text = "TinyFSK")) AndAlso Rtty2TuType.Text <> "None" AndAlso Rtty2TuType.Text <> "Soundcard" AndAlso Rtty2TuType.Text <> "Winkey" AndAlso Rtty2Parity.Text = "" Then
                MsgBox(Me("SELPARITY2"), MsgBoxStyle.Critical, Me("CONFIGERR"))
            ElseIf Not ((Rtty1TuType.Text = "Mortty2R" And Rtty2TuType.Text = "TinyFSK")) AndAlso Rtty2TuType.Text <> "None" AndAlso Rtty2TuType.Text <> "Soundcard" AndAlso Rtty2TuType.Text <> "Winkey" AndAlso Rtty2DataBits.Text = "" Then
                MsgBox(Me("SELDATA2"), MsgBoxStyle.Critical, Me("CONFIGERR"))
            ElseIf Not ((Rtty1TuType.Text = "Mortty2R" And Rtty2TuType.Text = "TinyFSK")) AndAlso Rtty2TuType.Text <> "None" AndAlso Rtty2TuType.Text <> "Soundcard" AndAlso Rtty2TuType.Text <> "Winkey" AndAlso Rtty2StopBits.Text = "" Then
                MsgBox(Me("SELSTOP2"), MsgBoxStyle.Critical, Me("CONFIGERR"))
            ElseIf Not ((Rtty1TuType.Text = "Mortty2R" And Rtty2TuType.Text = "TinyFSK")) AndAlso Rtty2TuType.Text <> "None" AndAlso Rtty2TuType.Text <> "Soundcard" AndAlso Rtty2TuType.Text <> "Winkey" AndAlso Rtty2FlowCtrl.Text = "" Then
                MsgBox(Me("SELFC2"), MsgBoxStyle.Critical, Me("CONFIGERR"))
            ElseIf Val(SSBTuningToleranceText.Text) < 0 Or Val(SSBTuningToleranceText.Text) > 20000 Then
                MsgBox(Me("SSBTUNTOL1"), MsgBoxStyle.Critical, Me("CONFIGERR"))
            ElseIf Val(CWTuningToleranceText.Text) < 0 Or Val(CWTuningToleranceText.Text) > 20000 Then
                MsgBox(Me("CWYTUNTOL"), MsgBoxStyle.Critical, Me("CONFIGERR"))
            ElseIf Val(RTTYTuningToleranceText.Text) < 0 Or Val(RTTYTuningToleranceText.Text) > 20000 Then
                MsgBox(Me("RTTYTUNTOL"), MsgBoxStyle.Critical, Me("CONFIGERR"))
            ElseIf Val(SSBUpDownIncrementText.Text) < 0 Then
                MsgBox(Me("SSBTUNINC"), MsgBoxStyle.Critical, Me("CONFIGERR"))
            ElseIf Val(CWUpDownIncrementText.Text) < 0 Then
                MsgBox(Me("CWTUNINC"), MsgBoxStyle.Critical, Me("CONFIGERR"))
            ElseIf Val(PgUpPgDnIncrementText.Text) < 0 Then
                MsgBox(Me("RTTYTUNTOL2"), MsgBoxStyle.Critical, Me("CONFIGERR"))
            ElseIf Val(CwSpeedKeyIncrement.Text) < 1 Or Val(CwSpeedKeyIncrement.Text) > 40 Then
                MsgBox(Me("CWSPEEDINC"), MsgBoxStyle.Critical, Me("CONFIGERR"))
            ElseIf Val(CwSpeedKeyIncrement2.Text) < 1 Or Val(CwSpeedKeyIncrement2.Text) > 40 Then
                MsgBox(Me("CWSPEEDINC"), MsgBoxStyle.Critical, Me("CONFIGERR"))
            ElseIf Len(Trim(Ahk_file.Text)) > 0 AndAlso Len(Trim(Ahk_file.Text)) < 3 Then
                MsgBox(Me("AUTHOT3CHAR"), MsgBoxStyle.Exclamation)
            ElseIf LCase(Microsoft.VisualBasic.Right(Trim(Ahk_file.Text), 4)) = ".exe" Then
                MsgBox(Me("AUTOHORNOEXE"), MsgBoxStyle.Exclamation)
            Else
                ' Reached only when no earlier branch fired.
                ValidateConfigControlsRet = True
            End If
        End If
        ' Any failure, including the silent port-manager one, returns False.
        Return ValidateConfigControlsRet
    End Function
End Class
End Namespace
