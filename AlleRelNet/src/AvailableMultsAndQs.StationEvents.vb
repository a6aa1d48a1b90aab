' Moves events from the station object, the app styler and the two radios onto this form's UI
' thread, and sends requests back to the station's focus window. Each event handler first checks
' IsAMQReadyToProcessInvokeCalls. It then queues the real work with BeginInvoke, so the thread
' that raised the event does not wait. The shutdown handler skips that check: it sets
' IsAMQShuttingDown and queues closing the form. Calls to Station.FocusWindow use a blocking
' Invoke, and only after IsReadyToProcessInvokeCalls passes. The styling handlers recolor and
' re-font the summary table, the mult list, the labels and the menu.
Option Explicit On
Option Strict On
Option Infer On

Imports BrightIdeasSoftware
Imports System.Runtime.InteropServices
Imports System.Drawing.Text

Namespace AlleRel.Net
Partial Public Class AvailableMultsAndQs
    Inherits CYRETECBaseForm

#Region "Status and Position Flags"
#Region "LastUserSelectedSpotIndex and ps_SaveSelectedSpot"
    Public Property ps_SaveSelectedSpot As PacketSpot
        Get
            Return _ps_SaveSelectedSpot
        End Get
        Set(ByVal value As PacketSpot)
            ' Assigning the instance already held returns at once; the test compares references,
            ' not contents. Nothing is accepted and stored.
            If ReferenceEquals(value, _ps_SaveSelectedSpot) Then Exit Property
            If value Is Nothing Then
                value = value
            End If
            _ps_SaveSelectedSpot = value
        End Set
    End Property

    Public Property LastUserSelectedSpotIndex() As Integer
        Get
            Return _LastUserSelectedSpotIndex
        End Get
        Set(ByVal value As Integer)
            ' Setting the value already held does nothing. A new value is stored even when it is
            ' not the position of ps_SaveSelectedSpot in OLVSpots.
            If value = _LastUserSelectedSpotIndex Then Exit Property
            If value <> OLVSpots.IndexOf(ps_SaveSelectedSpot) Then
                value = value
            End If
            _LastUserSelectedSpotIndex = value
        End Set
    End Property
#End Region
#End Region

    Private Function GetAvlSumTabString() As String
        ' Gives each window instance its own key: inst 1 gets "AvlSumTab", and any other value
        ' gets "AvlSumTab_2".
        If inst = 1 Then Return "AvlSumTab" Else Return "AvlSumTab_2"
    End Function

#Region "Handle spotting and deletion events."
#Region "Spot Deleted"
    Private Sub stn_SpotDeleted(ByVal spots As IEnumerable(Of PacketSpot)) Handles stn.SpotDeleted
        ' BeginInvoke needs a window handle, so this guard drops the event when the form has no
        ' handle yet or the program is shutting down.
        If Not IsAMQReadyToProcessInvokeCalls Then Exit Sub
        BeginInvoke(Sub() HandleSpotsDeleted(spots))
    End Sub
#End Region
#End Region

    Private Sub AppStyler_ColorsChanged() Handles AppStyler.ColorsChanged
        If Not IsAMQReadyToProcessInvokeCalls Then Exit Sub
        BeginInvoke(Sub() HandleAppStyler_ColorsChanged())
    End Sub

    Private Sub AppStyler_FontsChanged() Handles AppStyler.FontsChanged
        If Not IsAMQReadyToProcessInvokeCalls Then Exit Sub
        BeginInvoke(Sub() HandleAppStyler_FontsChanged())
    End Sub

#Region "Update window when a call is entered into the call window or a the call window focus is changed."
    Private Sub stn_CallFrameChanged(ByVal CallText As String) Handles stn.CallFrameChanged
        If Not IsAMQReadyToProcessInvokeCalls Then Exit Sub
        BeginInvoke(Sub() HandleCallFrameChanged(CallText))
    End Sub
#End Region

    ''' <summary>
    ''' c is taken ByRef but never used; only IsClearSerialNumbers reaches the queued handler.
    ''' </summary>
    Private Sub stn_ContestChanged(ByRef c As Contest, ByVal IsClearSerialNumbers As Boolean) Handles stn.ContestChanged
        If Not IsAMQReadyToProcessInvokeCalls Then Exit Sub
        BeginInvoke(Sub() HandleContestChanged(IsClearSerialNumbers))
    End Sub

#Region "Handle Contact logged event."
    Private Sub stn_ContactLogged(ByVal c As Contact) Handles stn.ContactLogged
        If Not IsAMQReadyToProcessInvokeCalls Then Exit Sub
        Dim _c As Contact
        ' The queued handler runs later, so it is given a fresh Contact filled by CopyFrom rather
        ' than the caller's object c.
        _c = New Contact
        _c.CopyFrom(c)
        BeginInvoke(Sub() HandleContactLoggedAMQ(_c))
    End Sub
#End Region

    Friend ReadOnly Property IsAMQReadyToProcessInvokeCalls As Boolean
        Get
            ' True only while the main window is not shutting down and this form's handle exists.
            Return (Not CWIFMain.IsShuttingDown AndAlso IsHandleCreated)
        End Get
    End Property

    Public Function GrabMultListSpot(ByVal Increasing As Boolean, Optional TopList As Boolean = False) As PacketSpot
        Dim ps As PacketSpot = Nothing
        ' With no handle the form cannot marshal a call, so Nothing is returned instead.
        If Not IsHandleCreated Then Return Nothing
        If InvokeRequired Then
            ' On a foreign thread, Invoke blocks until GrabMultListSpotAMQ has run on the UI
            ' thread, then casts its result. On the UI thread the method is called directly, as
            ' below.
            ps = DirectCast(Invoke(New GrabMultListSpotDelegate(AddressOf GrabMultListSpotAMQ), New Object() {Increasing, TopList}), PacketSpot)
        Else
            ps = GrabMultListSpotAMQ(Increasing, TopList)
        End If
        Return ps
    End Function

#Region "Handle spot event by refreshing."
    Private Sub stn_SpotsRefreshed() Handles stn.SpotsRefreshed
        If Not IsAMQReadyToProcessInvokeCalls Then Exit Sub
        BeginInvoke(Sub() HandleSpotsRefreshed())
    End Sub
#End Region

    Private Sub stn_StationSpotted(ByVal spots As IEnumerable(Of PacketSpot)) Handles stn.StationSpotted
        If Not IsAMQReadyToProcessInvokeCalls Then Exit Sub
        BeginInvoke(Sub() HandleStationSpottedSetIsSpotting(spots))
    End Sub

    ''' <summary>
    ''' RadioNr is not forwarded; the handler works from the form's own state.
    ''' </summary>
    Private Sub stn_WindowFocusSwapped(ByRef RadioNr As Integer) Handles stn.WindowFocusSwapped
        If Not IsAMQReadyToProcessInvokeCalls Then Exit Sub
        BeginInvoke(Sub() HandleWindowFocusSwapped())
    End Sub

    Private Sub SwapRadiosWithoutSettingFrequency()
        ' The helpers below run their work on the focus window's thread through a blocking Invoke,
        ' so this form waits until that work has finished.
        If IsReadyToProcessInvokeCalls(Station.FocusWindow) Then Station.FocusWindow.Invoke(Sub() Station.FocusWindow.HandleSwapRadiosWithoutSettingFrequency())
    End Sub

    Private Sub SetFocusMainInvoker()
        ' The focus window's method is reached by its name, "GrabJustFocus", through
        ' GenericInvoker.
        If IsReadyToProcessInvokeCalls(Station.FocusWindow) Then GenericInvoker(Station.FocusWindow, "GrabJustFocus")
    End Sub

    Private Sub SwapRadios()
        If IsReadyToProcessInvokeCalls(Station.FocusWindow) Then Station.FocusWindow.Invoke(Sub() Station.FocusWindow.HandleSwapRadios())
    End Sub

    Private Sub SetFocusWindowNr(ByVal RadioNum As Integer)
        If IsReadyToProcessInvokeCalls(Station.FocusWindow) Then Station.FocusWindow.Invoke(Sub() Station.FocusWindow.HandleSetFocusWindowNr(RadioNum))
    End Sub

#Region "Handle Focus Radio Interrupt Event."
    Private Sub FocusRadio_RadioInterrupt() Handles FocusRadio.RadioInterrupt
        If Not IsAMQReadyToProcessInvokeCalls Then Exit Sub

        BeginInvoke(Sub() HandlesFocusRadio_RadioInterrupt())
    End Sub
#End Region

#Region "Handle Non Focus Radio Interrupt Event."
    Private Sub NonFocusRadio_RadioInterrupt() Handles NonFocusRadio.RadioInterrupt
        If Not IsAMQReadyToProcessInvokeCalls Then Exit Sub

        BeginInvoke(Sub() HandlesNonFocusRadio_RadioInterrupt())
    End Sub

#End Region

#Region "Handle What Happens When Shutting Down."
    Private Sub stn_Shutdown() Handles stn.Shutdown
        ' The flag is set at once on the raising thread; only the close is queued.
        IsAMQShuttingDown = True
        Dim ShutDown As New ShutdownDelegate(AddressOf ShutDownWindow)
        BeginInvoke(ShutDown)
    End Sub

    Private Sub ShutDownWindow()
        ' Passes True to SaveIsWindowOpen under this form's type name, then closes the form.
        SharedCode.SaveIsWindowOpen(True, GetType(AvailableMultsAndQs).Name, "")
        Close()
    End Sub
#End Region

    Private Sub RaiseSpotAtFrequency(ByVal spot As PacketSpot, ByVal radionum As Short)
        ' Asks the focus window to jump to the spot on the given radio and waits for it to finish.
        If IsReadyToProcessInvokeCalls(Station.FocusWindow) Then Station.FocusWindow.Invoke(Sub() Station.FocusWindow.HandleJump(spot, radionum))
    End Sub

    Private Sub AddNIMB()
        aNIMB = New NonIntrusiveMsgBox(Me, 0, 10000, False)
        ' The notice box is owned by this form, is not docked at the top, and carries the title
        ' set below.
        aNIMB.IsDockedTop = False
        aNIMB.Title.Text = "AMQ Notices"
    End Sub

    Private Sub HandleAppStyler_ColorsChanged()
        ' Any exception is passed to SharedCode.HandleError instead of escaping the queued UI
        ' callback.
        Try
            BackColor = AppStyler.FormBackColor
            If SumTbl IsNot Nothing Then
                SumTbl.BackColor = AppStyler.FormBackColor
                SumTbl.ForeColor = AppStyler.FormForeColor
                For Each ctl As Control In SumTbl.Controls
                    ctl.BackColor = AppStyles.FormBackColor
                    ctl.ForeColor = AppStyles.FormForeColor
                Next
            End If

            Dim lst = MultList
            lst.BackColor = AppStyles.GridMainColor
            lst.ForeColor = AppStyles.GridForeColor
            lst.HeaderFormatStyle = New HeaderFormatStyle()
            Dim hss As New HeaderStateStyle
            hss.BackColor = lst.BackColor
            hss.ForeColor = lst.ForeColor
            lst.HeaderFormatStyle.Normal = hss
            lst.HeaderFormatStyle.Pressed = hss
            lst.HeaderFormatStyle.Hot = hss
            ' Grid lines are drawn if either row color is light. For example, a light main color
            ' with a dark alternate color still gets lines.
            lst.GridLines = IsLightColor(AppStyles.GridMainColor) Or IsLightColor(AppStyles.GridAlternateColor)
            ' Before the form has loaded only the properties are set; the repaint is skipped.
            If IsFormLoaded Then lst.Refresh()

            emptyMsgLabel.BackColor = BackColor
            emptyMsgLabel.ForeColor = AppStyler.QColor

            PauseLabel.ForeColor = AppStyler.MultColor
            PauseLabel.BackColor = BackColor

            Menu1.ForeColor = ForeColor
            Menu1.BackColor = BackColor


        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try
    End Sub
    Private Sub HandleAppStyler_FontsChanged()
        ' Nothing happens until the form has loaded. After that the window is rebuilt and the
        ' pause label takes the medium font.
        If IsFormLoaded Then
            RedoWindow()
            PauseLabel.Font = AppStyler.MediumFont
        End If
    End Sub

    Private Sub SetFonts()
        ' The size is the small font size plus half the FontSizer value. For example, a 9 pt small
        ' font with FontSizer at 4 gives 9 + 2 = 11 pt.
        baseFont = AppStyles.CreateOrGetFont(AppStyles.SmallFont.FontFamily.Name, CSng(AppStyles.SmallFont.Size + (System.Convert.ToDouble(FontSizer.Value) * 0.5)))
        ' The bold font keeps the base font's existing style and adds Bold to it.
        boldfont = AppStyles.CreateOrGetFont(baseFont, baseFont.Style Or FontStyle.Bold)
        overlay.Font = baseFont
    End Sub

End Class
End Namespace
