Namespace AlleRel.Net
Partial Class TelnetClient
    Inherits SingletonWinform

    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnReconnect As System.Windows.Forms.Button
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FontSizer As System.Windows.Forms.NumericUpDown
    Friend WithEvents ReConnectTimer As System.Windows.Forms.Timer
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PacketEntryContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FlushTelnetMessagesTimer As System.Windows.Forms.Timer
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents SaveSpotsToDatabase As System.Windows.Forms.CheckBox
    Friend WithEvents TipBox As System.Windows.Forms.TextBox
    Friend WithEvents grpPreferredSpotters As System.Windows.Forms.GroupBox
    Friend WithEvents txtPreferredSpotters As System.Windows.Forms.TextBox
    Friend WithEvents chkPreferredSpotters As System.Windows.Forms.CheckBox
    Friend WithEvents mnu_Band27 As System.Windows.Forms.CheckBox
    Friend WithEvents mnu_Band28 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents ShowOnlyCHSpots As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents AutoLogonCheckBox As System.Windows.Forms.CheckBox
    Public WithEvents DXSpider As System.Windows.Forms.CheckBox
    Friend WithEvents LogonWithGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents LogonCall As System.Windows.Forms.TextBox
    Friend WithEvents ShowTelnetButtonsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ClusterKeepAlive As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents ConnectButton As System.Windows.Forms.Button
    Friend WithEvents LocalSelectedClusterGroupBox As GroupBox
    Friend WithEvents SelectedCluster As ComboBox
    Friend WithEvents SelectedClusterGroupBox As GroupBox
    Friend WithEvents ClusterLiveComboBox As ComboBox
    Friend WithEvents ClusterLiveContinentFilterCheckBox As CheckBox
    Friend WithEvents EditTelnetListButton As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents OKLabelLocal As Label
    Friend WithEvents ClusterLiveEnableCheckBox As CheckBox
    Friend WithEvents Label9 As Label
    Friend WithEvents OKLabelWeb As Label
    Friend WithEvents lbFakeSpotFactor As System.Windows.Forms.Label
    Friend WithEvents tbFakeSpotsMultiplicationFactor As System.Windows.Forms.TextBox
    Friend WithEvents StoreButton As Button
    Public WithEvents Label5 As System.Windows.Forms.Label
End Class
End Namespace
