Namespace AlleRel.Net
Partial Class TelnetClient
    Inherits AlleRel.Net.SingletonWinform

    Friend WithEvents TelnetText As RichTextBox
    Friend WithEvents Button6 As Button
    Friend WithEvents TelnetButtonsTLP As TableLayoutPanel
    Friend WithEvents ScrollingStatus As Label
    Friend WithEvents FormResetDefaults As Button
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents ClustersTab As TabPage
    Friend WithEvents FiltersTab As TabPage
    Friend WithEvents Help As Button
    Friend WithEvents RandomizeCheckBox As CheckBox
    Friend WithEvents BadSpottersGroupBox As GroupBox
    Friend WithEvents ClearBadSpotterFilter As Button
    Friend WithEvents EditBadSpotterFilter As Button
    Friend WithEvents KillBadSpottersCheckBox As CheckBox
    Friend WithEvents BadSpotsGroupBox As GroupBox
    Friend WithEvents ClearBadSpotFilter As Button
    Friend WithEvents EditBadSpotFilter As Button
    Friend WithEvents KillBadSpotsCheckBox As CheckBox
    Friend WithEvents FilterByPrefixGroupBox As GroupBox
    Friend WithEvents Label3 As Label
    Friend WithEvents CallAreaListOnlyCheckBox As CheckBox
    Friend WithEvents MyContinentOnlyCheckBox As CheckBox
    Friend WithEvents MyCountryOnlyCheckBox As CheckBox
    Friend WithEvents ListOfCalls As TextBox
    Friend WithEvents SpotCallsLocallyCheckBox As CheckBox
    Friend WithEvents ShowNowWorkableSpotsCheckBox As CheckBox
    Friend WithEvents PacketTimeoutTextbox As TextBox
    Friend WithEvents TimeoutLabel As Label
    Friend WithEvents BandPlanTab As TabPage
    Friend WithEvents EditBandPlanBox As GroupBox
    Friend WithEvents ResetBandPlanDefaults As Button
    Friend WithEvents DigitalEditBandPlan As Button
    Friend WithEvents SSBEditBandPlan As Button
    Friend WithEvents CWEditBandPlan As Button
    Friend WithEvents AutoLogonTimer As Timer
    Friend WithEvents SpotCommentTab As TabPage
    Friend WithEvents Text1 As TextBox
    Friend WithEvents ClearButton As Button
    Friend WithEvents Check6 As CheckBox
    Friend WithEvents Check5 As CheckBox
    Friend WithEvents Check4 As CheckBox
    Friend WithEvents Check3 As CheckBox
    Friend WithEvents Check2 As CheckBox
    Friend WithEvents Check1 As CheckBox
    Friend WithEvents Label2 As Label
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents JumpToThisSpotToolStripMenuItem As ToolStripMenuItem
End Class
End Namespace
