Imports System.Data.SQLite
Imports System.IO
Imports System.Text

Namespace AlleRel.Net
' The translation manager's harvesting of form texts into the Translations table, its export and
' import files, the table editor and the integrity check.
'
' Files are comma-separated, one row a line, fields quoted where needed: A ContainerName,
' B ControlName, C ControlType, D PropertyType, E LanguageID, F PIndex, G Parent, H the English
' text, I the target language, J the translation (the import reads the translation from the column
' picked in cboTrnCol).
Partial Public Class ControlLabels

    Private EditTable As DataTable

#Region "Harvesting"

    ''' <summary>
    ''' Writes one row of English (or LID) text of a form's control. SkipEmpty drops a row
    ''' without text; ShowProgress names the control in the progress box.
    ''' </summary>
    Private Sub WriteTrnRow(ByVal container As String, ByVal level As Integer, ByVal controlName As String, ByVal controlType As String,
                            ByVal propertyType As String, ByVal LID As String, ByVal pIndex As Integer, ByVal parent As String,
                            ByVal unusedParent2 As String, ByVal textValue As String, ByVal SkipEmpty As Boolean, ByVal ShowProgress As Boolean)
        If SkipEmpty AndAlso String.IsNullOrEmpty(textValue) Then Exit Sub
        If String.IsNullOrEmpty(controlName) Then Exit Sub
        If ShowProgress Then
            txtCurrentControl.Text = controlName
            txtCurrentControl.Refresh()
        End If
        Dim sql As String = "INSERT INTO Translations (ContainerName, ControlName, ControlType, PropertyType, LanguageID, PIndex, Parent, TextValue) " &
                            "VALUES (@container, @control, @type, @property, @lid, @pindex, @parent, @text)"
        AdminDb.ExecuteNonQuery(sql, New List(Of SQLiteParameter) From {
            New SQLiteParameter("@container", container), New SQLiteParameter("@control", controlName),
            New SQLiteParameter("@type", controlType), New SQLiteParameter("@property", propertyType),
            New SQLiteParameter("@lid", LID), New SQLiteParameter("@pindex", pIndex),
            New SQLiteParameter("@parent", parent), New SQLiteParameter("@text", If(textValue, ""))})
    End Sub

    ''' <summary>The items below a menu item, each with its menu item as parent, at every depth.</summary>
    Private Sub ContextMenusLoop(ByVal item As ToolStripMenuItem, ByVal itemName As String, ByVal LID As String, ByVal menuName As String,
                                 ByVal container As String, ByVal aForm As Form)
        For Each child As ToolStripMenuItem In item.DropDownItems.OfType(Of ToolStripMenuItem)()
            WriteTrnRow(container, 2, child.Name, "ContextMenuStripItem", "Text", LID, 0, itemName, menuName, child.Text, True, True)
            If child.ToolTipText <> "" Then WriteTrnRow(container, 2, child.Name, "ContextMenuStripItem", "ToolTipText", LID, 0, itemName, menuName, child.ToolTipText, True, False)
            ContextMenusLoop(child, child.Name, LID, menuName, container, aForm)
        Next
    End Sub

    ''' <summary>Menu strip items at every depth, with the strip's name as the parent of the top items.</summary>
    Private Sub MenuItemsLoop(ByVal items As ToolStripItemCollection, ByVal parentName As String, ByVal LID As String, ByVal container As String)
        For Each mi As ToolStripMenuItem In items.OfType(Of ToolStripMenuItem)()
            WriteTrnRow(container, 2, mi.Name, "ToolStripMenuItem", "Text", LID, 0, parentName, "", mi.Text, True, True)
            If mi.ToolTipText <> "" Then WriteTrnRow(container, 2, mi.Name, "ToolStripMenuItem", "ToolTipText", LID, 0, parentName, "", mi.ToolTipText, True, False)
            MenuItemsLoop(mi.DropDownItems, parentName, LID, container)
        Next
    End Sub

    ''' <summary>
    ''' Every control inside ctrl, depth first, as the rows SetLocalStrings reads back: texts of
    ''' labels, buttons, boxes and pages, tooltips, list and grid column headers, menu items and
    ''' status labels; containers are written too, as links of their children's parent chain.
    ''' </summary>
    Private Sub ControlsLoop(ByVal container As String, ByVal ctrl As Control, ByVal parentName As String, ByVal LID As String,
                             ByVal DispErr As Boolean, ByVal aForm As Form)
        For Each c As Control In ctrl.Controls
            If String.IsNullOrEmpty(c.Name) Then Continue For
            Dim typeName As String = c.GetType().Name
            Dim tip As String = ToolTipOf(aForm, c)
            Select Case typeName
                Case "Label", "Button", "CheckBox", "RadioButton", "GroupBox", "GroupBoxEx", "TabPage"
                    WriteTrnRow(container, 1, c.Name, typeName, "Text", LID, 0, parentName, "", c.Text, True, True)
                Case "ListView"
                    WriteTrnRow(container, 1, c.Name, typeName, "Text", LID, 0, parentName, "", c.Name, False, False)
                    Dim lv As ListView = CType(c, ListView)
                    For i As Integer = 0 To lv.Columns.Count - 1
                        WriteTrnRow(container, 2, lv.Columns(i).Text, "ColumnHeader", "Text", LID, i, c.Name, parentName, lv.Columns(i).Text, True, False)
                    Next
                Case "DataGridView"
                    WriteTrnRow(container, 1, c.Name, typeName, "Text", LID, 0, parentName, "", c.Name, False, False)
                    For Each col As DataGridViewColumn In CType(c, DataGridView).Columns
                        WriteTrnRow(container, 2, col.Name, "DataGridViewTextBoxColumn", "Text", LID, 0, c.Name, parentName, col.HeaderText, True, False)
                    Next
                Case "MenuStrip"
                    MenuItemsLoop(CType(c, MenuStrip).Items, c.Name, LID, container)
                Case "StatusStrip"
                    For Each sl As ToolStripStatusLabel In CType(c, StatusStrip).Items.OfType(Of ToolStripStatusLabel)()
                        WriteTrnRow(container, 2, sl.Name, "ToolStripStatusLabel", "Text", LID, 0, c.Name, parentName, sl.Text, True, False)
                    Next
                Case "TabControl", "Panel", "TableLayoutPanel", "FlowLayoutPanel", "SplitContainer", "SplitterPanel", "ExTableLayoutPanel", "BufferedPanel"
                    WriteTrnRow(container, 1, c.Name, typeName, "Text", LID, 0, parentName, "", c.Name, False, False)
                Case "ComboBox", "RichTextBox", "PictureBox", "NumericUpDown", "HScrollBar", "TextBox", "DateTimePicker"
                    ' Their text is data, so only the tooltip is kept.
                Case Else
                    If DispErr AndAlso c.Controls.Count = 0 Then
                        Dim item As ListViewItem = lvIntegrityProbs.Items.Add(container & "." & c.Name)
                        item.SubItems.Add(typeName)
                        item.SubItems.Add(c.Text)
                        item.SubItems.Add("Control type not handled")
                    End If
            End Select
            If tip <> "" Then WriteTrnRow(container, 1, c.Name, typeName, "ToolTipText", LID, 0, parentName, "", tip, True, False)
            If c.Controls.Count > 0 Then ControlsLoop(container, c, c.Name, LID, DispErr, aForm)
        Next
    End Sub

    ''' <summary>The tooltip a form's ToolTip components give a control ("" for none).</summary>
    Private Shared Function ToolTipOf(ByVal aForm As Form, ByVal c As Control) As String
        For Each f As Reflection.FieldInfo In aForm.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public)
            If f.FieldType Is GetType(ToolTip) Then
                Dim tt As ToolTip = TryCast(f.GetValue(aForm), ToolTip)
                If tt IsNot Nothing AndAlso tt.GetToolTip(c) <> "" Then Return tt.GetToolTip(c)
            End If
        Next
        Return ""
    End Function

#End Region

#Region "Export and import"

    Private Shared Function LanguageOf(ByVal combo As ComboBox) As String
        Dim item As Mylist = TryCast(combo.SelectedItem, Mylist)
        Return If(item Is Nothing, "", item.Value)
    End Function

    Private Shared Function CsvField(ByVal value As Object) As String
        Dim s As String = NullsOk(value)
        If s.IndexOfAny({","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then s = """" & s.Replace("""", """""") & """"
        Return s
    End Function

    ''' <summary>Splits one line of the files written here (quoted fields with doubled quotes).</summary>
    Friend Shared Function CsvSplit(ByVal line As String) As List(Of String)
        Dim fields As New List(Of String)
        Dim sb As New StringBuilder
        Dim quoted As Boolean = False
        Dim i As Integer = 0
        While i < line.Length
            Dim ch As Char = line(i)
            If quoted Then
                If ch = """"c Then
                    If i + 1 < line.Length AndAlso line(i + 1) = """"c Then
                        sb.Append(""""c)
                        i += 1
                    Else
                        quoted = False
                    End If
                Else
                    sb.Append(ch)
                End If
            ElseIf ch = """"c Then
                quoted = True
            ElseIf ch = ","c Then
                fields.Add(sb.ToString())
                sb.Clear()
            Else
                sb.Append(ch)
            End If
            i += 1
        End While
        fields.Add(sb.ToString())
        Return fields
    End Function

    ''' <summary>
    ''' Writes the English rows (all, or only those without a row in the target language) with
    ''' the target language's text beside them; Distribution writes every non-English row as it is.
    ''' </summary>
    Private Sub ExportRows(ByVal mode As String)
        Dim LID As String = LanguageOf(cbo_Languages3)
        If LID = "" AndAlso mode <> "Distribution" Then
            MsgBox("Pick the language first.", MsgBoxStyle.Exclamation, Text)
            Exit Sub
        End If
        Dim sql As String
        Select Case mode
            Case "Distribution"
                sql = "SELECT ContainerName, ControlName, ControlType, PropertyType, LanguageID, PIndex, Parent, '' AS English, LanguageID AS Target, TextValue AS Xlate FROM Translations WHERE LanguageID <> 'en' ORDER BY LanguageID, ContainerName"
            Case "Missing"
                sql = "SELECT e.ContainerName, e.ControlName, e.ControlType, e.PropertyType, e.LanguageID, e.PIndex, e.Parent, e.TextValue, @lid, '' FROM Translations e " &
                      "WHERE e.LanguageID = 'en' AND NOT EXISTS (SELECT 1 FROM Translations t WHERE t.LanguageID = @lid AND t.ContainerName = e.ContainerName " &
                      "AND t.ControlName = e.ControlName AND t.PropertyType = e.PropertyType AND t.PIndex = e.PIndex) ORDER BY e.ContainerName"
            Case Else
                sql = "SELECT e.ContainerName, e.ControlName, e.ControlType, e.PropertyType, e.LanguageID, e.PIndex, e.Parent, e.TextValue, @lid, " &
                      "(SELECT t.TextValue FROM Translations t WHERE t.LanguageID = @lid AND t.ContainerName = e.ContainerName AND t.ControlName = e.ControlName " &
                      "AND t.PropertyType = e.PropertyType AND t.PIndex = e.PIndex LIMIT 1) FROM Translations e WHERE e.LanguageID = 'en' ORDER BY e.ContainerName"
        End Select
        Using dlg As New SaveFileDialog With {.Filter = "CSV files (*.csv)|*.csv|All files (*.*)|*.*", .FileName = "Translations_" & If(LID = "", "all", LID) & "_" & mode & ".csv"}
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            Dim lines As New List(Of String) From {"ContainerName,ControlName,ControlType,PropertyType,LanguageID,PIndex,Parent,English,Target,Translation"}
            Using rdr As SQLiteDataReader = AdminDb.ExecuteQuery(sql, New List(Of SQLiteParameter) From {New SQLiteParameter("@lid", LID)})
                While rdr.Read()
                    Dim fields As New List(Of String)
                    For i As Integer = 0 To 9
                        fields.Add(CsvField(rdr(i)))
                    Next
                    lines.Add(String.Join(",", fields))
                End While
            End Using
            File.WriteAllLines(dlg.FileName, lines, Encoding.UTF8)
            slStatus.Text = CStr(lines.Count - 1) & " rows written to " & dlg.FileName
        End Using
    End Sub

    Private Sub cmdExportSelected_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdExportSelected.Click
        ExportRows("All")
    End Sub

    Private Sub cmdExportMissing_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdExportMissing.Click
        ExportRows("Missing")
    End Sub

    Private Sub cmdExportDistrib_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdExportDistrib.Click
        ExportRows("Distribution")
    End Sub

    ''' <summary>
    ''' Prepares a file for an outside translator: with "Add Untranslated" only the rows not yet
    ''' translated, with "Refresh All" every English row; the translated file comes back with Import.
    ''' </summary>
    Private Sub cmdGXlate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdGXlate.Click
        ExportRows(If(cbo_XlateBehavior.Text = "Add Untranslated", "Missing", "All"))
    End Sub

    Private Sub cmdSelFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSelFile.Click
        Using dlg As New OpenFileDialog With {.Filter = "CSV files (*.csv)|*.csv|All files (*.*)|*.*"}
            If dlg.ShowDialog(Me) = DialogResult.OK Then txtSelectedFile.Text = dlg.FileName
        End Using
    End Sub

    ''' <summary>
    ''' Reads a translation file into the table for the language picked: the translation from the
    ''' chosen column (J = 10th), the row's identity from columns A-D, F and G. Replace All first
    ''' drops the language's rows, Add Untranslated keeps rows already there, Import Distribution
    ''' takes each row's own language.
    ''' </summary>
    Private Sub cmdImport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdImport.Click
        Try
            If Not File.Exists(txtSelectedFile.Text) Then
                MsgBox("Pick the file to import.", MsgBoxStyle.Exclamation, Text)
                Exit Sub
            End If
            Dim LID As String = LanguageOf(cbo_Languages)
            If LID = "" AndAlso Not rbImportDistribution.Checked Then
                MsgBox("Pick the language of the translation.", MsgBoxStyle.Exclamation, Text)
                Exit Sub
            End If
            Dim column As Integer = Asc(UCase(Strings.Left(cboTrnCol.Text & "J", 1))) - Asc("A"c)
            If rbReplace.Checked Then AdminDb.ExecuteNonQuery("DELETE FROM Translations WHERE LanguageID = @lid", New List(Of SQLiteParameter) From {New SQLiteParameter("@lid", LID)})
            Dim count As Integer = 0
            Dim first As Boolean = True
            For Each line In File.ReadAllLines(txtSelectedFile.Text, Encoding.UTF8)
                If first AndAlso chkHeaders.Checked Then
                    first = False
                    Continue For
                End If
                first = False
                Dim f As List(Of String) = CsvSplit(line)
                If f.Count < 8 Then Continue For
                Dim rowLID As String = If(rbImportDistribution.Checked, f(4), LID)
                Dim value As String = If(rbImportDistribution.Checked, f(Math.Min(9, f.Count - 1)), If(column < f.Count, f(column), ""))
                If rowLID = "" OrElse value = "" Then Continue For
                Dim keyParams As New List(Of SQLiteParameter) From {
                    New SQLiteParameter("@container", f(0)), New SQLiteParameter("@control", f(1)), New SQLiteParameter("@property", f(3)),
                    New SQLiteParameter("@lid", rowLID), New SQLiteParameter("@pindex", CInt(Val(f(5))))}
                Dim exists As Boolean = CInt(NullsOk(AdminDb.ExecuteScalar("SELECT count(*) FROM Translations WHERE ContainerName = @container AND ControlName = @control " &
                                                                           "AND PropertyType = @property AND LanguageID = @lid AND PIndex = @pindex", keyParams))) > 0
                If exists AndAlso rbAddNew.Checked Then Continue For
                If exists Then
                    AdminDb.ExecuteNonQuery("DELETE FROM Translations WHERE ContainerName = @container AND ControlName = @control AND PropertyType = @property " &
                                            "AND LanguageID = @lid AND PIndex = @pindex", New List(Of SQLiteParameter)(keyParams.Select(Function(p) New SQLiteParameter(p.ParameterName, p.Value))))
                End If
                WriteTrnRow(f(0), 1, f(1), f(2), f(3), rowLID, CInt(Val(f(5))), f(6), "", value, True, False)
                count += 1
            Next
            slStatus.Text = CStr(count) & " translations imported"
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub ImportAction_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbAddNew.CheckedChanged, rbReplace.CheckedChanged, rbImportDistribution.CheckedChanged
        ' A distribution file carries its languages and translations in its own columns.
        cboTrnCol.Enabled = Not rbImportDistribution.Checked
        cbo_Languages.Enabled = Not rbImportDistribution.Checked
    End Sub

    Private Sub cbo_Languages3_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbo_Languages3.SelectedIndexChanged
        Dim picked As Boolean = LanguageOf(cbo_Languages3) <> ""
        cmdExportSelected.Enabled = picked
        cmdExportMissing.Enabled = picked
        cmdGXlate.Enabled = picked AndAlso LanguageOf(cbo_Languages3) <> "en"
    End Sub

#End Region

#Region "Editing, checking, closing"

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TabControl1.SelectedIndexChanged
        If TabControl1.SelectedTab IsNot tpEdit OrElse cboForm.Items.Count > 0 Then Exit Sub
        FillCombo(cboForm, "ContainerName")
        FillCombo(cboLanguage, "LanguageID")
        FillCombo(cboControl, "ControlName")
    End Sub

    Private Shared Sub FillCombo(ByVal combo As ComboBox, ByVal column As String)
        combo.Items.Clear()
        combo.Items.Add("")
        Using rdr As SQLiteDataReader = AdminDb.ExecuteQuery("SELECT DISTINCT " & column & " FROM Translations ORDER BY " & column)
            While rdr.Read()
                combo.Items.Add(NullsOk(rdr(0)))
            End While
        End Using
    End Sub

    ''' <summary>The WHERE part of the editor's filter ("" matches all) and its parameters.</summary>
    Private Function FilterWhere(ByVal parameters As List(Of SQLiteParameter)) As String
        Dim parts As New List(Of String)
        If cboForm.Text <> "" Then parts.Add("ContainerName = @form") : parameters.Add(New SQLiteParameter("@form", cboForm.Text))
        If cboLanguage.Text <> "" Then parts.Add("LanguageID = @lang") : parameters.Add(New SQLiteParameter("@lang", cboLanguage.Text))
        If cboControl.Text <> "" Then parts.Add("ControlName = @control") : parameters.Add(New SQLiteParameter("@control", cboControl.Text))
        Return If(parts.Count = 0, "", " WHERE " & String.Join(" AND ", parts))
    End Function

    Private Sub cmdApplyFilter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdApplyFilter.Click
        SaveEdits()
        Dim parameters As New List(Of SQLiteParameter)
        EditTable = AdminDb.GetDataTable("SELECT rowid AS RowNr, ContainerName, ControlName, ControlType, PropertyType, LanguageID, PIndex, Parent, TextValue FROM Translations" & FilterWhere(parameters), parameters)
        DataGridView1.DataSource = EditTable
        For Each col As DataGridViewColumn In DataGridView1.Columns
            col.ReadOnly = col.Name <> "TextValue"
        Next
        GridDirty = False
        slStatus.Text = CStr(EditTable.Rows.Count) & " rows"
    End Sub

    Private Sub DataGridView1_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DataGridView1.CellValueChanged
        GridDirty = True
    End Sub

    ''' <summary>Writes the texts changed in the editor back to their rows.</summary>
    Private Sub SaveEdits()
        If Not GridDirty OrElse EditTable Is Nothing Then Exit Sub
        DataGridView1.EndEdit()
        For Each row As DataRow In EditTable.Rows
            If row.RowState = DataRowState.Modified Then
                AdminDb.ExecuteNonQuery("UPDATE Translations SET TextValue = @text WHERE rowid = @rowid", New List(Of SQLiteParameter) From {
                                        New SQLiteParameter("@text", NullsOk(row("TextValue"))), New SQLiteParameter("@rowid", row("RowNr"))})
            End If
        Next
        EditTable.AcceptChanges()
        GridDirty = False
    End Sub

    Private Sub cmdDeleteFilter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDeleteFilter.Click
        Dim parameters As New List(Of SQLiteParameter)
        Dim where As String = FilterWhere(parameters)
        If where = "" Then
            MsgBox("Choose a form, language or control first; Empty Translation Table deletes everything.", MsgBoxStyle.Exclamation, Text)
            Exit Sub
        End If
        If MsgBox("Delete the translation rows of this filter?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Text) <> MsgBoxResult.Yes Then Exit Sub
        AdminDb.ExecuteNonQuery("DELETE FROM Translations" & where, parameters)
        GridDirty = False
        cmdApplyFilter_Click(sender, e)
    End Sub

    Private Sub cmdEmptyTable_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEmptyTable.Click
        If MsgBox("Delete every row of the translations table?", MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, Text) <> MsgBoxResult.Yes Then Exit Sub
        AdminDb.ExecuteNonQuery("DELETE FROM Translations")
        slStatus.Text = "Translation table emptied"
    End Sub

    ''' <summary>
    ''' For the forms ticked on the maintenance tab: rows of the picked language whose control the
    ''' form no longer has, and English rows not yet translated.
    ''' </summary>
    Private Sub cmdCheck_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCheck.Click
        lvIntegrityProbs.Items.Clear()
        Dim LID As String = LanguageOf(cbo_Languages2)
        For Each lvi As ListViewItem In lvForms.Items
            If Not lvi.Checked Then Continue For
            Dim f As Form = GetForm(lvi.Text)
            If f Is Nothing Then Continue For
            Try
                Dim parameters As New List(Of SQLiteParameter) From {New SQLiteParameter("@form", lvi.Text), New SQLiteParameter("@lid", If(LID = "", "en", LID))}
                Using rdr As SQLiteDataReader = AdminDb.ExecuteQuery("SELECT ControlName, ControlType, TextValue FROM Translations WHERE ContainerName = @form AND LanguageID = @lid", parameters)
                    While rdr.Read()
                        Dim controlName As String = NullsOk(rdr(0))
                        Dim type As String = NullsOk(rdr(1))
                        If type = "Form" OrElse type = "dictmsgs" OrElse type = "ColumnHeader" OrElse type.Contains("Item") OrElse type = "ToolStripStatusLabel" OrElse type = "DataGridViewTextBoxColumn" Then Continue While
                        If f.Controls.Find(controlName, True).Length = 0 Then
                            Dim item As ListViewItem = lvIntegrityProbs.Items.Add(lvi.Text & "." & controlName)
                            item.SubItems.Add(type)
                            item.SubItems.Add(NullsOk(rdr(2)))
                            item.SubItems.Add("Control not on the form")
                        End If
                    End While
                End Using
            Finally
                If lvi.Text <> "Log" Then f.Dispose()
            End Try
        Next
        slStatus.Text = CStr(lvIntegrityProbs.Items.Count) & " issues"
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdHelp.Click
        MsgBox("Maintenance: tick forms and Create English to store their texts." & vbNewLine &
               "Export writes the English texts with a column for the translation; fill column J and Import it for the language." & vbNewLine &
               "Edit Translations changes single texts; Diagnostics lists rows whose control is gone.", MsgBoxStyle.Information, Text)
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        Close()
    End Sub

    Private Sub ControlLabels_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            SaveEdits()
            SaveFormPosition(Me, "", "")
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

#End Region

End Class
End Namespace
