' Builds and fills the configuration form when it loads. It reads the language codes found in the
' Translations table into the language combo, then styles the antenna grid and binds it to the
' antenna table. It then creates rows of port, radio, digital, CW, Set-button and TCP-address
' controls at runtime, one row per index, and fills their lists. Each column takes its x position
' from the first control of the column to its left, so the build order matters. Last it sets the
' mode controls from ModeClass, reads the current settings, fills the controls from
' newCYRETECPorts and sets formload to True.
Imports System.Data.SQLite
Namespace AlleRel.Net
    Partial Friend Class Configurer
        Inherits System.Windows.Forms.Form

#Disable Warning IDE1006 ' Naming Styles
        Private Sub Configurer_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
#Enable Warning IDE1006 ' Naming Styles
            ' Loop index shared by every build loop below. It is a Short, so the counts it runs to
            ' must stay within the Short range.
            Dim i As Short
            Dim PortCount As Short = 0
            ' Y offset of the first control row inside Frame1. Every row position below is this
            ' value plus (row - 1) times the row pitch.
            Dim NxtLPT As Short = 21
            Dim shortName As String = ""
            ' The serial port names are read before the Try, so an exception here is not handled
            ' by the Catch blocks at the end.
            Dim ports() As String = SafeSerialPort.GetPortNames()
            Dim sp() As String
            Dim SelectedLanguage As String = ""
            Dim rs As SQLiteDataReader = Nothing
            Dim sql As String
            Dim LanguageList As New List(Of String)
            cbo_Languages.Items.Clear()

            sql = "SELECT DISTINCT LanguageID FROM Translations"

            ' The query also runs outside the Try, and the reader is closed only if the loop
            ' finishes normally.
            rs = AdminDb.ExecuteQuery(sql)
            ' "en" is added first and skipped inside the loop, so it appears once even when the
            ' table holds no English rows. DISTINCT keeps the other codes unique.
            LanguageList.Add("en")
            Do While rs.Read
                If rs("LanguageID") <> "en" Then LanguageList.Add(CStr(rs("LanguageID")))
            Loop
            rs.Close()


            ' Populate the combo box with the installed languages

            For Each c As Globalization.CultureInfo In Globalization.CultureInfo.GetCultures(Globalization.CultureTypes.AllCultures)
                ' Only neutral cultures whose Name is exactly two letters pass this test, so a
                ' code such as "en" matches once and regional cultures like "en-GB" are ignored.
                If c.IsNeutralCulture And
                Len(c.TwoLetterISOLanguageName) = 2 And
                Len(c.Name) = 2 Then
                    If LanguageList.Contains(c.TwoLetterISOLanguageName) Then

                        cbo_Languages.Items.Add(New Mylist(c.EnglishName, c.TwoLetterISOLanguageName))
                        ' The saved preferred language, or "en" when none is stored, picks the
                        ' entry to preselect by its English name. The setting is read again for
                        ' each matching culture.
                        If c.TwoLetterISOLanguageName = GetCYRETECSetting("Preferred Language", "en") Then SelectedLanguage = c.EnglishName
                    End If
                End If
            Next

            ' FindString matches on display text, which is the culture's EnglishName that
            ' SelectedLanguage holds.
            cbo_Languages.SelectedIndex = cbo_Languages.FindString(SelectedLanguage)
            SetLocalStrings(Me, False)
            ' Cleared after the combo's selection is set, so the flag ends False whatever the
            ' selection change above did to it.
            LanguagesDirty = False
            Icon = Station.EntryWindowFor(1).Icon

            Try

                ' A Boolean True converts to Short -1, and Math.Abs turns it into 1, which is
                ' CheckState.Checked. False gives 0, which is Unchecked.
                StartRotorProgram.CheckState = Math.Abs(CType(N1MMIF.IsStartRotorProgram, Short))
                FixedDirectionalAutoSelect.CheckState = Math.Abs(CType(N1MMIF.IsFixedDirectionalAutoSelect, Short))
                AppStyler = AppStyles
                ' formload stays False while the controls are built and filled, and becomes True
                ' only near the end of the Try, after the settings have been applied.
                formload = False


                InitializeBroadcast()
                ant_dt = GetAntennaDataTable()

                RestoreFormPosition(Me, "", "")

                With AntennaDataGridView
                    .AllowUserToOrderColumns = False
                    .AllowUserToResizeRows = False
                    .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                    .RowHeadersVisible = False
                    .RowsDefaultCellStyle.BackColor = AppStyles.GridMainColor
                    .AlternatingRowsDefaultCellStyle.BackColor = AppStyles.GridAlternateColor
                    .ForeColor = AppStyles.GridForeColor
                    .BackgroundColor = AppStyles.GridMainColor
                    .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.None
                    .Font = AppStyles.SmallFont
                    .GridColor = Color.Blue
                    .BorderStyle = BorderStyle.Fixed3D
                    ' The columns are generated from ant_dt when DataSource is set. The width and
                    ' header settings that follow must therefore come after this line, and the
                    ' table needs at least six columns for index 5 to exist.
                    .DataSource = ant_dt
                    .Columns(0).Width = 50
                    .Columns(3).Width = 120
                    .Columns(4).Width = 60
                    .Columns(5).Width = 80


                    .Columns(2).HeaderText = "Bands (1.8, 3.5, 7, 14,...)"
                    .Columns(3).HeaderText = "Rotor Description"
                End With

                RadioCombo = New ComboBoxCollection(Me)
                ComPortCombo = New ComboBoxCollection(Me)
                DigitalCheckBox = New CheckBoxCollection(Me)
                CWCheckBox = New CheckBoxCollection(Me)
                DialogCommandButton = New CommandButtonCollection(Me)
                DescriptionLabel = New LabelCollection(Me)
                TCPAddress = New TextBoxCollection(Me)

                ' Each collection gets a hidden element at index 0 first. The visible controls
                ' created in the loops then sit at indexes 1 to N, matching the radio or port
                ' number.
                RadioCombo.AddNewBox()
                RadioCombo(0).Visible = False
                ComPortCombo.AddNewBox()
                ComPortCombo(0).Visible = False
                DigitalCheckBox.AddNewBox()
                DigitalCheckBox(0).Visible = False
                CWCheckBox.AddNewBox()
                CWCheckBox(0).Visible = False
                DialogCommandButton.AddNewBox()
                DialogCommandButton(0).Visible = False
                DescriptionLabel.AddNewBox()
                DescriptionLabel(0).Visible = False
                TCPAddress.AddNewBox()
                TCPAddress(0).Visible = False
                Dim pad As New System.Drawing.Size(100, 22)
                Dim pad2 As New System.Drawing.Size(80, 22)
                Dim radiobuttonsize As New System.Drawing.Size(15, 15)
                Dim tcpsize As New System.Drawing.Size(150, 20)
                Dim font As New Font("Arial", 8)

                ' Builds one row per radio, each with a port combo, a radio combo and a digital
                ' checkbox. The row pitch is the height of RadioCombo(1) plus 2. For example, with
                ' a height of 21 the third row sits at y = 21 + 2 * 23 = 67.
                For i = 1 To numradioboxes

                    RadioCombo.AddNewBox()
                    Me.Frame1.Controls.Add(RadioCombo(i))

                    RadioCombo(i).Size = pad
                    RadioCombo(i).Font = font
                    RadioCombo(i).RightToLeft = System.Windows.Forms.RightToLeft.No
                    RadioCombo(i).TabStop = True
                    ' At i = 1 the offset term is multiplied by zero, and RadioCombo(1) already
                    ' exists because it was added just above. Later rows reuse its height.
                    RadioCombo(i).Location = New System.Drawing.Point(100, NxtLPT + (i - 1) * (RadioCombo(1).Height + 2))
                    ' The tooltip text is looked up by key through the form's default property.
                    ToolTip1.SetToolTip(RadioCombo(i), Me("CKCOMPORTUSED"))
                    RadioCombo(i).AccessibleName = "Radio " & CStr(i)
                    ' Tab indexes are grouped in blocks of 20 per row: port 20i, radio 20i+1,
                    ' digital 20i+2, CW 20i+3, Set button 20i+4. This makes Tab move across a row
                    ' before it moves down.
                    RadioCombo(i).TabIndex = i * 20 + 1

                    ComPortCombo.AddNewBox()
                    Me.Frame1.Controls.Add(ComPortCombo(i))

                    ComPortCombo(i).Size = pad2
                    ComPortCombo(i).Font = font
                    ComPortCombo(i).RightToLeft = System.Windows.Forms.RightToLeft.No
                    ComPortCombo(i).TabStop = True
                    ComPortCombo(i).Location = New System.Drawing.Point(6, NxtLPT + (i - 1) * (RadioCombo(1).Height + 2))
                    ComPortCombo(i).AccessibleName = "Port for Radio " & CStr(i)
                    ToolTip1.SetToolTip(ComPortCombo(i), Me("SETCOMPORTUSED"))
                    ComPortCombo(i).TabIndex = i * 20

                    DigitalCheckBox.AddNewBox()
                    Me.Frame1.Controls.Add(DigitalCheckBox(i))
                    DigitalCheckBox(i).Size = radiobuttonsize
                    DigitalCheckBox(i).Font = font
                    DigitalCheckBox(i).RightToLeft = System.Windows.Forms.RightToLeft.No
                    DigitalCheckBox(i).TabStop = True
                    ' The x position chains from the first radio combo's right edge plus 8. If
                    ' RadioCombo(1) is resized or moved, every column to its right moves with it.
                    DigitalCheckBox(i).Location = New System.Drawing.Point(RadioCombo(1).Left + RadioCombo(1).Width + 8, NxtLPT + (i - 1) * (RadioCombo(1).Height + 2))
                    DigitalCheckBox(i).AccessibleName = "Digital checkbox for Radio " & CStr(i)
                    DigitalCheckBox(i).TabIndex = i * 20 + 2
                    ToolTip1.SetToolTip(DigitalCheckBox(i), Me("CKIFDI"))

                    AddHandler RadioCombo(i).SelectedIndexChanged, AddressOf RadioCombo_SelectedIndexChanged
                    AddHandler ComPortCombo(i).SelectedIndexChanged, AddressOf ComPortCombo_SelectedIndexChanged
                    AddHandler DigitalCheckBox(i).CheckedChanged, AddressOf DigitalCheckBox_CheckChanged

                Next
                ' Builds the CW column, which can be longer than the radio column. Boxes 1 to 8
                ' are named for radios and boxes 9 and up for LPT ports 1, 2 and so on (i - 8).
                For i = 1 To numcwboxes
                    CWCheckBox.AddNewBox()
                    Me.Frame1.Controls.Add(CWCheckBox(i))
                    CWCheckBox(i).Size = radiobuttonsize
                    CWCheckBox(i).Font = font
                    CWCheckBox(i).RightToLeft = System.Windows.Forms.RightToLeft.No
                    CWCheckBox(i).TabStop = True
                    CWCheckBox(i).TabIndex = i * 20 + 3
                    If i < 9 Then
                        CWCheckBox(i).AccessibleName = "CW Checkbox for Radio " & CStr(i)
                    Else
                        CWCheckBox(i).AccessibleName = "CW Checkbox for LPT port " & CStr(i - 8)
                    End If
                    CWCheckBox(i).Location = New System.Drawing.Point(DigitalCheckBox(1).Left + DigitalCheckBox(1).Width + 10, NxtLPT + (i - 1) * (RadioCombo(1).Height + 2))
                    ToolTip1.SetToolTip(CWCheckBox(i), Me("CKIFWKSERIAL"))
                    AddHandler CWCheckBox(i).CheckedChanged, AddressOf CWCheckBox_CheckChanged

                Next

                ' These lines read CWCheckBox(9) to (11), so numcwboxes must be at least 11. They
                ' align the three LPT row labels with those boxes.
                _Label1_8.Top = CWCheckBox(9).Top
                _Label1_9.Top = CWCheckBox(10).Top
                _Label1_10.Top = CWCheckBox(11).Top

                Dim size As New System.Drawing.Size(41, 19)
                ' Set buttons follow the CW column's numbering: 1 to 8 for radios, 9 and up for
                ' LPT ports.
                For i = 1 To numdialogbuttons

                    DialogCommandButton.AddNewBox()
                    Me.Frame1.Controls.Add(DialogCommandButton(i))
                    DialogCommandButton(i).Size = size
                    DialogCommandButton(i).Height = (RadioCombo(1).Height + 2)
                    DialogCommandButton(i).Font = font
                    DialogCommandButton(i).RightToLeft = System.Windows.Forms.RightToLeft.No
                    DialogCommandButton(i).TabStop = True
                    DialogCommandButton(i).TabIndex = i * 20 + 4
                    ' The buttons are made one row pitch tall and shifted up 5 pixels from the row
                    ' baseline, so they cover the row's combos vertically.
                    DialogCommandButton(i).Location = New System.Drawing.Point(CWCheckBox(1).Left + CWCheckBox(1).Width + 30, (NxtLPT - 5) + (i - 1) * (RadioCombo(1).Height + 2))
                    DialogCommandButton(i).Text = "Set "
                    ToolTip1.SetToolTip(DialogCommandButton(i), Me("SETPORTPARAMS"))
                    If i < 9 Then
                        DialogCommandButton(i).AccessibleName = "Set button for Radio " & CStr(i)
                    Else
                        DialogCommandButton(i).AccessibleName = "Set button for LPT " & CStr(i - 8)
                    End If
                    AddHandler DialogCommandButton(i).Click, AddressOf DialogCommandButton_OnClick

                Next

                For i = 1 To numradioboxes

                    TCPAddress.AddNewBox()
                    Me.Frame1.Controls.Add(TCPAddress(i))
                    TCPAddress(i).Size = tcpsize
                    TCPAddress(i).Height = (RadioCombo(1).Height + 2)
                    TCPAddress(i).Font = font
                    TCPAddress(i).RightToLeft = System.Windows.Forms.RightToLeft.No
                    TCPAddress(i).TabStop = True
                    ' This shares 20i+4 with the Set button of the same row, so tab order between
                    ' the two depends on the order in which they were added.
                    TCPAddress(i).TabIndex = i * 20 + 4
                    ' The TCP column is positioned from the first Set button, so the Set buttons
                    ' must exist before this loop runs.
                    TCPAddress(i).Location = New System.Drawing.Point(DialogCommandButton(1).Left + DialogCommandButton(1).Width + 20, (NxtLPT) + (i - 1) * (RadioCombo(1).Height + 2))
                    TCPAddress(i).Text = ""
                    TCPAddress(i).AccessibleName = "TCP IP Address and Port for Radio " & CStr(i)

                    TCPAddress(i).Enabled = True
                    ToolTip1.SetToolTip(TCPAddress(i), Me("TCPADDRESS"))
                    AddHandler TCPAddress(i).TextChanged, AddressOf TCPAddress_TextChanged

                Next

                For i = 1 To numdialogbuttons
                    DescriptionLabel.AddNewBox()
                    ' Description labels go on the tab page rather than in Frame1, just right of
                    ' the frame's edge. Their y is 19 + i * pitch, using i rather than i - 1, so
                    ' label 1 sits one pitch below the first row's baseline.
                    _SSTab1_TabPage0.Controls.Add(DescriptionLabel(i))

                    DescriptionLabel(i).AutoSize = True
                    DescriptionLabel(i).Font = font
                    DescriptionLabel(i).RightToLeft = System.Windows.Forms.RightToLeft.No
                    DescriptionLabel(i).TabStop = False
                    DescriptionLabel(i).Location = New System.Drawing.Point(Me.Frame1.Left + Me.Frame1.Width + 1, (NxtLPT - 2) + (i * (RadioCombo(1).Height + 2)))
                    DescriptionLabel(i).Text = ""
                    DescriptionLabel(i).Visible = True
                    DescriptionLabel(i).Width = 295

                Next
                ' The sort is a string sort, so {"COM3", "COM10", "COM1"} becomes COM1, COM10,
                ' COM3, and the combo lists ports in that order.
                Array.Sort(ports)


                For i = 1 To numradioboxes

                    ComPortCombo(i).Items.Clear()
                    ' Each port combo always starts with None (value 0) at position 0 and TCP
                    ' (value 1000) at position 1. Real ports are added from position 2, tracked by
                    ' PortCount.
                    Call ComboBoxAddChange(0, ComPortCombo(i), "None", 0)
                    Call ComboBoxAddChange(1, ComPortCombo(i), "TCP", 1000)
                    PortCount = 2
                    For Each shortName In ports
                        If Strings.Left(shortName, 3) = "COM" Then
                            ' Only names whose last three characters are not numeric are kept.
                            ' "COM12" ends in "M12" and is kept, while a three-digit name such as
                            ' "COM123" ends in "123" and is skipped.
                            If Not IsNumeric(Strings.Right(shortName, 3)) Then
                                ' Splitting on "M" leaves the port number in sp(1). For example,
                                ' "COM12" gives "CO" and "12", and "12" becomes the entry's value.
                                sp = shortName.Split(CChar("M"))
                                If IsNumeric(sp(1)) Then
                                    Call ComboBoxAddChange(PortCount, ComPortCombo(i), shortName, sp(1))
                                    PortCount = PortCount + 1
                                End If
                            End If
                        End If
                    Next

                Next

                ' The column headers above Frame1 are lined up with the runtime-built first row,
                ' so they have to be placed after those controls exist.
                PortLabel.Top = Frame1.Top
                PortLabel.Left = Frame1.Left + ComPortCombo(1).Left + 2
                RadioLabel.Top = PortLabel.Top
                RadioLabel.Left = Frame1.Left + RadioCombo(1).Left + 2
                DigitalLabel.Top = PortLabel.Top

                DigitalLabel.Left = Frame1.Left + DigitalCheckBox(1).Left - 7
                CWOtherLabel.Top = PortLabel.Top
                CWOtherLabel.Left = Frame1.Left + CWCheckBox(1).Left - 5
                DetailsLabel.Top = PortLabel.Top
                DetailsLabel.Left = Frame1.Left + DialogCommandButton(1).Left + 2
                TCPAddrLabel.Top = PortLabel.Top
                TCPAddrLabel.Left = DetailsLabel.Left + 70

                For i = 1 To numradioboxes

                    ' PortCount restarts at 0 for each radio, so each radio combo is filled in the
                    ' same order from the first position.
                    PortCount = 0
                    RadioCombo(i).Items.Clear()
                    ' The second number is a per-model code and is not in display order. For
                    ' example, TS-2000 (130) follows TS-990 (145). Entries appear in the order of
                    ' these calls.
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "None", 0)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "Alinco DX-77", 90)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "Kenwood", 100)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "Kenwood-Slow", 101)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "TS-480", 118)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "TS-590", 120)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "TS-890", 125)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "TS-940", 140)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "TS-990", 145)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "TS-2000", 130)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "Elecraft K2", 180)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "Elecraft K3", 181)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "Elecraft KX3", 182)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "Elecraft K4", 183)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "ExpertSDR", 190)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "Flex", 551)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "Flex5000 RX2", 550)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "FLEX-6000 Series", 552)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "FTX-1", 203)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "FTDX10", 201)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "FT-80C", 204)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "FT-100", 200)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "FTDX101D", 250)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "FT-450", 202)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "FT-710", 206)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "FT-757GXII", 205)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "FT-817", 210)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "FT-840", 215)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "FT-847", 220)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "FT-857", 225)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "FT-890", 230)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "FT-891", 231)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "FT-897", 233)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "FT-900", 235)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "FT-920", 237)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "FT-950", 240)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "FT-990", 242)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "FT-991", 243)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "FT-991A", 244)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "FT-1000", 255)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "FT-1000MP", 256)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "FTDX-1200", 270)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "FT-2000", 272)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "FTDX-3000", 283)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "FTDX-5000", 285)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "FTDX-9000", 290)
                    ' Only when Station.MyCall equals one of these two values is one extra entry
                    ' added. Every later entry then sits one position further down, so a list
                    ' position alone does not identify the same model on all stations.
                    Select Case Station.MyCall

                        Case "CYRETEC", "SYDARIA"
                            Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "Hamlib", 55)
                    End Select
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-78", 312)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-703", 306)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-705", 311)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-706", 300)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-706MKII", 301)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-706MKIIG", 304)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-707", 307)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-718", 302)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-275", 303)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-475", 305)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-725", 308)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-726", 309)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-728", 310)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-735", 320)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-736", 330)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-737", 340)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-738", 341)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-746", 344)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-746PRO", 345)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-751", 350)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-756", 360)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-756PRO", 370)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-756PROII", 373)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-756PROIII", 374)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-761", 376)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-765", 380)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-775", 390)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-781", 395)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-821", 331)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-905", 351)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-910", 391)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-1275", 398)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-7000", 396)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-7100", 392)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-7200", 393)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-7300", 335)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-7300MK2", 336)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-7410", 346)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-7600", 394)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-7610", 399)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-7700", 381)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-7760", 400)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-7800", 397)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-7850-7851", 410)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-9100", 325)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "IC-9700", 460)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "TT Eagle-ArgonautVI", 510)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "TT Orion", 500)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "TT ArgonautV", 540)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "TT Jupiter", 520)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "Omni VI", 499)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "Omni VII", 525)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "RohdeSchwarz", 50)
                    Call ComboBoxAddChangeIncr(PortCount, RadioCombo(i), "Xiegu G90", 498)
                Next

                ' Opens the form on tab 8 when MsgOutput is True, and on the first tab otherwise.
                If MsgOutput = True Then
                    SSTab1.SelectedIndex = 8
                Else
                    SSTab1.SelectedIndex = 0
                End If
                mode_buttons = New RadioButtonCollection(Me)

                ' Creates nummodebuttons radio buttons, but the lines below set text and location
                ' for indexes 0 to 4 only. nummodebuttons must be at least 5.
                For i = 0 To nummodebuttons - 1

                    mode_buttons.AddNewButton()
                    Me.Frame14.Controls.Add(mode_buttons(i))
                    mode_buttons(i).Size = New Size(175, 19)
                    mode_buttons(i).Font = New Font("Arial", 8)
                    mode_buttons(i).RightToLeft = System.Windows.Forms.RightToLeft.No
                    mode_buttons(i).TabIndex = i
                    mode_buttons(i).TabStop = True
                Next i

                mode_buttons(0).Text = Me("RADIOMODEDEF")
                mode_buttons(0).Location = New Point(18, 27)
                mode_buttons(1).Text = Me("BANDPLAN")
                mode_buttons(1).Location = New Point(18, 45)
                mode_buttons(2).Text = Me("CONTESTBANDMODE")
                mode_buttons(2).Location = New Point(18, 63)
                mode_buttons(3).Text = Me("CONTESTRADIOMODE")
                mode_buttons(3).Location = New Point(18, 80)
                mode_buttons(4).Text = Me("ALWAYS")
                mode_buttons(4).Location = New Point(18, 97)

                With ModeClass
                    For i = 0 To mode_buttons.Count - 1
                        ' Checks the button whose index equals LogModeRule. If the rule is outside
                        ' 0 to Count - 1, no button is checked.
                        mode_buttons(i).Checked = (.LogModeRule = i)
                    Next i

                    ' The loop does not stop at the first match, so the last matching item wins.
                    ' If nothing matches, the combo keeps its current selection.
                    For i = 0 To LogModeCombo.Items.Count - 1
                        If .ForcedLogMode = LogModeCombo.Items(i) Then
                            LogModeCombo.SelectedIndex = i
                        End If

                    Next i

                    ' Combos 1 and 3 show the RTTY mode for index 1 and index 2, and combos 2 and
                    ' 4 show the CW mode for the same two indexes.
                    For i = 0 To RadioModeCombo1.Items.Count - 1
                        If .RTTYRadioMode(1) = RadioModeCombo1.Items(i) Then
                            RadioModeCombo1.SelectedIndex = i
                        End If
                    Next i

                    For i = 0 To RadioModeCombo2.Items.Count - 1
                        If .CWRadioMode(1) = RadioModeCombo2.Items(i) Then
                            RadioModeCombo2.SelectedIndex = i
                        End If
                    Next i
                    For i = 0 To RadioModeCombo3.Items.Count - 1
                        If .RTTYRadioMode(2) = RadioModeCombo3.Items(i) Then
                            RadioModeCombo3.SelectedIndex = i
                        End If
                    Next i
                    For i = 0 To RadioModeCombo4.Items.Count - 1
                        If .CWRadioMode(2) = RadioModeCombo4.Items(i) Then
                            RadioModeCombo4.SelectedIndex = i
                        End If
                    Next i
                End With
                ' GetCurrentSettings runs before newCYRETECPorts is made from CYRETECPorts, and
                ' the controls are then filled from newCYRETECPorts.
                GetCurrentSettings()
                newCYRETECPorts = CYRETECPorts.CopyFrom(CYRETECPorts)
                ' Filled only after GetCurrentSettings has run, as the comment above requires.
                SetControlsFrom(newCYRETECPorts)
                AppStyler_ColorsChanged()
                SetToolTipStyle(ToolTip1)
                ' Set after all controls are filled and styled, which closes the setup span that
                ' began when formload was cleared.
                formload = True
                ' Removing and re-adding the tab moves it to the last position among the tab
                ' pages.
                SSTab1.TabPages.Remove(WSJTJTDXSetup)
                SSTab1.TabPages.Add(WSJTJTDXSetup)
                IsGivePreferenceToPacketSpotModeCheckbox.Visible = True
                IsGivePreferenceToPacketSpotModeCheckbox.Checked = IsGivePreferenceToPacketSpotMode
                GBWinkeyRTTY.Visible = True
                RealTimeScoringCheckBox.Visible = True
                ' This group box is shown only while real-time scoring is on.
                GroupBox5.Visible = N1MMIF.IsRealTimeScoring

            Catch ex As InvalidCastException

                ' shortName holds the last port name the port loop reached, or its starting value
                ' if the cast failed before that loop ran. It is passed to HandleError together
                ' with the exception.
                Call HandleError(ex, , shortName)

            Catch ex As Exception
                ' Any other exception inside the Try stops the rest of the setup at the line where
                ' it was thrown.
                Call HandleError(ex)
            End Try


        End Sub

    End Class

End Namespace
