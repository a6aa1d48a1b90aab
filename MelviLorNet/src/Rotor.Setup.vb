' Builds a settings window at load time with sixteen rows, each holding a port label, a rotor-type
' drop-down and a description box, and fills them from Rotors.RotorFor. The OK handler checks
' every row before anything changes. UpdateRotor then copies each row's type and description into
' the matching Rotor, opens or closes its port and saves it. The controls live in three parallel
' collections indexed 1 to 16, and index 0 of each is created hidden so row numbers line up with
' indexes. IsFormLoaded is True only between the end of loading and a button starting to close the
' form, and it limits when the window position is saved.
Option Explicit On

Imports System
Imports System.Collections.Generic
Imports Microsoft.VisualBasic.PowerPacks
Imports System.ComponentModel
Imports System.Drawing
Imports Microsoft.Win32
Imports NorveNix

Friend Class Setup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Parallel collections: the same index in RotorType, Description and ComLabel is one row, and
    ''' row i is port i.
    ''' </summary>
    Dim RotorType As ComboBoxCollection
    Dim Description As TextBoxCollection
    Dim ComLabel As LabelCollection

    ''' <summary>
    ''' Guards Setup_Move, so position is not saved while Setup_Load is still moving the form into
    ''' place through RestoreFormPosition, or after a button has begun closing it.
    ''' </summary>
    Dim IsFormLoaded As Boolean = False

    ''' <summary>
    ''' Saves window position and closes without touching any Rotor, so any edits made in the rows
    ''' are discarded.
    ''' </summary>
    Private Sub CancelBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelBtn.Click

        SaveFormPosition(Me, "", "")

        IsFormLoaded = False
        Me.Close()
    End Sub

    Private Sub Setup_FormClosing1(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim i As Integer

        ' Walks rows 16 down to 0 and takes each control off the form; row 0 never got a handler
        ' in Setup_Load, so RemoveHandler is skipped for it.
        For i = 16 To 0 Step -1

            Me.Controls.Remove(RotorType(i))
            Me.Controls.Remove(Description(i))
            Me.Controls.Remove(ComLabel(i))
            If i = 0 Then Continue For
            RemoveHandler RotorType(i).SelectedIndexChanged, AddressOf RotorType_SelectedIndexChanged

        Next
    End Sub

    Private Sub Setup_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim i As Short
        Dim r As Rotor
        Dim top As Integer
        Dim Spacing As Integer

        RotorType = New ComboBoxCollection(Me)
        RotorType.AddNewBox()  'adds one to the collection but does not show up as we have not read this setting.
        RotorType(0).Visible = False
        Description = New TextBoxCollection(Me)
        Description.AddNewBox()
        Description(0).Visible = False
        ComLabel = New LabelCollection(Me)
        ComLabel.AddNewBox()
        ComLabel(0).Visible = False

        top = 55 'pixels from top of form to top of first box
        Spacing = 25 'between boxes

        RestoreFormPosition(Me, "", "")

        For i = 1 To 16  'max of 16 is allowed
            RotorType.AddNewBox()
            RotorType(i).Size = New System.Drawing.Size(94, 22)
            ' Each row sits Spacing pixels below the one before it; for example, row 3 is at 55 +
            ' 2 * 25 = 105 pixels.
            RotorType(i).Location = New System.Drawing.Point(64, top + ((i - 1) * Spacing))
            ' List positions match RotorTypeCode values (None = 0 through DCU = 12), because
            ' SelectedIndex is stored straight into Rotor.RotorType and read back from it, so both
            ' lists must keep the same order.
            RotorType(i).Items.AddRange(New Object() {"None", "RT-21", "M2 Orion", "Prosistel", "AlfaSpid", "Yaesu", "RC2800P-A", "Rotor-EZ", "AlfaSpid ROT2", "Prosistel C", "Prosistel D", "RC2800PX", "DCU"})
            ' DropDownList stops free typing, so SelectedIndex is either -1 or one of the listed
            ' positions.
            RotorType(i).DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            RotorType(i).Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            RotorType(i).BackColor = System.Drawing.SystemColors.Window
            RotorType(i).CausesValidation = True
            RotorType(i).Enabled = True
            RotorType(i).ForeColor = System.Drawing.SystemColors.WindowText
            RotorType(i).IntegralHeight = True
            RotorType(i).Cursor = System.Windows.Forms.Cursors.Default
            RotorType(i).RightToLeft = System.Windows.Forms.RightToLeft.No
            RotorType(i).Sorted = False
            RotorType(i).Visible = True
            RotorType(i).Name = "RotorType" & CStr(i)
            AddHandler RotorType(i).SelectedIndexChanged, AddressOf RotorType_SelectedIndexChanged

            Description.AddNewBox()
            Description(i).AutoSize = False
            Description(i).Size = New System.Drawing.Size(160, 19)
            Description(i).Location = New System.Drawing.Point(160, top + ((i - 1) * Spacing))
            Description(i).ScrollBars = System.Windows.Forms.ScrollBars.Vertical
            Description(i).Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Description(i).AcceptsReturn = True
            Description(i).TextAlign = System.Windows.Forms.HorizontalAlignment.Left
            Description(i).BackColor = System.Drawing.SystemColors.Window
            Description(i).CausesValidation = True
            Description(i).Enabled = True
            Description(i).ForeColor = System.Drawing.SystemColors.WindowText
            Description(i).HideSelection = True
            Description(i).ReadOnly = False
            Description(i).Cursor = System.Windows.Forms.Cursors.IBeam
            Description(i).Multiline = False
            Description(i).RightToLeft = System.Windows.Forms.RightToLeft.No
            Description(i).Visible = True
            Description(i).BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Description(i).Name = "Description" & CStr(i)
            ' Placeholder only; the second loop below overwrites the text for every row.
            Description(i).Text = "NoName"

            ComLabel.AddNewBox()
            ComLabel(i).Text = "Com" & CStr(i)
            ComLabel(i).Size = New System.Drawing.Size(49, 17)
            ComLabel(i).Location = New System.Drawing.Point(8, top + ((i - 1) * Spacing))
            ComLabel(i).Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            ComLabel(i).TextAlign = System.Drawing.ContentAlignment.TopLeft
            ComLabel(i).BackColor = System.Drawing.SystemColors.Control
            ComLabel(i).Enabled = True
            ComLabel(i).ForeColor = System.Drawing.SystemColors.ControlText
            ComLabel(i).Cursor = System.Windows.Forms.Cursors.Default
            ComLabel(i).RightToLeft = System.Windows.Forms.RightToLeft.No
            ComLabel(i).UseMnemonic = True
            ComLabel(i).Visible = True
            ComLabel(i).AutoSize = False
            ComLabel(i).BorderStyle = System.Windows.Forms.BorderStyle.None
            ComLabel(i).Name = "ComLabel" & CStr(i)

        Next


        For i = 1 To 16
            ' A port with no Rotor is shown blank, with no type selected (-1) and an empty
            ' description; OkButton_Click then skips that row and UpdateRotor saves nothing for
            ' it.
            r = Rotors.RotorFor(i)
            If r Is Nothing Then
                RotorType(i).SelectedIndex = -1
                Description(i).Text = ""
            Else
                RotorType(i).SelectedIndex = r.RotorType
                Description(i).Text = r.Description
            End If

        Next

        ' Colors are applied after all rows exist, so the added controls are themed too; only then
        ' is the form marked as loaded.
        SetColors(Me)
        IsFormLoaded = True

    End Sub

    Private Sub RotorType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)

        ' Takes the sender's Tag minus one as a row index and copies the selection there; choosing
        ' None (index 0) also empties that row's description.
        Me.RotorType(CInt(sender.Tag - 1)).SelectedIndex = CInt(sender.SelectedIndex)

        If sender.SelectedIndex = 0 Then
            Me.Description(CInt(sender.Tag - 1)).Text = ""
        End If

    End Sub

    Private Sub OkButton_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles OkButton.Click
        Dim idx As Short
        Dim strChr As String
        Dim intI As Short
        Dim intJ As Short

        For idx = 1 To 16
            If Me.RotorType(idx).SelectedIndex < 0 Then 'IF NONE SELECTED CONTINUE TO NEXT BOX
                Continue For
            End If
            ' A real rotor type needs a description; the first failing row shows a message and
            ' returns, leaving the form open and no Rotor changed.
            If Me.RotorType(idx).SelectedIndex <> 0 And Len(Me.Description(idx).Text) = 0 Then
                MsgBox("Com " & CStr(idx) & " must have a description", MsgBoxStyle.Critical, "Error in Setup")
                Exit Sub
            End If
            ' None clears any leftover description, so it is neither checked nor saved.
            If Me.RotorType(idx).SelectedIndex = 0 Then
                Me.Description(idx).Text = ""
            End If

            ' Scans every character; any one of >, <, & or - rejects the whole OK and leaves the
            ' form open.
            intJ = CInt(CStr(Len(Me.Description(idx).Text)))
            For intI = 1 To intJ
                strChr = Mid(Me.Description(idx).Text, CInt(intI), 1)
                If strChr = ">" Or strChr = "<" Or strChr = "&" Or strChr = "-" Then
                    MsgBox("Rotor description has illegal character >, <, - or &", MsgBoxStyle.Critical, "Error in Setup")
                    Exit Sub
                End If
            Next
       Next


        ' The start port is set to this fixed value and written out each time OK passes
        ' validation, before the rotors are updated.
        Rotors.StartPort = 12040
        Rotors.WriteStartPort(12040)

        ' Reached only after every row has passed the checks above, so no row is applied while a
        ' later row is still invalid.
        UpdateRotor()

        SaveFormPosition(Me, "", "")

        IsFormLoaded = False
        Me.Close()

    End Sub

    ''' <summary>
    ''' Applies each row to Rotors(idx). A real type stores type and description, closes the port if
    ''' it is open, reopens it and saves. None (0) clears the description, closes the port and
    ''' saves. No selection (-1) stores -1 as the type and saves nothing.
    ''' </summary>
    Private Sub UpdateRotor()
        Dim idx As Short

        For idx = 1 To 16
            Dim r As Rotor = Rotors(idx)
            If RotorType(idx).SelectedIndex > 0 Then 'NOT NONE
                r.RotorType = CShort(RotorType(idx).SelectedIndex)
                r.Description = Description(idx).Text

                ' Closing first means OpenPort always starts from a closed port, including a rotor
                ' that was already running.
                If r.commport.IsOpen Then
                    r.ClosePort()
                End If

                r.OpenPort()
                r.SaveINI()
                Continue For
            End If
            r.RotorType = CShort(RotorType(idx).SelectedIndex)
            If r.RotorType < 0 Then Continue For

            r.Description = ""
            If r.commport.IsOpen Then
                r.ClosePort()
            End If
            r.SaveINI()
        Next

    End Sub

    ''' <summary>
    ''' Move fires during loading too, when RestoreFormPosition places the form; the flag limits
    ''' saving to a fully loaded form.
    ''' </summary>
    Private Sub Setup_Move(sender As Object, e As EventArgs) Handles Me.Move
        If IsFormLoaded Then
            SaveFormPosition(Me, "", "")
        End If
    End Sub
End Class
