' Applies translated captions and tooltips to a form's controls and menus from the Translations
' table, keyed by form name and preferred language. SetLocalStrings reads each row and dispatches
' it by ControlType to a setter. First, GetParents walks the row's Parent chain through GetParent
' until it reaches the form. The Parents array and the returned depth tell the setters how many
' nested Controls collections to descend through, at most five levels. Setter failures come back
' as -1 or are swallowed, so one bad row never stops the rest.
Namespace AlleRel.Net
Module Localization
    Public Sub SetLocalStrings(xForm As Form, Optional Force As Boolean = False)
        Dim strSQL As String
        Dim LanguageID As String
        Dim MenuItemStrip As MenuStrip
        Dim ContextMenuStripItem As ContextMenuStrip
        Dim Parents(5) As String
        Dim i As Short

        ' English is treated as the built-in language, so nothing is loaded for it unless Force is
        ' set.
        LanguageID = GetCYRETECSetting("Preferred Language", "en")
        If LanguageID = "en" And Force = False Then Exit Sub
        strSQL = "SELECT ROWID,* FROM Translations WHERE ContainerName = '" & Replace(xForm.Name, "'", "''") & "' AND LanguageID = '" & Replace(LanguageID, "'", "''") & "'"

        Using rstTxt As SQLite.SQLiteDataReader = AlleRelCommon.AdminDb.ExecuteQuery(strSQL)
            ' An empty result for a non-English language ends the call before any row is read.
            If Not rstTxt.HasRows And LanguageID <> "en" Then Exit Sub

            While rstTxt.Read()
                ' Any exception in a row is swallowed here, including a Parents index beyond 5 for
                ' hierarchies deeper than the array allows. That row is skipped and the loop
                ' continues.
                Try
                    For i = 1 To 5
                        ' clear out old parents before the next row
                        Parents(i) = Nothing
                    Next
                    ' The returned depth i is passed on as Num to the SetControlStr family. It
                    ' selects how many parent names to chain through.
                    i = GetParents(Parents, rstTxt("ROWID"), rstTxt("ContainerName"), rstTxt("Parent"), xForm.Name)

                    Select Case rstTxt("ControlType")

                        Case "dictmsgs"
                            ' The Msg property is set with ControlName as its index argument, so a
                            ' row stores TextValue under that key on the form.
                            CallByName(xForm, "Msg", CallType.Set, rstTxt("ControlName"), rstTxt("TextValue"))

                        Case "ToolStripMenuItem"
                            ' For menu rows, the Parent column names the MenuStrip control
                            ' directly on the form. Top-level items are matched by name, and each
                            ' item's drop-downs are searched recursively as well.
                            MenuItemStrip = xForm.Controls.Item(rstTxt("Parent"))
                            For Each d As ToolStripMenuItem In MenuItemStrip.Items.OfType(Of ToolStripMenuItem)()
                                If d.Name = rstTxt("ControlName") Then
                                    Select Case rstTxt("PropertyType")
                                        Case "Text"
                                            d.Text = rstTxt("TextValue")
                                        Case "ToolTipText"
                                            d.ToolTipText = rstTxt("TextValue")
                                    End Select

                                End If
                                SetMenuItems(d, rstTxt("PropertyType"), rstTxt("ControlName"), rstTxt("TextValue"))

                            Next

                        Case "ContextMenuStripItem"
                            ' Context menu rows always use the form's own ContextMenuStrip,
                            ' whatever their Parent column says.
                            ContextMenuStripItem = xForm.ContextMenuStrip

                            For Each d As ToolStripMenuItem In ContextMenuStripItem.Items.OfType(Of ToolStripMenuItem)()
                                If d.Name = rstTxt("ControlName") Then
                                    Select Case rstTxt("PropertyType")
                                        Case "Text"
                                            d.Text = rstTxt("TextValue")
                                        Case "ToolTipText"
                                            d.ToolTipText = rstTxt("TextValue")
                                    End Select
                                End If
                                SetMenuItems(d, rstTxt("PropertyType"), rstTxt("ControlName"), rstTxt("TextValue"))

                            Next

                        Case "ComboBox", "RichTextBox", "PictureBox", "NumericUpDown", "HScrollBar", "CYRETECNumericUpDown", "TextBox"
                            ' For these control types only tooltip rows are applied; Text rows are
                            ' ignored.
                            If rstTxt("PropertyType") = "ToolTipText" Then

                                SetControlStr(xForm, i, rstTxt("ControlName"), Parents, rstTxt("TextValue"), rstTxt("PropertyType"), rstTxt("ControlType"))
                            End If

                        Case "Button"
                            SetControlStr(xForm, i, rstTxt("ControlName"), Parents, rstTxt("TextValue"), rstTxt("PropertyType"), rstTxt("ControlType"))

                        Case "AxXMMVBtn"
                            SetControlStrMVBtn(xForm, i, rstTxt("ControlName"), Parents, rstTxt("TextValue"), rstTxt("PropertyType"), rstTxt("ControlType"))

                        ' Rows for these container types are accepted but change nothing.
                        Case "ListView", "TabControl", "DateTimePicker", "Panel", "TableLayoutPanel", "DataGridView", "ContextMenuStrip"

                        Case "ColumnHeader"
                            ' Column headers are addressed by the numeric PIndex column, not by
                            ' name.
                            SetControlStrCol(xForm, i, rstTxt("PIndex"), Parents, rstTxt("TextValue"), rstTxt("PropertyType"), rstTxt("ControlType"))

                        Case "DataGridViewTextBoxColumn"
                            SetControlStrDGCol(xForm, i, rstTxt("ControlName"), Parents, rstTxt("TextValue"), rstTxt("PropertyType"), rstTxt("ControlType"))

                        Case "Form"
                            xForm.Text = rstTxt("TextValue")

                        Case "CheckBox", "Label", "TabPage", "GroupBox", "GroupBoxEx", "RadioButton", "ToolStripStatusLabel"
                            SetControlStr(xForm, i, rstTxt("ControlName"), Parents, rstTxt("TextValue"), rstTxt("PropertyType"), rstTxt("ControlType"))
                        Case Else

                    End Select
                Catch ex As Exception

                End Try
            End While
        End Using

    End Sub

    ''' <summary>
    ''' Recurses depth-first through every drop-down level. Each item whose Name matches gets its
    ''' Text or ToolTipText set, so duplicate names at different levels are all updated.
    ''' </summary>
    Public Sub SetMenuItems(ByVal mii As ToolStripMenuItem, ByVal PropertyType As String, ByVal ControlName As String, ByVal Value As String)
        For Each mi As ToolStripMenuItem In mii.DropDownItems.OfType(Of ToolStripMenuItem)()
            If mi.Name = ControlName Then
                Select Case PropertyType
                    Case "Text"
                        mi.Text = Value
                    Case "ToolTipText"
                        mi.ToolTipText = Value
                End Select
            End If
            SetMenuItems(mi, PropertyType, ControlName, Value)
        Next
    End Sub

    ''' <summary>
    ''' Resolves the type name as given first. Failing that, it retries with the "AlleRel.Net."
    ''' prefix, ignoring case and throwing if the type still cannot be found. Only a failure while
    ''' constructing the instance is caught, and it returns Nothing.
    ''' </summary>
    Public Function GetForm(ByVal Formname As String) As Form
        Dim obj As System.Type
        Dim objForm As Object
        obj = System.Type.GetType(Formname)
        If obj Is Nothing Then
            obj = System.Type.GetType("AlleRel.Net." & Formname, True, True)
        End If

        Try
            objForm = Activator.CreateInstance(obj)   'Here, we are creating the instance of the formname provided as argument.
        Catch ex As Exception
            objForm = Nothing ' return nothing if error
        End Try
        Return objForm
    End Function
    Public Function PropertyExistsByName(ByVal fm As Form, ByVal PropertyName As String) As Boolean
        Try
            ' GetProperty throws when more than one property matches the name; that case is
            ' reported as False.
            Return fm.GetType().GetProperty(PropertyName) IsNot Nothing
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Fills Parents from index 1 with the nearest container, then each further ancestor, ending
    ''' with the form name. It returns the number of entries filled. For example, a control on panel
    ''' pnl inside group box grp on form frmX gives Parents = {pnl, grp, frmX} and returns 3. A
    ''' control sitting directly on the form returns 1.
    ''' </summary>
    Public Function GetParents(ByRef Parents As String(), ByVal rowid As Long, ByVal ContainerName As String, ByVal xParent As String, ParentForm As String) As Short
        Dim p As String = ""
        Dim i As Short = 1
        Dim z As Long = 0

        Parents(1) = xParent
        If xParent = ParentForm Then Return 1
        i = i + 1
        z = rowid
        ' The loop continues while GetParent returns a nonzero ROWID. A zero return ends it after
        ' the current name has been stored.
        While z
            z = GetParent(z, p)
            If p = ParentForm Then
                Parents(i) = p
                Exit While
            Else
                Parents(i) = p
                i += 1
            End If
        End While
        Return i
    End Function

    ''' <summary>
    ''' Given the ROWID of a row, it finds the row whose ControlName equals that row's Parent in the
    ''' same container and language. It puts that row's Parent in Parent and returns its ROWID. A
    ''' row that names itself as parent returns 0 with Parent set to its own name. When no parent
    ''' row exists, it returns 0 and leaves Parent unchanged.
    ''' </summary>
    Public Function GetParent(ByVal rowid As Long, ByRef Parent As String) As Long
        Dim strSQL As String
        strSQL = "Select ROWID,* FROM Translations WHERE ROWID = " & rowid

        Using rstTxt As SQLite.SQLiteDataReader = AlleRelCommon.AdminDb.ExecuteQuery(strSQL)
            rstTxt.Read()
            If rstTxt("ControlName") = rstTxt("Parent") Then
                Parent = rstTxt("Parent")
                Return 0
            End If

            strSQL = "Select ROWID,* FROM Translations WHERE ContainerName='" & Replace(rstTxt("ContainerName").ToString(), "'", "''") & "' AND LanguageID='" & Replace(rstTxt("LanguageID").ToString(), "'", "''") & "' AND ControlName='" & Replace(rstTxt("Parent").ToString(), "'", "''") & "'"

            Using rstPar As SQLite.SQLiteDataReader = AlleRelCommon.AdminDb.ExecuteQuery(strSQL)
                If rstPar.Read() Then
                    Parent = rstPar("Parent")
                    Return rstPar("ROWID")
                End If
                Return 0
            End Using
        End Using

    End Function

    ''' <summary>
    ''' Num is the GetParents depth. Parents are chained from the outermost inward: Num=3 resolves
    ''' xForm.Controls(xParents(2)).Controls(xParents(1)).Controls(Control). A Num outside 1 to 5,
    ''' or a Prop other than Text or ToolTipText, changes nothing and still returns 0.
    ''' </summary>
    Public Function SetControlStr(ByVal xForm As Form, ByVal Num As Short, ByVal Control As String, ByVal xParents() As String, ByVal Setstr As String, ByVal Prop As String, ByVal ControlType As String) As Short
        Try
            Select Case Prop
                Case "Text"
                    Select Case Num
                        Case 1
                            xForm.Controls(Control).Text = Setstr
                        Case 2
                            xForm.Controls(xParents(1)).Controls(Control).Text = Setstr
                        Case 3
                            xForm.Controls(xParents(2)).Controls(xParents(1)).Controls(Control).Text = Setstr
                        Case 4
                            xForm.Controls(xParents(3)).Controls(xParents(2)).Controls(xParents(1)).Controls(Control).Text = Setstr
                        Case 5
                            xForm.Controls(xParents(4)).Controls(xParents(3)).Controls(xParents(2)).Controls(xParents(1)).Controls(Control).Text = Setstr
                    End Select
                Case "ToolTipText"
                    Select Case Num
                        Case 1
                            ' Tooltips are set through the form's ToolTipText property, with the
                            ' target control passed as its index argument.
                            CallByName(xForm, "ToolTipText", CallType.Set, xForm.Controls(Control), Setstr)

                        Case 2
                            CallByName(xForm, "ToolTipText", CallType.Set, xForm.Controls(xParents(1)).Controls(Control), Setstr)
                        Case 3
                            CallByName(xForm, "ToolTipText", CallType.Set, xForm.Controls(xParents(2)).Controls(xParents(1)).Controls(Control), Setstr)
                        Case 4
                            CallByName(xForm, "ToolTipText", CallType.Set, xForm.Controls(xParents(3)).Controls(xParents(2)).Controls(xParents(1)).Controls(Control), Setstr)
                        Case 5
                            CallByName(xForm, "ToolTipText", CallType.Set, xForm.Controls(xParents(4)).Controls(xParents(3)).Controls(xParents(2)).Controls(xParents(1)).Controls(Control), Setstr)

                    End Select
            End Select

            ' 0 means the lookup and assignment succeeded. Any missing control along the chain
            ' throws and yields -1 below, and SetLocalStrings ignores both values.
            Return 0

        Catch ex As Exception
            Return (-1)
        End Try
    End Function

    ''' <summary>
    ''' Uses the same depth-based lookup as SetControlStr, but only down to the ListView itself.
    ''' ColNum indexes its Columns collection by position.
    ''' </summary>
    Public Function SetControlStrCol(ByVal xForm As Form, ByVal Num As Short, ByVal ColNum As Short, ByVal xParents() As String, ByVal Setstr As String, ByVal Prop As String, ByVal ControlType As String) As Short
        Dim objLV As New ListView
        Try

            Select Case Num
                Case 2
                    objLV = xForm.Controls(xParents(1))
                Case 3
                    objLV = xForm.Controls(xParents(2)).Controls(xParents(1))
                Case 4
                    objLV = xForm.Controls(xParents(3)).Controls(xParents(2)).Controls(xParents(1))
                Case 5
                    objLV = xForm.Controls(xParents(4)).Controls(xParents(3)).Controls(xParents(2)).Controls(xParents(1))
                Case 1
                    'Do nothing
            End Select

            ' A ColNum past the last column throws and the function returns -1.
            objLV.Columns.Item(ColNum).Text = Setstr

            Return 0
        Catch ex As Exception
            Return (-1)
        End Try
    End Function


    ''' <summary>
    ''' Uses the same depth-based lookup of the grid as SetControlStrCol. Columns are then addressed
    ''' by name.
    ''' </summary>
    Public Function SetControlStrDGCol(ByVal xForm As Form, ByVal Num As Short, ByVal ColName As String, ByVal xParents() As String, ByVal Setstr As String, ByVal Prop As String, ByVal ControlType As String) As Short
        Dim objLV As New DataGridView
        Try

            Select Case Num
                Case 2
                    objLV = xForm.Controls(xParents(1))
                Case 3
                    objLV = xForm.Controls(xParents(2)).Controls(xParents(1))
                Case 4
                    objLV = xForm.Controls(xParents(3)).Controls(xParents(2)).Controls(xParents(1))
                Case 5
                    objLV = xForm.Controls(xParents(4)).Controls(xParents(3)).Controls(xParents(2)).Controls(xParents(1))
                Case 1
                    'Do nothing
            End Select

            ' Grid columns are matched by name and their HeaderText or ToolTipText is set.
            If Prop = "ToolTipText" Then
                objLV.Columns.Item(ColName).ToolTipText = Setstr
            Else
                objLV.Columns.Item(ColName).HeaderText = Setstr
            End If

            Return 0
        Catch ex As Exception
            Return (-1)
        End Try

    End Function

    ''' <summary>
    ''' Uses the same depth-based lookup as SetControlStr, ending at the button control named by
    ''' Control.
    ''' </summary>
    Public Function SetControlStrMVBtn(ByVal xForm As Form, ByVal Num As Short, ByVal Control As String, ByVal xParents() As String, ByVal Setstr As String, ByVal Prop As String, ByVal ControlType As String) As Short
        Dim ActBtn As New AxMMVARILib.AxXMMVBtn
        Try
            Select Case Num
                Case 1
                    ActBtn = xForm.Controls(Control)
                Case 2
                    ActBtn = xForm.Controls(xParents(1)).Controls(Control)
                Case 3
                    ActBtn = xForm.Controls(xParents(2)).Controls(xParents(1)).Controls(Control)
                Case 4
                    ActBtn = xForm.Controls(xParents(3)).Controls(xParents(2)).Controls(xParents(1)).Controls(Control)
                Case 5
                    ActBtn = xForm.Controls(xParents(4)).Controls(xParents(3)).Controls(xParents(2)).Controls(xParents(1)).Controls(Control)
            End Select
            ' ToolTipText rows go through the form's ToolTipText property; other rows set the caption.
            If Prop = "ToolTipText" Then
                CallByName(xForm, "ToolTipText", CallType.Set, ActBtn, Setstr)
            Else
                ActBtn.Caption = Setstr
            End If
            Return 0
        Catch ex As Exception
            Return (-1)
        End Try
    End Function

End Module
End Namespace
