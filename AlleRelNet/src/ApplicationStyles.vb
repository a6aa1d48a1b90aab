Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml.Linq

Namespace AlleRel.Net
''' <summary>
''' The look of the program (the global AppStyles): the colours and fonts every window takes, and
''' the font size each window adds with its font sizer. A skin is an XML file of the same shape
''' as XMLListOfStyles (one element per colour or font, e.g. &lt;DupeColor&gt;#808080&lt;/DupeColor&gt;,
''' &lt;SmallFont&gt;Arial, 8.25&lt;/SmallFont&gt;); LoadSkin reads one and raises ColorsChanged and
''' FontsChanged so that open windows restyle themselves.
''' </summary>
Public Class ApplicationStyles

    Public Event ColorsChanged()
    Public Event FontsChanged()

    Private ReadOnly colors As New Dictionary(Of String, Color)(StringComparer.OrdinalIgnoreCase) From {
        {"FormBackColor", SystemColors.Control}, {"FormForeColor", SystemColors.ControlText},
        {"ButtonBackColor", SystemColors.Control}, {"HighlightColor", Color.LightSteelBlue},
        {"GridMainColor", Color.White}, {"GridAlternateColor", Color.FromArgb(235, 240, 250)}, {"GridForeColor", Color.Black},
        {"QColor", Color.Blue}, {"QBackColor", Color.LightBlue},
        {"MultColor", Color.Red}, {"MultBackColor", Color.FromArgb(255, 200, 200)},
        {"MultiMultColor", Color.Magenta}, {"MultiMultBackColor", Color.Plum},
        {"DupeColor", Color.Gray}, {"DupeBackColor", Color.LightGray},
        {"CQColor", Color.Green}, {"MyCallSignColor", Color.DarkOrange}, {"OutOfBandColor", Color.Red},
        {"CWColor", Color.Blue}, {"SSBColor", Color.Green}, {"DigiColor", Color.Purple},
        {"XmitColor", Color.Red}, {"InfoColor", Color.DarkBlue}, {"QTCColor", Color.DarkCyan},
        {"DiRxBackColor", Color.White}, {"DiRxForeColor", Color.Black}}

    Private ReadOnly fontSpecs As New Dictionary(Of String, Font)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly fontCache As New Dictionary(Of String, Font)
    Private ReadOnly fontSizeAdjustments As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
    Private _checkMark As Image

    Public Sub New()
        fontSpecs("SmallFont") = CreateOrGetFont("Microsoft Sans Serif", 8.25!)
        fontSpecs("SmallFont2") = CreateOrGetFont("Microsoft Sans Serif", 9.75!)
        fontSpecs("MediumFont") = CreateOrGetFont("Microsoft Sans Serif", 12.0!, FontStyle.Bold)
        fontSpecs("FixedFont") = CreateOrGetFont(FontFamily.GenericMonospace.Name, 9.75!)
    End Sub

#Region "Colours"
    Public Function ColorNamed(ByVal name As String) As Color
        Return colors(name)
    End Function

    Public ReadOnly Property ColorNames As ICollection(Of String)
        Get
            Return colors.Keys
        End Get
    End Property

    ''' <summary>Gives one colour of the look a new value; open windows restyle (ColorsChanged).</summary>
    Public Sub SetColor(ByVal name As String, ByVal c As Color)
        colors(name) = c
        _checkMark = Nothing
        RaiseEvent ColorsChanged()
    End Sub

    Public ReadOnly Property FormBackColor As Color
        Get
            Return ColorNamed("FormBackColor")
        End Get
    End Property
    Public ReadOnly Property FormForeColor As Color
        Get
            Return ColorNamed("FormForeColor")
        End Get
    End Property
    Public ReadOnly Property ButtonBackColor As Color
        Get
            Return ColorNamed("ButtonBackColor")
        End Get
    End Property
    Public ReadOnly Property HighlightColor As Color
        Get
            Return ColorNamed("HighlightColor")
        End Get
    End Property
    Public ReadOnly Property GridMainColor As Color
        Get
            Return ColorNamed("GridMainColor")
        End Get
    End Property
    Public ReadOnly Property GridAlternateColor As Color
        Get
            Return ColorNamed("GridAlternateColor")
        End Get
    End Property
    Public ReadOnly Property GridForeColor As Color
        Get
            Return ColorNamed("GridForeColor")
        End Get
    End Property
    Public ReadOnly Property QColor As Color
        Get
            Return ColorNamed("QColor")
        End Get
    End Property
    Public ReadOnly Property QBackColor As Color
        Get
            Return ColorNamed("QBackColor")
        End Get
    End Property
    Public ReadOnly Property MultColor As Color
        Get
            Return ColorNamed("MultColor")
        End Get
    End Property
    Public ReadOnly Property MultBackColor As Color
        Get
            Return ColorNamed("MultBackColor")
        End Get
    End Property
    Public ReadOnly Property MultiMultColor As Color
        Get
            Return ColorNamed("MultiMultColor")
        End Get
    End Property
    Public ReadOnly Property MultiMultBackColor As Color
        Get
            Return ColorNamed("MultiMultBackColor")
        End Get
    End Property
    Public ReadOnly Property DupeColor As Color
        Get
            Return ColorNamed("DupeColor")
        End Get
    End Property
    Public ReadOnly Property DupeBackColor As Color
        Get
            Return ColorNamed("DupeBackColor")
        End Get
    End Property
    Public ReadOnly Property CQColor As Color
        Get
            Return ColorNamed("CQColor")
        End Get
    End Property
    Public ReadOnly Property MyCallSignColor As Color
        Get
            Return ColorNamed("MyCallSignColor")
        End Get
    End Property
    Public ReadOnly Property OutOfBandColor As Color
        Get
            Return ColorNamed("OutOfBandColor")
        End Get
    End Property
    Public ReadOnly Property CWColor As Color
        Get
            Return ColorNamed("CWColor")
        End Get
    End Property
    Public ReadOnly Property SSBColor As Color
        Get
            Return ColorNamed("SSBColor")
        End Get
    End Property
    Public ReadOnly Property DigiColor As Color
        Get
            Return ColorNamed("DigiColor")
        End Get
    End Property
    Public ReadOnly Property XmitColor As Color
        Get
            Return ColorNamed("XmitColor")
        End Get
    End Property
    Public ReadOnly Property InfoColor As Color
        Get
            Return ColorNamed("InfoColor")
        End Get
    End Property
    Public ReadOnly Property QTCColor As Color
        Get
            Return ColorNamed("QTCColor")
        End Get
    End Property
    Public ReadOnly Property DiRxBackColor As Color
        Get
            Return ColorNamed("DiRxBackColor")
        End Get
    End Property
    Public ReadOnly Property DiRxForeColor As Color
        Get
            Return ColorNamed("DiRxForeColor")
        End Get
    End Property

    ''' <summary>Flat buttons on a dark form, standard buttons on a light one.</summary>
    Public ReadOnly Property ButtonStyle As FlatStyle
        Get
            Return If(Islightcolor(FormBackColor), FlatStyle.Standard, FlatStyle.Flat)
        End Get
    End Property

    ''' <summary>A tick drawn in the QSO colour, shown in the log for a mult.</summary>
    Public ReadOnly Property CheckMark As Image
        Get
            If _checkMark Is Nothing Then
                Dim bmp As New Bitmap(16, 16)
                Using g As Graphics = Graphics.FromImage(bmp), pen As New Pen(QColor, 2)
                    g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                    g.DrawLines(pen, {New Point(3, 8), New Point(6, 12), New Point(13, 3)})
                End Using
                _checkMark = bmp
            End If
            Return _checkMark
        End Get
    End Property
#End Region

#Region "Fonts"
    Public ReadOnly Property SmallFont As Font
        Get
            Return fontSpecs("SmallFont")
        End Get
    End Property
    Public ReadOnly Property SmallFont2 As Font
        Get
            Return fontSpecs("SmallFont2")
        End Get
    End Property
    Public ReadOnly Property MediumFont As Font
        Get
            Return fontSpecs("MediumFont")
        End Get
    End Property
    Public ReadOnly Property FixedFont As Font
        Get
            Return fontSpecs("FixedFont")
        End Get
    End Property

    Public Function FontNamed(ByVal name As String) As Font
        Return fontSpecs(name)
    End Function

    Public ReadOnly Property FontNames As ICollection(Of String)
        Get
            Return fontSpecs.Keys
        End Get
    End Property

    ''' <summary>Gives one font of the look a new value; open windows restyle (FontsChanged).</summary>
    Public Sub SetFont(ByVal name As String, ByVal f As Font)
        fontSpecs(name) = CreateOrGetFont(f.FontFamily.Name, f.Size, f.Style)
        RaiseEvent FontsChanged()
    End Sub

    ''' <summary>
    ''' One shared Font per family, size and style, so that windows restyled again and again do not
    ''' pile up font handles. A style that is no FontStyle (such as -1) gives the regular style.
    ''' </summary>
    Public Function CreateOrGetFont(ByVal familyName As String, ByVal size As Single, Optional ByVal style As FontStyle = FontStyle.Regular) As Font
        If style < 0 OrElse style > (FontStyle.Bold Or FontStyle.Italic Or FontStyle.Underline Or FontStyle.Strikeout) Then style = FontStyle.Regular
        If size <= 0 Then size = 1
        Dim key As String = familyName & "|" & size.ToString(Globalization.CultureInfo.InvariantCulture) & "|" & CInt(style)
        SyncLock fontCache
            Dim f As Font = Nothing
            If Not fontCache.TryGetValue(key, f) Then
                f = New Font(familyName, size, style)
                fontCache(key) = f
            End If
            Return f
        End SyncLock
    End Function

    Public Function CreateOrGetFont(ByVal family As FontFamily, ByVal size As Single) As Font
        Return CreateOrGetFont(family.Name, size)
    End Function

    Public Function CreateOrGetFont(ByVal baseFont As Font, ByVal style As FontStyle) As Font
        Return CreateOrGetFont(baseFont.FontFamily.Name, baseFont.Size, style)
    End Function

    Public Function CreateOrGetFont(ByVal baseFont As Font, ByVal size As Single) As Font
        Return CreateOrGetFont(baseFont.FontFamily.Name, size, baseFont.Style)
    End Function

    ''' <summary>The font size steps a window adds to the standard fonts (half a point each).</summary>
    Public Function GetFontSizeAdjustment(ByVal windowName As String) As Integer
        SyncLock fontSizeAdjustments
            Dim steps As Integer = 0
            If Not fontSizeAdjustments.TryGetValue(windowName, steps) Then
                steps = CInt(Val(GetCYRETECSetting("FontSizeAdjustment " & windowName, "0")))
                fontSizeAdjustments(windowName) = steps
            End If
            Return steps
        End SyncLock
    End Function

    Public Sub SetAdjustedFont(ByVal windowName As String, ByVal steps As Integer)
        SyncLock fontSizeAdjustments
            fontSizeAdjustments(windowName) = steps
        End SyncLock
        SaveCYRETECSetting("FontSizeAdjustment " & windowName, steps)
    End Sub

    Public Function AdjustedFont(ByVal windowName As String, ByVal baseFont As Font) As Font
        Return CreateOrGetFont(baseFont.FontFamily.Name, CSng(baseFont.Size + 0.5 * GetFontSizeAdjustment(windowName)), baseFont.Style)
    End Function

    ''' <summary>
    ''' Takes the window font sizes a skin gives (&lt;FontSizeAdjustment window="..."&gt;steps&lt;/...&gt;).
    ''' </summary>
    Public Sub ReadFontSizeAdjustments(ByVal skinFile As String)
        Try
            For Each e As XElement In XDocument.Load(skinFile).Descendants("FontSizeAdjustment")
                If e.Attribute("window") IsNot Nothing Then SetAdjustedFont(e.Attribute("window").Value, CInt(Val(e.Value)))
            Next
        Catch ex As Exception
            HandleError(ex, "", "ReadFontSizeAdjustments " & skinFile, "")
        End Try
    End Sub
#End Region

#Region "Skins"
    ''' <summary>
    ''' Reads a skin: what is "Colors", "Fonts" or "Both". Colours are ARGB numbers, names or
    ''' #RRGGBB; fonts are "family, size[, style]". Unknown elements are skipped.
    ''' </summary>
    Public Sub LoadSkin(ByVal skinFile As String, ByVal what As String)
        Dim isColors As Boolean = (what = "Both" OrElse what = "Colors")
        Dim isFonts As Boolean = (what = "Both" OrElse what = "Fonts")
        Dim colorsChangedNow As Boolean = False
        Dim fontsChangedNow As Boolean = False
        Try
            For Each e As XElement In XDocument.Load(skinFile).Root.Elements()
                Dim name As String = e.Name.LocalName
                If isColors AndAlso colors.ContainsKey(name) Then
                    Dim c As Color = ColorFromText(e.Value)
                    If c.ToArgb <> colors(name).ToArgb Then
                        colors(name) = c
                        colorsChangedNow = True
                    End If
                ElseIf isFonts AndAlso fontSpecs.ContainsKey(name) Then
                    Dim f As Font = FontFromText(e.Value, fontSpecs(name))
                    If Not f.Equals(fontSpecs(name)) Then
                        fontSpecs(name) = f
                        fontsChangedNow = True
                    End If
                End If
            Next
        Catch ex As Exception
            HandleError(ex, "", "LoadSkin " & skinFile, "")
        End Try
        If colorsChangedNow Then
            _checkMark = Nothing
            RaiseEvent ColorsChanged()
        End If
        If fontsChangedNow Then RaiseEvent FontsChanged()
    End Sub

    ''' <summary>
    ''' Writes the look as a skin that LoadSkin and ReadFontSizeAdjustments read back: the colours
    ''' and fonts as XMLListOfStyles gives them, and the font size steps of each window whose sizer is
    ''' off zero (a window without a sizer has no setting to take steps).
    ''' </summary>
    Public Sub SaveSkin(ByVal skinFile As String)
        Dim skin As XElement = XElement.Parse(XMLListOfStyles()).Element("styles")
        skin.Name = "Skin"
        SyncLock fontSizeAdjustments
            For Each kv In fontSizeAdjustments.Where(Function(a) a.Value <> 0)
                skin.Add(New XElement("FontSizeAdjustment", New XAttribute("window", kv.Key), kv.Value))
            Next
        End SyncLock
        skin.Save(skinFile)
    End Sub

    Private Shared Function ColorFromText(ByVal text As String) As Color
        Dim argb As Integer
        If Integer.TryParse(text.Trim, argb) Then Return Color.FromArgb(argb)
        Return ColorTranslator.FromHtml(text.Trim)
    End Function

    Private Function FontFromText(ByVal text As String, ByVal current As Font) As Font
        Dim parts() As String = text.Split(","c)
        Dim size As Single = current.Size
        Dim style As FontStyle = FontStyle.Regular
        If parts.Length > 1 Then size = CSng(Val(parts(1)))
        If parts.Length > 2 Then [Enum].TryParse(String.Join(",", parts.Skip(2)).Trim, True, style)
        Return CreateOrGetFont(parts(0).Trim, size, style)
    End Function

    ''' <summary>
    ''' Every colour (as ARGB) and font of the current look, for the rotor program, e.g.
    ''' &lt;MelviLor&gt;&lt;styles&gt;&lt;FormBackColor&gt;-986896&lt;/FormBackColor&gt;...&lt;/styles&gt;&lt;/MelviLor&gt;.
    ''' </summary>
    Public Function XMLListOfStyles() As String
        Dim styles As New XElement("styles")
        For Each kv In colors
            styles.Add(New XElement(kv.Key, kv.Value.ToArgb))
        Next
        For Each kv In fontSpecs
            styles.Add(New XElement(kv.Key, String.Format(Globalization.CultureInfo.InvariantCulture, "{0}, {1}, {2}", kv.Value.FontFamily.Name, kv.Value.Size, kv.Value.Style)))
        Next
        Return New XElement("MelviLor", styles).ToString(SaveOptions.DisableFormatting)
    End Function
#End Region

End Class
End Namespace
