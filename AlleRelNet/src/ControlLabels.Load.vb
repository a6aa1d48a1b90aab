' Lists the application's forms, fills three language pickers and, on request, rebuilds each
' checked form's rows in the Translations table. Load fills lvForms from `types`, fetching each
' form only to read its caption, then fills the pickers from neutral two-letter cultures; the
' second picker lists only languages already in Translations. cmd_Process calls PopulateTrn for
' "en". For each checked form it deletes that form's rows, then passes its dictionary messages,
' context menu, caption and controls to WriteTrnRow, ContextMenusLoop and ControlsLoop. Msg is the
' default property behind lookups such as Me("PROCCOMPL").
Option Explicit On
Imports System.Data.SQLite
Imports System.Reflection
Imports AlleRelCommon

Namespace AlleRel.Net
Partial Public Class ControlLabels
    Inherits System.Windows.Forms.Form

    Default Public Property Msg(keyy As String) As String
        Get
            ' Any failed lookup, such as a missing key, returns a readable message naming the key
            ' instead of throwing, so the screen shows which translation is absent.
            Try
                Return dict(keyy)
            Catch
                Return "Invalid key - " + keyy + " - is missing from translation dictionary. Please contact the development team."
            End Try
        End Get
        Set(ByVal value As String)
            ' Assigning adds the key or overwrites its existing text.
            dict(keyy) = value
        End Set
    End Property

    Property ToolTipText(ByVal c As Control) As String
        Get
            Return ToolTip1.GetToolTip(c)
        End Get
        Set(ByVal value As String)
            ToolTip1.SetToolTip(c, value)
        End Set
    End Property

    ''' <summary>
    ''' PopulateTrn finds this property on any form by its name through PropertyExistsByName and
    ''' CallByName, so renaming it stops that form's messages from being exported.
    ''' </summary>
    Public ReadOnly Property GetMsgDict() As Dictionary(Of String, String)
        Get
            Return dict  'I convert to a Dictionary here just so I can locate in case I need to...
        End Get
    End Property

    Private Sub Station_LanguageChanged() Handles stn.LanguageChanged
        SetLocalStrings(Me, True)
    End Sub

    Private Sub ControlLabels_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'objects
        Dim currentLID = ""
        Dim SQL As String
        Dim rdr As SQLiteDataReader = Nothing
        Dim LIDList As New List(Of String)

        ' types must be filled before Load. Only direct subclasses of Form, CYRETECBaseForm or
        ' SingletonWinform are listed, and SingletonWinform itself is left out.
        For Each mytype In types
            ' The base type is matched by full name, so a form that derives from one of these
            ' classes through another subclass is not listed.
            If (mytype.BaseType.FullName = "System.Windows.Forms.Form" Or mytype.BaseType.FullName =
            "AlleRel.Net.CYRETECBaseForm" Or mytype.BaseType.FullName = "AlleRel.Net.SingletonWinform"
            ) And Not mytype.Name = "SingletonWinform" Then
                Dim lvi As ListViewItem = lvForms.Items.Add(mytype.Name)
                ' The instance is only needed for its caption in the second column. Log is not
                ' disposed, matching PopulateTrn, which reaches Log through WindowNamed and never
                ' disposes it.
                Dim tForm As Form = GetForm(lvi.Text)
                If Not tForm Is Nothing Then
                    lvi.SubItems.Add(tForm.Text)
                    If Not tForm.Name = "Log" Then
                        Try
                            ' Dispose errors are ignored so one form cannot stop the listing.
                            tForm.Dispose()
                        Catch ex As Exception

                        End Try
                    End If
                End If
            End If
        Next

        cbo_Languages.Items.Clear()

        For Each ci In System.Globalization.CultureInfo.GetCultures(System.Globalization.CultureTypes.AllCultures)
            ' Worked filter: "fr" passes, "fr-FR" fails IsNeutralCulture, "zh-Hans" fails because
            ' its Name is longer than two, and the invariant culture fails because its Name is
            ' empty.
            If ci.IsNeutralCulture And Len(ci.TwoLetterISOLanguageName) = 2 And Len(ci.Name) = 2 Then
                cbo_Languages.Items.Add(New Mylist(ci.EnglishName, ci.TwoLetterISOLanguageName))
                ' currentLID keeps the English name rather than the code, because the combos are
                ' searched by display text below.
                If ci.TwoLetterISOLanguageName = GetCYRETECSetting("Preferred Language", "en") Then
                    currentLID = ci.EnglishName
                End If
            End If
        Next


        cbo_Languages2.Items.Clear()
        SQL = "SELECT DISTINCT LanguageID FROM Translations"
        rdr = AdminDb.ExecuteQuery(SQL)
        While rdr.Read()
            ' These are the language codes that already have rows, used to restrict the second
            ' picker.
            LIDList.Add(CType(rdr("LanguageID"), String))
        End While
        rdr.Close()

        For Each ci In System.Globalization.CultureInfo.GetCultures(System.Globalization.CultureTypes.AllCultures)
            If ci.IsNeutralCulture And Len(ci.TwoLetterISOLanguageName) = 2 And Len(ci.Name) = 2 Then
                If LIDList.Contains(ci.TwoLetterISOLanguageName) Then
                    cbo_Languages2.Items.Add(New Mylist(ci.EnglishName, ci.TwoLetterISOLanguageName))
                    If ci.TwoLetterISOLanguageName = GetCYRETECSetting("Preferred Language", "en") Then
                        currentLID = ci.EnglishName
                    End If
                End If
            End If
        Next

        cbo_Languages3.Items.Clear()

        For Each ci In System.Globalization.CultureInfo.GetCultures(System.Globalization.CultureTypes.AllCultures)
            If ci.IsNeutralCulture And Len(ci.TwoLetterISOLanguageName) = 2 And Len(ci.Name) = 2 Then
                cbo_Languages3.Items.Add(New Mylist(ci.EnglishName, ci.TwoLetterISOLanguageName))
                If ci.TwoLetterISOLanguageName = GetCYRETECSetting("Preferred Language", "en") Then
                    currentLID = ci.EnglishName
                End If
            End If
        Next

        ' FindString matches a prefix without regard to case and returns -1 when nothing matches,
        ' which leaves the combo with no selection.
        cbo_Languages.SelectedIndex = cbo_Languages.FindString(currentLID)
        cbo_Languages2.SelectedIndex = cbo_Languages2.FindString(currentLID)
        cbo_Languages3.SelectedIndex = cbo_Languages3.FindString(currentLID)

        ' The False argument differs from the True passed in Station_LanguageChanged.
        SetLocalStrings(Me, False)


    End Sub


    Private Sub cmd_SelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_SelectAll.Click
        For Each i In lvForms.Items
            i.Checked = True
        Next
    End Sub

    Private Sub cmd_ClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_ClearAll.Click
        For Each i In lvForms.Items
            i.Checked = False
        Next
    End Sub


    Private Sub cmd_Process_Click(sender As Object, e As EventArgs) Handles cmd_Process.Click
        Cursor = Cursors.WaitCursor
        PopulateTrn("en", chkDispUnhandledControls.Checked)
        Cursor = Cursors.Default
        ' Both message texts come through the Msg default property, so missing keys show the
        ' placeholder text rather than failing.
        MsgBox(Me("PROCCOMPL"), MsgBoxStyle.Information, Me("COMPLHDR"))
    End Sub

    Private Sub PopulateTrn(ByVal LID As String, ByVal DispErr As Boolean)
        Dim fLF As Form = Nothing
        Dim contextm As ContextMenuStrip

        For Each lviControl In lvForms.Items
            If lviControl.Checked = True Then

                ' Log and NetworkStatus are taken as existing windows, while other forms come from
                ' GetForm and are disposed after processing.
                Select Case lviControl.text
                    Case "Log", "NetworkStatus"
                        fLF = WindowNamed(lviControl.text)
                    Case Else
                        fLF = GetForm(lviControl.text)
                End Select
                If Not fLF Is Nothing Then
                    txtCurrentForm.Text = lviControl.text
                    ' DoEvents lets txtCurrentForm repaint during what can be a long loop.
                    Application.DoEvents()

                    ' Existing rows for this form and language are deleted first, so processing
                    ' again replaces rows instead of duplicating them. Quotes are doubled, so a
                    ' name like O'Brien becomes 'O''Brien' inside the literal.
                    Dim SQL As String = "DELETE FROM Translations WHERE ContainerName='" + Replace(CStr(lviControl.text), "'", "''") +
"' AND LanguageID='" & Replace(LID, "'", "''") & "'"
                    AdminDb.ExecuteQuery(SQL)

                    ' Forms without GetMsgDict skip this step, and each message is written with
                    ' the "dictmsgs" type.
                    If PropertyExistsByName(fLF, "GetMsgDict") Then
                        'The new form has a dictionary with form text, any such text needs to be written now...
                        Dim msgDict As Dictionary(Of String, String) = CallByName(fLF, "GetMsgDict", CallType.Get)
                        For Each rec As KeyValuePair(Of String, String) In msgDict
                            WriteTrnRow(lviControl.Text, 1, rec.Key, "dictmsgs", "Text", LID, 0, fLF.Name, "", rec.Value, False, False)
                        Next
                    End If

                    contextm = fLF.ContextMenuStrip

                    If Not contextm Is Nothing Then
                        ' The menu itself is written first, then each item, with the menu's name
                        ' as the item's parent.
                        WriteTrnRow(lviControl.text, 1, fLF.ContextMenuStrip.Name, contextm.GetType.UnderlyingSystemType.Name, "Text", LID, 0,
                                        fLF.Name, "", contextm.Text, True, False)


                        ' OfType skips separators and any other entries that are not
                        ' ToolStripMenuItem.
                        For Each toolm As ToolStripMenuItem In contextm.Items.OfType(Of ToolStripMenuItem)
                            WriteTrnRow(lviControl.text, 1, toolm.Name, "ContextMenuStripItem", "Text", LID, 0,
                                        contextm.Name, "", toolm.Text, True, False)
                            ContextMenusLoop(toolm, toolm.Name, LID, contextm.Name, lviControl.text, fLF)
                        Next
                    End If
                    ' The form's caption row uses the list entry's name as its parent.
                    WriteTrnRow(lviControl.Text, 1, fLF.Name, "Form", "Text", LID, 0, lviControl.Text, "",
                                fLF.Text, True, False)

                    ' The form is passed both as the container and as the owning form.
                    ControlsLoop(lviControl.text, fLF, fLF.Name, LID, DispErr, fLF)

                    ' Only forms obtained from GetForm are disposed; the two existing windows are
                    ' just released from the variable.
                    If lviControl.text <> "Log" And lviControl.text <> "NetworkStatus" Then
                        Try
                            fLF.Dispose()
                        Catch ex As Exception
                        End Try
                    Else
                        fLF = Nothing
                    End If

                End If
            End If
        Next
    End Sub

End Class
End Namespace
