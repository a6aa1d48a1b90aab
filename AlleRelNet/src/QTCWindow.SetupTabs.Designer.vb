Namespace AlleRel.Net
Partial Class QTCWindow
    Inherits System.Windows.Forms.Form

    Friend WithEvents FraQTC As System.Windows.Forms.GroupBox
    Friend WithEvents OpenSetup As System.Windows.Forms.Button
    Friend WithEvents QTCPanel As System.Windows.Forms.Panel
    Friend WithEvents QTCHeader As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents BtnRXReady As System.Windows.Forms.Button
    Friend WithEvents HdrCfm As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents chkUseVoiceMsgs As System.Windows.Forms.CheckBox
    Public WithEvents BtnAllAgn As System.Windows.Forms.Button
    Friend WithEvents SetupControl As System.Windows.Forms.TabControl
    Friend WithEvents CWSetup As System.Windows.Forms.TabPage
    Friend WithEvents chkClearafterAgn As System.Windows.Forms.CheckBox
    Friend WithEvents chkClrHeader As System.Windows.Forms.CheckBox
    Friend WithEvents chkByPassQRV As System.Windows.Forms.CheckBox
    Friend WithEvents chkBypassCfm As System.Windows.Forms.CheckBox
    Friend WithEvents CloseSetup As System.Windows.Forms.Button
    Friend WithEvents SSBSetup As System.Windows.Forms.TabPage
    Friend WithEvents RTTYSetup As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox31 As System.Windows.Forms.GroupBox
    Friend WithEvents Label59 As System.Windows.Forms.Label
    Friend WithEvents RQTCtxt3 As System.Windows.Forms.TextBox
    Friend WithEvents RQTCtxt2 As System.Windows.Forms.TextBox
    Friend WithEvents Label58 As System.Windows.Forms.Label
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents RQTCtxt1 As System.Windows.Forms.TextBox
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents RQTCtxt0 As System.Windows.Forms.TextBox
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents GroupBox32 As System.Windows.Forms.GroupBox
    Friend WithEvents Label66 As System.Windows.Forms.Label
    Friend WithEvents Label65 As System.Windows.Forms.Label
    Friend WithEvents SQTCtxt4 As System.Windows.Forms.TextBox
    Friend WithEvents SQTCtxt3 As System.Windows.Forms.TextBox
    Friend WithEvents SQTCtxt2 As System.Windows.Forms.TextBox
    Friend WithEvents SQTCtxt1 As System.Windows.Forms.TextBox
    Friend WithEvents SQTCtxt0 As System.Windows.Forms.TextBox
    Friend WithEvents Label64 As System.Windows.Forms.Label
    Friend WithEvents Label63 As System.Windows.Forms.Label
    Friend WithEvents Label62 As System.Windows.Forms.Label
    Friend WithEvents Label61 As System.Windows.Forms.Label
    Friend WithEvents Label60 As System.Windows.Forms.Label
    Friend WithEvents Label67 As System.Windows.Forms.Label
    Friend WithEvents Combo5 As System.Windows.Forms.ComboBox
    Friend WithEvents CloseSetup1 As System.Windows.Forms.Button
    Friend WithEvents CWTuMsg As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents WAEQRVSignal As System.Windows.Forms.Label
    Friend WithEvents WAEQRVPath As System.Windows.Forms.TextBox
    Friend WithEvents WAETuPath As System.Windows.Forms.TextBox
    Friend WithEvents WAETuSignal As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents WAEConfirmPath As System.Windows.Forms.TextBox
    Friend WithEvents WAEAgainPath As System.Windows.Forms.TextBox
    Friend WithEvents WAEConfirmSignal As System.Windows.Forms.Label
    Friend WithEvents WAEAgainSignal As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Record0 As System.Windows.Forms.Button
    Friend WithEvents Record3 As System.Windows.Forms.Button
End Class
End Namespace
