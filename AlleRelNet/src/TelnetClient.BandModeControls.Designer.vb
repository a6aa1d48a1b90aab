Namespace AlleRel.Net
Partial Class TelnetClient
    Inherits AlleRel.Net.SingletonWinform

    Friend WithEvents Label1 As Label
    Friend WithEvents PacketEntry As TextBox
    Friend WithEvents TelnetTabs As TabControl
    Friend WithEvents BandsModes As TabPage
    Friend WithEvents ShowContestMode As CheckBox
    Friend WithEvents ShowAllModes As Button
    Friend WithEvents ShowDigi As CheckBox
    Friend WithEvents ShowRTTY As CheckBox
    Friend WithEvents ShowPhone As CheckBox
    Friend WithEvents ShowCW As CheckBox
    Friend WithEvents mnu_Band26 As CheckBox
    Friend WithEvents mnu_Band19 As CheckBox
    Friend WithEvents mnu_Band20 As CheckBox
    Friend WithEvents mnu_Band21 As CheckBox
    Friend WithEvents mnu_Band22 As CheckBox
    Friend WithEvents mnu_Band23 As CheckBox
    Friend WithEvents mnu_Band24 As CheckBox
    Friend WithEvents mnu_Band25 As CheckBox
    Friend WithEvents mnu_Band18 As CheckBox
    Friend WithEvents mnu_Band17 As CheckBox
    Friend WithEvents mnu_Band16 As CheckBox
    Friend WithEvents mnu_Band15 As CheckBox
    Friend WithEvents mnu_Band14 As CheckBox
    Friend WithEvents mnu_Band13 As CheckBox
    Friend WithEvents mnu_Band12 As CheckBox
    Friend WithEvents mnu_Band11 As CheckBox
    Friend WithEvents mnu_Band10 As CheckBox
    Friend WithEvents mnu_Band9 As CheckBox
    Friend WithEvents mnu_Band8 As CheckBox
    Friend WithEvents mnu_Band7 As CheckBox
    Friend WithEvents mnu_Band6 As CheckBox
    Friend WithEvents mnu_Band5 As CheckBox
    Friend WithEvents mnu_Band2 As CheckBox
    Friend WithEvents mnu_Band3 As CheckBox
    Friend WithEvents mnu_Band4 As CheckBox
    Friend WithEvents mnu_Band1 As CheckBox
    Friend WithEvents mnu_VhfBands As Button
    Friend WithEvents mnu_UhfBands As Button
    Friend WithEvents mnu_MwBands As Button
    Friend WithEvents mnu_HfBands As Button
    Friend WithEvents StayAliveTimer As Timer
    Friend WithEvents Cluster1 As TabPage
End Class
End Namespace
