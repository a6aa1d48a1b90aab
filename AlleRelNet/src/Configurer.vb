' Declares the controls and working fields of a Windows Forms dialog as one part of a partial
' class, and holds no logic of its own. Most controls are WithEvents fields, so Handles clauses
' bind to whichever control instance each field currently holds. The 1 and 2 suffixes mark two
' parallel input sets: TCP address, port and enable box, then path box, button and command-line
' box, plus a pair of check boxes.
Imports System.ComponentModel
Imports AlleRel.Net

Namespace AlleRel.Net
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class Configurer
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' Assigning a new control to any WithEvents field below detaches Handles-clause handlers from
    ''' the old control and attaches them to the new one.
    ''' </summary>
    Friend WithEvents Label50 As Label
    Friend WithEvents GroupBox14 As GroupBox
    Friend WithEvents EnableExternalLoggingTCP2 As CheckBox
    Friend WithEvents ExternalLoggingTCPPort2 As TextBox
    Friend WithEvents ExternalLoggingTCPIP2 As TextBox
    Friend WithEvents ExternalTCPSetup As GroupBox
    Friend WithEvents EnableExternalLoggingTCP1 As CheckBox
    Friend WithEvents ExternalLoggingTCPPort1 As TextBox
    Friend WithEvents ExternalLoggingTCPIP1 As TextBox
    Friend WithEvents Label47 As Label
    Friend WithEvents Label43 As Label
    Friend WithEvents fraWSJTJTDXPath1 As GroupBox
    Friend WithEvents Label44 As Label
    Friend WithEvents WSJTJTDXCommandLineParams2 As TextBox
    Friend WithEvents WSJTJTDXCommandLineParams1 As TextBox
    Friend WithEvents cbWSJTJTDXPath2 As Button
    Friend WithEvents lblWSJTJTDXPath2 As Label
    Friend WithEvents txtWSJTJTDXPath2 As TextBox
    Friend WithEvents cbWSJTJTDXPath1 As Button
    Friend WithEvents txtWSJTJTDXPath1 As TextBox
    Friend WithEvents lblWSJTJTDXPath1 As Label
    Friend WithEvents GroupBox15 As GroupBox
    Friend WithEvents chkWSJTAutoLodBL2 As CheckBox
    Friend WithEvents Label52 As Label
    Friend WithEvents chkWSJTAutoLodBL1 As CheckBox
    Friend WithEvents Label53 As Label
    Friend WithEvents cbEWFreqTuningIndicator As CheckBox
    Friend WithEvents FixedDirectionalAutoSelect As CheckBox
    Friend WithEvents lblScoreReportingNotes As Label
    Friend WithEvents DisableStereoKey As CheckBox
    Friend WithEvents TCPAddrLabel As Label
    Friend WithEvents ErrorLabel As Label
    Friend WithEvents StartStopAHK As CheckBox

    Dim t As Long
    Private mode_buttons As RadioButtonCollection

    ''' <summary>
    ''' Fields declared with Dim in a class body are Private, so these collections are reachable
    ''' only from inside the form class.
    ''' </summary>
    Dim RadioCombo As ComboBoxCollection
    Dim ComPortCombo As ComboBoxCollection
    Dim DigitalCheckBox As CheckBoxCollection
    Dim CWCheckBox As CheckBoxCollection
    Dim DialogCommandButton As CommandButtonCollection
    Dim DescriptionLabel As LabelCollection
    Dim TCPAddress As NorveNix.TextBoxCollection

    Dim ant_dt As DataTable

    ''' <summary>
    ''' Declared WithEvents, so Handles clauses can subscribe to events that the styler object
    ''' raises.
    ''' </summary>
    Friend WithEvents AppStyler As ApplicationStyles

    ''' <summary>
    ''' Each Boolean field here starts as False until some code assigns it.
    ''' </summary>
    Dim SettingPortControls As Boolean
    Dim newCYRETECPorts As CYRETECPortManager

    Dim MsgOutput As Boolean

End Class
End Namespace
