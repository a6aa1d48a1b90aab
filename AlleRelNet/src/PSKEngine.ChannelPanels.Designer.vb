Namespace AlleRel.Net
Partial Class PSKEngine
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuSetChannelmarkerDisplay As ToolStripMenuItem
    Friend WithEvents mnuShowAudioFreqOnly As ToolStripMenuItem
    Friend WithEvents mnuRTTYDemodulatorBase As ToolStripMenuItem
    Friend WithEvents mnuRTTYDemodulator0 As ToolStripMenuItem
    Friend WithEvents mnuRTTYDemodulator1 As ToolStripMenuItem
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents mnuSetNotch As ToolStripMenuItem
    Friend WithEvents mnuDelAllNotches As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents mnuTxCarrier As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripSeparator
    Friend WithEvents mnuBPFOff As ToolStripMenuItem
    Friend WithEvents mnuRXFreqMove0 As ToolStripMenuItem
    Friend WithEvents mnuRXFreqMove1 As ToolStripMenuItem
    Friend WithEvents mnuRXFreqMove2 As ToolStripMenuItem
    Friend WithEvents TopBtnBar As TableLayoutPanel
    Friend WithEvents BtnAFC0 As AxMMVARILib.AxXMMVBtn
    Friend WithEvents BtnNET As AxMMVARILib.AxXMMVBtn
    Friend WithEvents BtnTXOff As AxMMVARILib.AxXMMVBtn
    Friend WithEvents Alignbtn As AxMMVARILib.AxXMMVBtn
    Friend WithEvents TXFreq As Label
    Friend WithEvents Gain0 As Label
    Friend WithEvents AFreq0 As Label
    Friend WithEvents SpectrumPanel As TableLayoutPanel
    Friend WithEvents XMMVView As AxMMVARILib.AxXMMVView
    Friend WithEvents XMMVLvl0 As AxMMVARILib.AxXMMVLvl
    Friend WithEvents Channel1Panel As TableLayoutPanel
    Friend WithEvents ModeSelect1 As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Channel2Panel As TableLayoutPanel
    Friend WithEvents ModeSelect2 As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Channel3Panel As TableLayoutPanel
    Friend WithEvents Label6 As Label
    Friend WithEvents ModeSelect3 As ComboBox
    Friend WithEvents Speed1 As ComboBox
    Friend WithEvents AFreq1 As Label
    Friend WithEvents Gain1 As Label
    Friend WithEvents Speed2 As ComboBox
    Friend WithEvents AFreq2 As Label
    Friend WithEvents Gain2 As Label
    Friend WithEvents Gain3 As Label
    Friend WithEvents AFreq3 As Label
    Friend WithEvents Speed3 As ComboBox
    Friend WithEvents BtnAFC1 As AxMMVARILib.AxXMMVBtn
End Class
End Namespace
