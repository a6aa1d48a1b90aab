' Event handlers for the log-type selection form. They uppercase characters typed into Operators
' and draw each LogTypeCombo item as two columns. They also refresh the sent exchange when the WFD
' station category changes on a new contest, and fill every category field from the database row
' for the selected contest.
Imports AlleRel.CYRETEC

Namespace AlleRel.Net
Partial Friend Class LogTypeSelectionDialog
    Inherits System.Windows.Forms.Form


    Private Sub Operators_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles Operators.KeyPress
        Dim ascvar As Short = 0
        ascvar = Asc(e.KeyChar)
        ' Each typed character is replaced by its uppercase form, so "k" arrives as "K";
        ' characters with no case pass through unchanged.
        ascvar = Asc(UCase$(Chr(ascvar)))
        e.KeyChar = Chr(ascvar)
        ' Only a NUL character is swallowed; every other key goes through after conversion.
        If ascvar = 0 Then e.Handled = True

    End Sub


    Private Sub Help_Assoc_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Help_Assoc.Click
        ShowHelp(20)
    End Sub

    Private Sub LogTypeCombo_DrawItem(sender As Object, e As DrawItemEventArgs) Handles LogTypeCombo.DrawItem
        Dim SizeOfText As New SizeF()
        ' The width of ten "M" characters in the small font is the fixed width of the abbreviation
        ' column, and its height becomes the item height.
        SizeOfText = e.Graphics.MeasureString("MMMMMMMMMM", AppStyles.SmallFont)
        ' Set only on a change: Mono repaints the box on every set, which would draw this item again.
        If LogTypeCombo.ItemHeight <> CInt(SizeOfText.Height) Then LogTypeCombo.ItemHeight = SizeOfText.Height
        ' The drop-down is held at 550 pixels, and the description column gets whatever the
        ' abbreviation column leaves.
        If LogTypeCombo.DropDownWidth <> 550 Then LogTypeCombo.DropDownWidth = 550

        e.DrawBackground()
        ' An index of -1 (an empty list or no selection) still gets its background painted but no
        ' text.
        If e.Index < 0 Then Exit Sub
        ' Items are DataRowView, so the combo must be bound to rows with "Contest" and
        ' "Description" columns.
        Dim CurrentRow As DataRowView = CType(LogTypeCombo.Items(e.Index), DataRowView)
        Dim CurrentCabbrev As String = CurrentRow.Item("Contest").ToString
        Dim CurrentDescription As String = CurrentRow.Item("Description").ToString

        Dim CabrevRect As Rectangle = e.Bounds
        CabrevRect.Width = SizeOfText.Width
        CabrevRect.Height = SizeOfText.Height

        Using b As New SolidBrush(e.ForeColor)
            e.Graphics.DrawString(CurrentCabbrev, e.Font, b, CabrevRect)
        End Using
        Using P As New Pen(Color.Black)
            e.Graphics.DrawLine(P, CabrevRect.Right, 0, CabrevRect.Right, CabrevRect.Bottom)
        End Using

        Dim DescriptionRect As Rectangle = e.Bounds

        ' Example: an abbreviation column 90 pixels wide puts the description at x = 95 with width
        ' 550 - 95 = 455.
        DescriptionRect.X = CabrevRect.Width + 5
        DescriptionRect.Height = CabrevRect.Height
        DescriptionRect.Width = 550 - DescriptionRect.X
        Using b As New SolidBrush(e.ForeColor)
            e.Graphics.DrawString(CurrentDescription, e.Font, b, DescriptionRect)
        End Using


    End Sub

    Private Sub StationCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles StationCategory.SelectedIndexChanged
        ' Acts only when formload and NewContestFlag are both set and the contest is WFD.
        If Not formload Then Exit Sub
        If Not NewContestFlag Then Exit Sub

        If ci.ContestName <> "WFD" Then Exit Sub
        If StationCategory.SelectedIndex < 0 Then Exit Sub
        ci.StationCategory = CType(StationCategory.Items(StationCategory.SelectedIndex), String)
        ' The stored category is set first, then any typed exchange is overwritten with the
        ' contest default.
        SentExchange.Text = DefaultContestExchange(ci.ContestName)


    End Sub

    Private Sub PopulateContestDialog_Click(sender As Object, e As EventArgs) Handles PopulateContestDialog.Click
        ' The old value is kept before the row overwrites the field, so a change can be detected
        ' below.
        Dim CurrentAssistedCategory As String = AssistedCategory.Text
        Dim SectionCodeToPass As String
        If SectionCombo.SelectedIndex = -1 Then
            SectionCodeToPass = ""
        Else
            SectionCodeToPass = CType(SectionCombo.Items(SectionCombo.SelectedIndex), String)
        End If

        ' With no section selected, an empty section code is passed.
        Dim ContestData As String() = DBSupport.GetRowFromContestInstance(SelectedContest, SectionCodeToPass)

        ' Only a result with exactly 11 elements (upper bound 10) is used; anything else is
        ' reported as not found, and QSO Party names the section instead.
        If (ContestData Is Nothing OrElse UBound(ContestData, 1) <> 10) Then
            aNIMB.Title.Text = "Not Found"
            If SelectedContest = "QSOPARTY" Then
                NIMBAppendTextInvoke("The current database does not contain a " & _
                                            SectionCodeToPass & _
                                            " QSO Party contest.", Me.ForeColor, True)
            Else
                NIMBAppendTextInvoke("The current database does not contain a " & _
                                       SelectedContest & _
                                       " contest.", Me.ForeColor, True)
            End If

        Else
            ' Indices 0 through 10 map to the fields in this fixed order.
            OperatorCategory.Text = ContestData(0)
            BandCategory.Text = ContestData(1)
            PowerCategory.Text = ContestData(2)
            ModeCategory.Text = ContestData(3)
            OverlayCategory.Text = ContestData(4)
            StationCategory.Text = ContestData(5)
            AssistedCategory.Text = ContestData(6)
            TransmitterCategory.Text = ContestData(7)
            TimeCategory.Text = ContestData(8)
            SentExchange.Text = ContestData(9)
            Operators.Text = ContestData(10)
            ' Only a change to NON-ASSISTED is announced; a change to any other value is silent.
            If CurrentAssistedCategory <> AssistedCategory.Text Then
                If AssistedCategory.Text = "NON-ASSISTED" Then
                    aNIMB.Title.Text = "Assisted Category Changed"
                    NIMBAppendTextInvoke("The Assisted Category has changed to Non-Assisted", Me.ForeColor, True)
                End If

            End If
        End If
    End Sub

End Class
End Namespace
