Namespace AlleRel.Net
Partial Class NetworkStatus
    Inherits SingletonWinform

    Friend WithEvents StopTXCheckBox As CheckBox
    Friend WithEvents ActionsTab As TabPage
    Friend WithEvents ResetSerialNrButton As Button
    Friend WithEvents ForceTimeSyncButton As Button
    Friend WithEvents TalkButton As Button
    Friend WithEvents mnu_ConfigDontWorkNonMults As CheckBox
    Friend WithEvents Run2RadioButton As RadioButton
    Friend WithEvents Run1RadioButton As RadioButton
    Friend WithEvents StopNetworkingButton As Button
    Friend WithEvents [Type] As BrightIdeasSoftware.OLVColumn
    Friend WithEvents SubType As BrightIdeasSoftware.OLVColumn
    Friend WithEvents AutoNR As BrightIdeasSoftware.OLVColumn
    Friend WithEvents CallStackTargetTab As TabPage
    Friend WithEvents Label9 As Label
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents MultiCallStackingComboBox2 As ComboBox
    Friend WithEvents ResyncGroupBox As GroupBox
    Friend WithEvents ResyncTimePicker As DateTimePicker
    Friend WithEvents ResyncContestButton As Button
    Friend WithEvents ResyncSinceButton As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents ResyncDatePicker As DateTimePicker
    Friend WithEvents ResyncLastNHours As TextBox
    Friend WithEvents ResyncLastButton As Button
    Friend WithEvents RescoreTab As TabPage
    Friend WithEvents RescoreGroupBox As GroupBox
    Friend WithEvents RescoreTimePicker As DateTimePicker
    Friend WithEvents RescoreContestButton As Button
    Friend WithEvents RescoreSinceButton As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents RescoreDatePicker As DateTimePicker
    Friend WithEvents RescoreLastNHours As TextBox
    Friend WithEvents RescoreLastButton As Button
    Friend WithEvents EditComputerNamesButton As Button
    Friend WithEvents TraceMessagesCheckBox As CheckBox
    Friend WithEvents RescoreRecommended As Label
    Friend WithEvents SetPassButton As Button
    Friend WithEvents LogQSOsAtAllStationsCheckBox As CheckBox
    Friend WithEvents SendRightRadioButton As Button
    Friend WithEvents SendLeftRadioButton As Button
    Friend WithEvents MultiCallStackingComboBox1 As ComboBox
    Friend WithEvents Label5 As Label
    Friend WithEvents MessagesTab As TabPage
    Friend WithEvents MessagesRTB As RichTextBox
    Friend WithEvents CopyClearMenuStrip As ContextMenuStrip
    Friend WithEvents CopyToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SelectAllToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ClearToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RescoreWhenDoneCheckBox As CheckBox
    Friend WithEvents ResyncAllCheckBox As CheckBox
    Friend WithEvents Master As BrightIdeasSoftware.OLVColumn
    Friend WithEvents Op As BrightIdeasSoftware.OLVColumn
End Class
End Namespace
