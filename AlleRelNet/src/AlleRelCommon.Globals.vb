Imports System.Globalization
Imports System.Xml

Namespace AlleRel.Net
Partial Module AlleRelCommon

    ''' <summary>
    ''' Values the module's code reads before any routine sets them: the start-up lock of the entry
    ''' windows, the SDR server's start and close locks, and the band edge and serial number tables
    ''' (rows 1 to 28 are the bands of LoadBands, row 0 stands for "no band" and stays 0). The
    ''' defaults of the user-defined contest settings are noted for ClearUDCvariables, and the
    ''' phonetic tables get their defaults.
    ''' </summary>
    Sub New()
        GlobalEntryWindowStartUpSyncObject = New Object()
        StartSDRsyncLockObject = New Object()
        CloseSDRsyncLockObject = New Object()
        ReDim CWBands(MaxBands + 1, 1)
        ReDim DigiBands(MaxBands + 1, 1)
        ReDim SSBBands(MaxBands + 1, 1)
        ReDim QSONumbers(TotalBandIndex)
        ' The user-defined contest defaults are noted before any contest file changes them.
        UdcDefaults.Value.Count.ToString()
        InitializePhoneticDefaults()
    End Sub

    ''' <summary>
    ''' The one station of the program (StationClass.InitializeSingletonStationInstance makes it);
    ''' Nothing until then.
    ''' </summary>
    Public ReadOnly Property Station As StationClass
        Get
            Return _station
        End Get
    End Property

    ''' <summary>
    ''' The contest of the station, as the ADIF import reads it.
    ''' </summary>
    Public ReadOnly Property CurrentContest As Contest
        Get
            Return Station.CurrentContest
        End Get
    End Property

    ''' <summary>
    ''' What happens in SO2R when both radios want to transmit (the Tx lockout menu).
    ''' </summary>
    Public SingleTxLockout As SingleTxLockoutType

    ''' <summary>
    ''' Radio kinds the FT991 responses and the IC7610 spectrum compare with. No interface is set
    ''' to IcomSeries or So2rNeo; RadioType names Icom models by their radio code.
    ''' </summary>
    Public NotInheritable Class Radios
        Public Const IcomSeries As Short = 11
        Public Const So2rNeo As Short = 12

        Public Enum RadioType As Short
            IC7610 = RadioCodes.kIC7610
            IC7760 = RadioCodes.kIC7760
        End Enum
    End Class

    Public Function Max(ByVal a As Double, ByVal b As Double) As Double
        Return If(a >= b, a, b)
    End Function

    Public Function Min(ByVal a As Double, ByVal b As Double) As Double
        Return If(a <= b, a, b)
    End Function

    Public Function MaxDouble(ByVal a As Double, ByVal b As Double) As Double
        Return Math.Max(a, b)
    End Function

    Public ReadOnly Property NumberOfProcessorsAvailable As Integer
        Get
            Return Environment.ProcessorCount
        End Get
    End Property

#Region "Focus"

    ''' <summary>
    ''' Gives the keyboard back to the entry window that has the focus radio. With UseFocusInvoker,
    ''' or from another thread, the focus is set once the window's pending messages have run.
    ''' </summary>
    Public Sub SetFocusMain(Optional ByVal UseFocusInvoker As Boolean = False)
        If Station Is Nothing Then Return
        Dim w As EntryWindow = Station.FocusWindow()
        If w Is Nothing OrElse w.IsDisposed Then Return
        If UseFocusInvoker OrElse w.InvokeRequired Then
            w.FocusInvoker()
        Else
            w.SetFocus()
        End If
    End Sub

    ''' <summary>
    ''' Brings the focus window forward and into the call field, on its own thread.
    ''' </summary>
    Public Sub SetFocusMainInvoker()
        If Station Is Nothing Then Return
        Dim w As EntryWindow = Station.FocusWindow()
        If w IsNot Nothing AndAlso IsReadyToProcessInvokeCalls(w) Then GenericInvoker(w, "GrabJustFocus")
    End Sub

    ''' <summary>
    ''' The entry box that has the keyboard shows the highlight colour; the others the window colour.
    ''' </summary>
    Public Sub SetTextBoxBackColor(ByVal aForm As Form, ByVal aTextBox As TextBox)
        If aTextBox Is Nothing Then Return
        If aTextBox.Focused AndAlso aForm.ContainsFocus Then
            aTextBox.BackColor = If(AppStyles Is Nothing, SystemColors.Info, AppStyles.HighlightColor)
        Else
            aTextBox.BackColor = SystemColors.Window
        End If
    End Sub

#End Region

#Region "Tokens"

    ''' <summary>
    ''' Takes the first field off a network message whose fields end in "%": "A%B%" gives "A" and
    ''' leaves "B%". Without a "%" the whole text is the field and nothing is left.
    ''' </summary>
    Public Function NextToken(ByRef aStr As String) As String
        If aStr Is Nothing Then Return ""
        Dim pos As Integer = aStr.IndexOf("%"c)
        Dim token As String
        If pos < 0 Then
            token = aStr
            aStr = ""
        Else
            token = aStr.Substring(0, pos)
            aStr = aStr.Substring(pos + 1)
        End If
        Return token
    End Function

    ''' <summary>
    ''' The text before the first separator, the whole text when there is none. With a blank as
    ''' separator the text is trimmed first, so "  5NN  14 " gives "5NN".
    ''' </summary>
    Public Function FirstToken(ByVal aStr As String, ByVal separator As String) As String
        aStr = PrepareForTokens(aStr, separator)
        Dim pos As Integer = aStr.IndexOf(separator, StringComparison.Ordinal)
        Return If(pos < 0, aStr, aStr.Substring(0, pos))
    End Function

    ''' <summary>
    ''' The text after the last separator, the whole text when there is none ("5NN 14" gives
    ''' "14").
    ''' </summary>
    Public Function LastToken(ByVal aStr As String, ByVal separator As String) As String
        aStr = PrepareForTokens(aStr, separator)
        Dim pos As Integer = aStr.LastIndexOf(separator, StringComparison.Ordinal)
        Return If(pos < 0, aStr, aStr.Substring(pos + separator.Length))
    End Function

    ''' <summary>
    ''' The text before the last separator, "" when there is none ("A 1 B" gives "A 1").
    ''' </summary>
    Public Function AllButLastToken(ByVal aStr As String, ByVal separator As String) As String
        aStr = PrepareForTokens(aStr, separator)
        Dim pos As Integer = aStr.LastIndexOf(separator, StringComparison.Ordinal)
        If pos < 0 Then Return ""
        Dim rest As String = aStr.Substring(0, pos)
        Return If(separator = " ", rest.Trim(), rest)
    End Function

    Private Function PrepareForTokens(ByVal aStr As String, ByRef separator As String) As String
        If String.IsNullOrEmpty(separator) Then separator = " "
        If aStr Is Nothing Then Return ""
        Return If(separator = " ", aStr.Trim(), aStr)
    End Function

    Public Function HasNumber(ByVal aStr As String) As Boolean
        Return aStr IsNot Nothing AndAlso aStr.Any(AddressOf Char.IsDigit)
    End Function

#End Region

#Region "Culture-invariant dates and numbers"

    ''' <summary>
    ''' A time as the logger stores and sends it, whatever the user's culture: yyyy-MM-dd HH:mm:ss.
    ''' Callers read it back with CDate, which takes this form in every culture.
    ''' </summary>
    Public Function uTS(ByVal aDate As Date) As String
        Return aDate.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' A number with "." and two decimals whatever the user's culture (14025.5 gives "14025.50"), as
    ''' SQL text, settings and the network protocol (read back by LocalNum) want it.
    ''' </summary>
    Public Function uNum(ByVal aNum As Double) As String
        Return aNum.ToString("0.00", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Reads a number written with "." (or, failing that, in the user's own format); 0 when the text
    ''' is no number.
    ''' </summary>
    Public Function uDecimal(ByVal aStr As String) As Decimal
        Dim result As Decimal
        If aStr Is Nothing Then Return 0D
        If Decimal.TryParse(aStr.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, result) Then Return result
        If Decimal.TryParse(aStr.Trim(), NumberStyles.Float, CultureInfo.CurrentCulture, result) Then Return result
        Return 0D
    End Function

#End Region

#Region "XML"

    ''' <summary>
    ''' NorveNix.SharedCode's WriteXMLElement, which the writer also offers as its own member.
    ''' </summary>
    Public Sub WriteXMLElement(ByVal xmlwriter As XmlWriter, ByVal aType As String, ByVal aValue As Object)
        NorveNix.SharedCode.WriteXMLElement(xmlwriter, aType, aValue)
    End Sub

#End Region

    ''' <summary>
    ''' Sends a window message (closing other programs' windows).
    ''' </summary>
    Private Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As UInteger, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
        Return SafeNativeMethods.SendMessage(hWnd, msg, wParam, lParam)
    End Function

#Region "Files"

    Public Sub AppendTextLineToFile(ByVal fileName As String, ByVal textToWrite As String)
        NorveNix.SharedLib.LogSomething(fileName, textToWrite, False)
    End Sub

    Public Sub WriteAllTextToFileCreateOrOverwrite(ByVal fileName As String, ByVal text As String)
        IO.File.WriteAllText(fileName, text)
    End Sub

    Public Function StrToByteArray(ByVal str As String) As Byte()
        Return NorveNix.SharedLib.StrToByteArray(str)
    End Function

    Public Function InvokeActionWithRetryForFileInUseException(ByVal action As Action, ByVal retries As UInteger, ByVal delayMs As Integer) As Boolean
        Return NorveNix.SharedLib.InvokeActionWithRetryForFileInUseException(action, retries, delayMs)
    End Function

#End Region

End Module
End Namespace
