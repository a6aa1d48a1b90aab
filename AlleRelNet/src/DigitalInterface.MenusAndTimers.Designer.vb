Namespace AlleRel.Net
    Partial Class DigitalInterface
        Inherits System.Windows.Forms.Form

        Friend WithEvents SetUpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents InterfaceMenu As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents TextOutputDateTimer As System.Windows.Forms.Timer
        Friend WithEvents Timer1 As System.Windows.Forms.Timer
        Friend WithEvents CallTimer As System.Windows.Forms.Timer
        Friend WithEvents FldigiRXTextTimer As System.Windows.Forms.Timer
        Friend WithEvents FldigiTRXStatus As System.Windows.Forms.Timer
        Friend WithEvents FldigiStatusTimer As System.Windows.Forms.Timer
        Friend WithEvents mnuSettings As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents mnuAutoTRXUpdate As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents mnuSound As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents mnuSetupMMTTY As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents mnuHoverMode As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents mnuRtClick As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents mnuSendTextFile As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents DigitalCallStackingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents mnumodedisplay0 As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents mnumodedisplay1 As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents mnumodedisplay2 As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents mnuClearCommand As System.Windows.Forms.ContextMenuStrip
        Friend WithEvents CalltextContextMenuStrip As System.Windows.Forms.ContextMenuStrip
        Friend WithEvents mnuClearRX As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents mnuClearTXText As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents mnuCallTextClear As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents mnuCallTextCallClear As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents SortOrderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents mnuSortOrder1 As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents mnuSortOrder0 As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents rtfTXContextMenu As System.Windows.Forms.ContextMenuStrip
        Friend WithEvents mnuClearTX As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents mnuPasteText As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents mnuShowRXMixer As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents mnuShowTXMixer As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents openFileDialog As System.Windows.Forms.OpenFileDialog
        Friend WithEvents mnumodedisplay3 As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents FigsTxt As System.Windows.Forms.Panel
        Friend WithEvents lblMO As System.Windows.Forms.Label
        Friend WithEvents lblfigs As System.Windows.Forms.Label
        Friend WithEvents MouseOver As System.Windows.Forms.Label
        Friend WithEvents FigsText As System.Windows.Forms.Label
        Friend WithEvents TxRxframe As System.Windows.Forms.TableLayoutPanel
        Friend WithEvents FldigiLockCtrl As System.Windows.Forms.Button
        Friend WithEvents FldigiRevCtrl As System.Windows.Forms.Button
        Friend WithEvents ClearRx As System.Windows.Forms.Button
        Friend WithEvents Alignbtn As System.Windows.Forms.Button
    End Class
End Namespace
