Namespace AlleRel.Net
Partial Class PSKEngine
    Inherits System.Windows.Forms.Form

    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFilterBase As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnufilterOnOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFilter0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFilter1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFilter2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFilter3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFilter4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAtc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuATC0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuATC1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFFT As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuShift As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMultiChan As ToolStripMenuItem
    Friend WithEvents mnuFFT1 As ToolStripMenuItem
    Friend WithEvents mnuFFTType0 As ToolStripMenuItem
    Friend WithEvents mnuFFTType1 As ToolStripMenuItem
    Friend WithEvents mnuFFTType2 As ToolStripMenuItem
    Friend WithEvents mnuFFTType3 As ToolStripMenuItem
    Friend WithEvents mnuFFTWidth As ToolStripMenuItem
    Friend WithEvents mnuFFTWidth0 As ToolStripMenuItem
    Friend WithEvents mnuFFTWidth1 As ToolStripMenuItem
    Friend WithEvents mnuFFTWidth2 As ToolStripMenuItem
    Friend WithEvents mnuFFTWidth3 As ToolStripMenuItem
    Friend WithEvents mnuFFTWidth4 As ToolStripMenuItem
    Friend WithEvents mnuFFTWidth5 As ToolStripMenuItem
    Friend WithEvents mnufftscale As ToolStripMenuItem
    Friend WithEvents mnuFFTScaleType0 As ToolStripMenuItem
    Friend WithEvents mnuFFTScaleType1 As ToolStripMenuItem
    Friend WithEvents mnuWaterfallAGC As ToolStripMenuItem
    Friend WithEvents mnuAlignafterLeftClick As ToolStripMenuItem
    Friend WithEvents mnuShiftSelect0 As ToolStripMenuItem
    Friend WithEvents mnuShiftSelect1 As ToolStripMenuItem
    Friend WithEvents mnuShiftSelect2 As ToolStripMenuItem
    Friend WithEvents mnuShiftSelect3 As ToolStripMenuItem
    Friend WithEvents mnuMultiChanRX As ToolStripMenuItem
    Friend WithEvents mnuSetNumberofChannels As ToolStripMenuItem
    Friend WithEvents mnuSetMultiChanRXAFCLevel As ToolStripMenuItem
    Friend WithEvents mnuSetMultiChanRXAFCRange As ToolStripMenuItem
    Friend WithEvents mnuSetSpectrumSearchFrequenciesBase As ToolStripMenuItem
    Friend WithEvents mnuSetSpectrumSearchFrequencies0 As ToolStripMenuItem
    Friend WithEvents mnuSetSpectrumSearchFrequencies1 As ToolStripMenuItem
End Class
End Namespace
