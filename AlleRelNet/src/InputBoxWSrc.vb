' Shows a modal themed prompt dialog and returns the typed text, or an empty string when the user
' cancels or an error occurs. The dialog is sized to fit its contents. Unless a position is given,
' it can be aligned to the currently active form.
Namespace AlleRel.Net
Module InputBoxWSrc

    Function InputBoxW(ByVal Prompt As String, Optional ByVal Title As String = "",
                      Optional ByVal SDefault As String = "", Optional ByVal xpos As Integer = 0,
                      Optional ByVal ypos As Integer = 0, Optional ByVal IsTopMost As Boolean = True,
                      Optional ByVal isLowerRight As Boolean = True) As String
        Dim strResult As String = ""
        Try
            Using frmInput As New InputBoxWForm
                With frmInput
                    .TopMost = IsTopMost
                    .lblPrompt.Text = Prompt
                    .Text = Title
                    .txtValue.Text = SDefault
                    .XPosition = xpos
                    .YPosition = ypos
                    .BackColor = AlleRelCommon.AppStyles.FormBackColor
                    .ForeColor = AlleRelCommon.AppStyles.FormForeColor
                    .btnOK.BackColor = .BackColor
                    .btnOK.ForeColor = .ForeColor
                    .btnCancel.BackColor = .BackColor
                    .btnCancel.ForeColor = .ForeColor
                    .btnOK.FlatStyle = FlatStyle.Flat
                    .btnCancel.FlatStyle = FlatStyle.Flat
                    ' The client height is the text box height plus the bottom edge of whichever
                    ' sits lower, the prompt label or the Cancel button, plus the border/title
                    ' height and 2 pixels. For example, 20 + max(10+40, 12+25) + 39 + 2 = 111.
                    .Height = .txtValue.Height + Math.Max(.lblPrompt.Top + .lblPrompt.Height, .btnCancel.Top + .btnCancel.Height) + (.Height - .ClientSize.Height) + 2

                    ' Form.ActiveForm is read before ShowDialog, so it is the caller's form. The
                    ' dialog's bottom-right corner is aligned with that form's bottom-right
                    ' corner.
                    If isLowerRight = True AndAlso xpos = 0 AndAlso ypos = 0 AndAlso Form.ActiveForm IsNot Nothing Then
                        With Form.ActiveForm
                            frmInput.XPosition = .Left + .Width - frmInput.Width
                            frmInput.YPosition = .Top + .Height - frmInput.Height
                        End With
                    End If

                    ' Cancel, closing the dialog and a caught exception all yield "", the same as
                    ' an empty OK.
                    If (.ShowDialog = System.Windows.Forms.DialogResult.OK) Then
                        strResult = .TextValue
                    Else
                        strResult = ""
                    End If
                End With
            End Using
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
        Return strResult
    End Function
End Module
End Namespace
