' Rescales the QTC window's controls to the form's adjusted small font and then recomputes their
' layout. AdjustFontSizes first sets the fonts and positions of the header buttons and labels. It
' then lays out ten rows of five columns: three text columns, then two button columns. Each column
' is sized from the width of sample text in its new font. Left edges are running sums of earlier
' column widths, so the column loops must run in the order shown.
Option Explicit On
Option Strict On
Imports AlleRel3
Imports AlleRelCommon
Imports NorveNix.Classes.PropertyValues
Imports NorveNix.IARUCommon

Namespace AlleRel.Net
Partial Public Class QTCWindow
    Inherits System.Windows.Forms.Form

    Public WithEvents BtnCancel As System.Windows.Forms.Button

    Private Sub AdjustFontSizes()
        BtnRXReady.Font = AppStyles.AdjustedFont(Me.Name, AppStyles.SmallFont)
        BtnAllAgn.Font = AppStyles.AdjustedFont(Me.Name, AppStyles.SmallFont)
        HdrCfm.Font = AppStyles.AdjustedFont(Me.Name, AppStyles.SmallFont)
        QTCHeader.Font = AppStyles.AdjustedFont(Me.Name, AppStyles.SmallFont)
        BtnCancel.Font = AppStyles.AdjustedFont(Me.Name, AppStyles.SmallFont)
        BtnSaveQTC.Font = AppStyles.AdjustedFont(Me.Name, AppStyles.SmallFont)
        BtnClear.Font = AppStyles.AdjustedFont(Me.Name, AppStyles.SmallFont)
        ' BtnRXReady is pinned at 14 and the next three controls share one row 2 pixels below it;
        ' the heights read here are taken after the fonts above were set.
        BtnRXReady.Top = 14
        BtnAllAgn.Top = BtnRXReady.Top + BtnRXReady.Height + 2
        HdrCfm.Top = BtnRXReady.Top + BtnRXReady.Height + 2
        QTCHeader.Top = BtnRXReady.Top + BtnRXReady.Height + 2
        ' Both buttons sit 5 pixels right of QTCHeader, so QTCHeader's width must already be
        ' final.
        BtnRXReady.Left = QTCHeader.Left + QTCHeader.Width + 5
        BtnAllAgn.Left = QTCHeader.Left + QTCHeader.Width + 5
        HdrCfm.Left = BtnAllAgn.Left + BtnAllAgn.Width + 3
        Label2.Top = QTCHeader.Top - Label2.Height - 4
        ' QTCPanel is placed before the row loops because every column's first row is offset from
        ' QTCPanel.Top.
        QTCPanel.Top = QTCHeader.Top + QTCHeader.Height + 2
        For i = 0 To 9
            QTCLinesA(i).Font = AppStyles.AdjustedFont(Me.Name, AppStyles.SmallFont)
            ' Measuring after the font is set makes the column width follow the font size.
            QTCLinesA(i).Width = TextRenderer.MeasureText("WWWW", QTCLinesA(i).Font).Width
            If i = 0 Then
                QTCLinesA(i).Top = QTCPanel.Top - 60
            Else
                QTCLinesA(i).Top = QTCLinesA(i - 1).Top + QTCLinesA(i - 1).Height + 3
            End If
            QTCLinesA(i).Left = 5
        Next
        For i = 0 To 9
            QTCLinesB(i).Font = AppStyles.AdjustedFont(Me.Name, AppStyles.SmallFont)
            QTCLinesB(i).Width = TextRenderer.MeasureText("KP2/WB2ABC", QTCLinesB(i).Font).Width
            If i = 0 Then
                QTCLinesB(i).Top = QTCPanel.Top - 60
            Else
                QTCLinesB(i).Top = QTCLinesB(i - 1).Top + QTCLinesB(i - 1).Height + 3
            End If
            ' Column B starts 2 pixels right of column A, so column A's loop must finish first.
            QTCLinesB(i).Left = QTCLinesA(i).Left + QTCLinesA(i).Width + 2
        Next
        For i = 0 To 9
            QTCLinesC(i).Font = AppStyles.AdjustedFont(Me.Name, AppStyles.SmallFont)
            QTCLinesC(i).Width = TextRenderer.MeasureText("WWWW", QTCLinesC(i).Font).Width
            If i = 0 Then
                QTCLinesC(i).Top = QTCPanel.Top - 60
            Else
                QTCLinesC(i).Top = QTCLinesC(i - 1).Top + QTCLinesC(i - 1).Height + 3
            End If
            QTCLinesC(i).Left = QTCLinesA(i).Left + QTCLinesA(i).Width + 2 + QTCLinesB(i).Width + 2
        Next
        For i = 0 To 9
            QTCBtn(i).Font = AppStyles.AdjustedFont(Me.Name, AppStyles.SmallFont)
            QTCBtn(i).Width = TextRenderer.MeasureText("WWWWW", QTCBtn(i).Font).Width
            If i = 0 Then
                ' Button rows start 2 pixels above the text rows and are 2 pixels taller, so they
                ' stay level with the text boxes.
                QTCBtn(i).Top = QTCPanel.Top - 62
            Else
                ' Rows after the first stack under column C's previous row rather than the
                ' previous button.
                QTCBtn(i).Top = QTCLinesC(i - 1).Top + QTCLinesC(i - 1).Height + 2
            End If
            ' Example: with A width 40, B width 80 and C width 40, the left edge is
            ' 5+40+2+80+2+40+2 = 171.
            QTCBtn(i).Left = QTCLinesA(i).Left + QTCLinesA(i).Width + 2 + QTCLinesB(i).Width + 2 + QTCLinesC(i).Width + 2
            QTCBtn(i).Height = QTCLinesC(i).Height + 2
        Next
        For i = 0 To 9
            CfmBtn(i).Font = AppStyles.AdjustedFont(Me.Name, AppStyles.SmallFont)
            CfmBtn(i).Width = TextRenderer.MeasureText("WWWWW", CfmBtn(i).Font).Width
            If i = 0 Then
                CfmBtn(i).Top = QTCPanel.Top - 62
            Else
                CfmBtn(i).Top = QTCLinesC(i - 1).Top + QTCLinesC(i - 1).Height + 2
            End If
            CfmBtn(i).Left = QTCLinesA(i).Left + QTCLinesA(i).Width + 2 + QTCLinesB(i).Width + 2 + QTCLinesC(i).Width + 2 + QTCBtn(i).Width + 2
            CfmBtn(i).Height = QTCLinesC(i).Height + 2
        Next
        ' The frame is widened to the panel plus 12 pixels before SetMeWidthHeight sizes the form.
        FraQTC.Width = QTCPanel.Width + 12
        SetMeWidthHeight()
    End Sub

End Class
End Namespace
