Namespace AlleRel.Net
Partial Public Class PSKEngine

    ''' <summary>Switches AFC of decode channel 0 on, as its button does.</summary>
    Public Sub AFCon()
        SetAFC(True)
    End Sub

    Public Sub AFCoff()
        SetAFC(False)
    End Sub

    Private Sub SetAFC(ByVal isOn As Boolean)
        Try
            BtnAFC0.CtlState = isOn
            MMVARI.set_bAFC(0, isOn)
            AFCStatus = isOn
            BtnAFC0.TextColor = If(isOn, Color.Red, Color.Black)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>Stops transmitting at once: the buffer is dropped and no CW identification is sent.</summary>
    Public Sub AbortTX()
        Try
            MMVARI.wBufferCount = 0
            MMVARI.bReqRX = True
            BtnTX.Caption = "TX"
            BtnTX.CtlState = False
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>The align button's click, for callers that pass sender and arguments.</summary>
    Public Sub Alignbtn_OnLButtonClickBase(ByVal sender As Object, ByVal e As EventArgs) Handles Alignbtn.OnLButtonClick
        Alignbtn_OnLButtonClick()
    End Sub

End Class
End Namespace
