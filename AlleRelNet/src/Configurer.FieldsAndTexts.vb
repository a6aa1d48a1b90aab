' Holds the options form's construction, teardown, designer control fields, a few working counters
' and flags, and an English message table. The constructor builds the controls through
' InitializeComponent. Dispose releases the two shape containers through SharedCode before the
' designer components and the base form. The dict table maps short upper-case codes to texts for
' validation warnings, dialog titles, progress captions and tooltips. Several fields are declared
' without a type or as Object, so calls on them are late-bound.
Imports System.IO
Imports System.Data.SQLite
Imports System.IO.Ports

Namespace AlleRel.Net
Partial Friend Class Configurer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Field initializers, including the dict table, run before InitializeComponent. Every
    ''' WithEvents control field stays Nothing until InitializeComponent has run, so nothing may
    ''' touch a control before this call.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' The shape containers are released only on an explicit Dispose (Disposing True), not on
        ' the finalizer path. They are declared As Object, so they go through SharedCode instead
        ' of a typed Dispose call.
        If Disposing Then
            SharedCode.DisposeShapeContainer(ShapeContainer1)
            SharedCode.DisposeShapeContainer(ShapeContainer2)
        End If
        ' The components container can be Nothing when the designer added no components. The guard
        ' keeps Dispose from throwing NullReferenceException in that case.
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs on both paths, so the base form always releases its own handle and child controls.
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer

    Public WithEvents mnu_SO2RManualManual As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' The two separators split the SO2R menu items into groups.
    ''' </summary>
    Public WithEvents mnu_Dash21 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnu_SO2RLeftManualRightAuto As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnu_SO2RLeftAutoRightManual As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnu_Dash22 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnu_SO2RLeftAuto1RightAuto2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnu_SO2RLeftAuto2RightAuto1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnu_SO2R As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnu_Help As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnu_HelpMenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Public WithEvents HelpBtn As System.Windows.Forms.Button
    ''' <summary>
    ''' These line, grid, frame and container fields are typed Object. A Handles clause can only
    ''' name an event of the declared type, and Object declares none, so WithEvents adds no event
    ''' wiring for them. Any member access on them is late-bound and fails only at run time.
    ''' </summary>
    Public WithEvents _Line1_17 As System.Object
    Public WithEvents _Line1_16 As System.Object
    Public WithEvents _Line1_14 As System.Object
    Public WithEvents _Line1_13 As System.Object
    Public WithEvents _Line1_0 As System.Object
    Public WithEvents _Line1_2 As System.Object
    Public WithEvents _Line1_3 As System.Object
    Public WithEvents _Line1_4 As System.Object
    Public WithEvents _Line1_5 As System.Object
    Public WithEvents _Line1_6 As System.Object
    Public WithEvents _Line1_7 As System.Object
    Public WithEvents _Line1_8 As System.Object
    Public WithEvents _Line1_9 As System.Object
    Public WithEvents _Line1_10 As System.Object
    Public WithEvents _Line1_11 As System.Object
    Public WithEvents _Line1_12 As System.Object
    Public WithEvents AntennaGrid As System.Object
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Public WithEvents _Line1_1 As System.Object
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Mmtty1PathFrame As System.Object
    Public WithEvents ShapeContainer2 As System.Object
    Public WithEvents ShapeContainer1 As System.Object

    ''' <summary>
    ''' Starts False each time a Configurer instance is built.
    ''' </summary>
    Private formload As Boolean = False

    ''' <summary>
    ''' Only nummodebuttons has a declared type (Byte, 0 to 255). The other three fields have no As
    ''' clause, and class fields get no type inference, so they are Object holding boxed Integers.
    ''' </summary>
    Dim nummodebuttons As Byte = 5
    Dim numradioboxes = 8
    Dim numcwboxes = 11
    Dim numdialogbuttons = 11


    ''' <summary>
    ''' Untyped list that starts empty for each instance. Its items are Object, so readers must cast
    ''' what they take out.
    ''' </summary>
    Private ComInUse As New ArrayList
    ''' <summary>
    ''' Starts False, meaning no language change is pending when the form opens.
    ''' </summary>
    Private LanguagesDirty As Boolean = False

    ''' <summary>
    ''' The field has no As clause, so it is Object and every lookup on it is late-bound.
    ''' OrdinalIgnoreCase makes "nodigp1" and "NODIGP1" find the same entry. The collection
    ''' initializer calls Add for each pair, so a repeated key would throw ArgumentException while
    ''' the form is being constructed. Multi-part messages (P1, P2, ...) end with a trailing space
    ''' so they can be joined in order: INVALIDMODEP1 ends in "for " and P2 begins "the selected
    ''' radio(s)". In SETRADBANDMAPS, "&amp;&amp;" shows as a single "&amp;" on WinForms controls,
    ''' because a lone "&amp;" marks a mnemonic key.
    ''' </summary>
    Public dict = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"INVALIDMODEP1", "The Configurer, Mode tab, RTTY & PSK radio mode selections are not valid for "},
        {"INVALIDMODEP2", "the selected radio(s). To correct, re-visit the Configurer Mode tab and "},
        {"INVALIDMODEP3", "select one of the available radio modes for RTTY & PSK."},
        {"DISABLEMODEP1", "To disable the radio mode change, choose  'No Change' in the dropdown "},
        {"DISABLEMODEP2", "selector boxes."},
        {"INVALIDRTTYPSK", "Invalid RTTY or PSK Radio Modes Selected"},
        {"IC775", "The IC-775 firmware lacks basic radio control to implement SO2V correctly. "},
        {"SUBFREQWARN", "The radio does not send the Sub frequency to the program. If you tune with the Sub VFO knob, the program will not track the SUB frequency change."},
        {"SO1VWARN", "It is recommended that users select SO1V mode."},
        {"IC775LIMIT", "IC-775 Radio Limitation"},
        {"NODIGP1", "One of the configured Digital Ports does not have a Digital Interface associated"},
        {"NODIGP2", "with it. This will cause unexpected results when using the Digital Interfaces.  "},
        {"NODIGP3", "To correct this, Click Setup for each digital port and select the  "},
        {"NODIGP4", "Digital Window Number that this port will be associated with."},
        {"DIGINTUNASSIGNED", "Digital Interface Not Assigned"},
        {"RPTTIMEINVALID", "Repeat Time is not between 100 and 32767"},
        {"CONFIGERR", "Configuration Error"},
        {"SELBAUD1", "Select a Baud Rate for Digital Interface 1"},
        {"SELPARITY1", "Select Parity for Digital Interface 1"},
        {"SELDATA1", "Select Data Bits for Digital Interface 1"},
        {"SELSTOP1", "Select Stop Bits for Digital Interface 1"},
        {"SELFC1", "Select Flow Control for Digital Interface 1"},
        {"SELBAUD2", "Select a Baud Rate for Digital Interface 2"},
        {"SELPARITY2", "Select Parity for Digital Interface 2"},
        {"SELDATA2", "Select Data Bits for Digital Interface 2"},
        {"SELSTOP2", "Select Stop Bits for Digital Interface 2"},
        {"SELFC2", "Select Flow Control for Digital Interface 2"},
        {"SSBTUNTOL1", "SSB Tuning Tolerance is not between 0 and 20000"},
        {"CWYTUNTOL", "CW Tuning Tolerance is not between 0 and 20000"},
        {"RTTYTUNTOL", "RTTY Tuning Tolerance is not between 0 and 20000"},
        {"SSBTUNINC", "SSB Up/Down Tuning Increment not > 0"},
        {"CWTUNINC", "CW Up/Down Tuning Increment not > 0"},
        {"RTTYTUNTOL2", "RTTY Tuning Tolerance not > 0"},
        {"CWSPEEDINC", "CW Speed Increment Range is 1 to 40"},
        {"SCOREPASS", "A score reporting password must be entered"},
        {"SCOREUSER", "A score reporting user name must be entered"},
        {"SCOREUSERINV1", "Score reporting will not function if your Score Reporting Username is "},
        {"SCOREUSERINV2", "different than the Callsign in your Station Data"},
        {"AUTHOT3CHAR", "AutoHotKey file must be at least 3 characters in length"},
        {"AUTOHORNOEXE", "AutoHotKey file must not be a .exe file"},
        {"DVRCHANGED", "The DVK audio device hardware has changed in this computer. Select Audio tab to correct."},
        {"RXAUDIOCHANGED", "The RX audio device hardware has changed in this computer. Select Audio tab to correct."},
        {"RADIOMODEDEF", "Use radio mode (default)"},
        {"BANDPLAN", "Follow band plan"},
        {"CONTESTBANDMODE", "Use contest mode or bandplan"},
        {"CONTESTRADIOMODE", "Use contest or radio mode"},
        {"ALWAYS", "Always:"},
        {"OPNFILES", "Open Files"}, {"SAVSETTINGS", "Saving Settings"}, {"LDFUNCSETTINGS", "Loading Function Key Messages"},
        {"RADCODECENA", "Radio codec enabled"}, {"SAVPORTSET", "Saving port settings"}, {"SETCOMPORTS", "Setting up com ports"},
        {"SETRADBANDMAPS", "Setting up radios && bandmaps"},
        {"CKCOMPORTUSED", "If this com port to be used for a radio, select it here"},
        {"SETCOMPORTUSED", "Set the com port for your radio, digital TNC, Serial CW, or Serial PTT interface"},
        {"CKIFDI", "Check if you are using this port for a digital interface"},
        {"CKIFWKSERIAL", "Check if you are using this port for Winkeyer, Serial CW, or Serial PTT"},
        {"SETPORTPARAMS", "Press this button to set up baud rates and other serial port interface parameters for this port"},
        {"TCPADDRESS", "Set the TCP address and port number"}
     }

End Class
End Namespace
