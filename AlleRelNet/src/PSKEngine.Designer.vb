Namespace AlleRel.Net
    Partial Class PSKEngine
        Inherits System.Windows.Forms.Form

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PSKEngine))
            Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
            Me.mnuFilterBase = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnufilterOnOff = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuFilter0 = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuFilter1 = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuFilter2 = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuFilter3 = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuFilter4 = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuAtc = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuATC0 = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuATC1 = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuFFT = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuFFT1 = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuFFTType0 = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuFFTType1 = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuFFTType2 = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuFFTType3 = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuFFTWidth = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuFFTWidth0 = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuFFTWidth1 = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuFFTWidth2 = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuFFTWidth3 = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuFFTWidth4 = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuFFTWidth5 = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnufftscale = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuFFTScaleType0 = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuFFTScaleType1 = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuWaterfallAGC = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuAlignafterLeftClick = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuShift = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuShiftSelect0 = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuShiftSelect1 = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuShiftSelect2 = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuShiftSelect3 = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuMultiChan = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuMultiChanRX = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuSetNumberofChannels = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuSetMultiChanRXAFCLevel = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuSetMultiChanRXAFCRange = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuSetSpectrumSearchFrequenciesBase = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuSetSpectrumSearchFrequencies0 = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuSetSpectrumSearchFrequencies1 = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuSetChannelmarkerDisplay = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuShowAudioFreqOnly = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuRTTYDemodulatorBase = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuRTTYDemodulator0 = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuRTTYDemodulator1 = New System.Windows.Forms.ToolStripMenuItem()
            Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
            Me.mnuSetNotch = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuDelAllNotches = New System.Windows.Forms.ToolStripMenuItem()
            Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
            Me.mnuTxCarrier = New System.Windows.Forms.ToolStripMenuItem()
            Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
            Me.mnuBPFOff = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuRXFreqMove0 = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuRXFreqMove1 = New System.Windows.Forms.ToolStripMenuItem()
            Me.mnuRXFreqMove2 = New System.Windows.Forms.ToolStripMenuItem()
            Me.MMVARI = New AxMMVARILib.AxMMVARI()
            Me.TopBtnBar = New System.Windows.Forms.TableLayoutPanel()
            Me.AFreq0 = New System.Windows.Forms.Label()
            Me.Gain0 = New System.Windows.Forms.Label()
            Me.TXFreq = New System.Windows.Forms.Label()
            Me.BtnTX = New AxMMVARILib.AxXMMVBtn()
            Me.BtnTXOff = New AxMMVARILib.AxXMMVBtn()
            Me.BtnAFC0 = New AxMMVARILib.AxXMMVBtn()
            Me.BtnNET = New AxMMVARILib.AxXMMVBtn()
            Me.Alignbtn = New AxMMVARILib.AxXMMVBtn()
            Me.ModeSelect0 = New System.Windows.Forms.ComboBox()
            Me.Speed0 = New System.Windows.Forms.ComboBox()
            Me.SpectrumPanel = New System.Windows.Forms.TableLayoutPanel()
            Me.XMMVLvl0 = New AxMMVARILib.AxXMMVLvl()
            Me.XMMVView = New AxMMVARILib.AxXMMVView()
            Me.Channel1Panel = New System.Windows.Forms.TableLayoutPanel()
            Me.Speed1 = New System.Windows.Forms.ComboBox()
            Me.ModeSelect1 = New System.Windows.Forms.ComboBox()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.AFreq1 = New System.Windows.Forms.Label()
            Me.Swap0 = New AxMMVARILib.AxXMMVBtn()
            Me.XMMVLvl1 = New AxMMVARILib.AxXMMVLvl()
            Me.XMMVView1 = New AxMMVARILib.AxXMMVView()
            Me.BtnAFC1 = New AxMMVARILib.AxXMMVBtn()
            Me.Gain1 = New System.Windows.Forms.Label()
            Me.Channel2Panel = New System.Windows.Forms.TableLayoutPanel()
            Me.Speed2 = New System.Windows.Forms.ComboBox()
            Me.ModeSelect2 = New System.Windows.Forms.ComboBox()
            Me.Label2 = New System.Windows.Forms.Label()
            Me.AFreq2 = New System.Windows.Forms.Label()
            Me.Swap1 = New AxMMVARILib.AxXMMVBtn()
            Me.XMMVView2 = New AxMMVARILib.AxXMMVView()
            Me.XMMVLvl2 = New AxMMVARILib.AxXMMVLvl()
            Me.BtnAFC2 = New AxMMVARILib.AxXMMVBtn()
            Me.Gain2 = New System.Windows.Forms.Label()
            Me.ModeSelect3 = New System.Windows.Forms.ComboBox()
            Me.Channel3Panel = New System.Windows.Forms.TableLayoutPanel()
            Me.Swap2 = New AxMMVARILib.AxXMMVBtn()
            Me.XMMVView3 = New AxMMVARILib.AxXMMVView()
            Me.XMMVLvl3 = New AxMMVARILib.AxXMMVLvl()
            Me.BtnAFC3 = New AxMMVARILib.AxXMMVBtn()
            Me.Gain3 = New System.Windows.Forms.Label()
            Me.AFreq3 = New System.Windows.Forms.Label()
            Me.Speed3 = New System.Windows.Forms.ComboBox()
            Me.Label6 = New System.Windows.Forms.Label()
            Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
            Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
            Me.UpdateFreq = New System.Windows.Forms.Timer(Me.components)
            Me.MenuStrip1.SuspendLayout()
            Me.ContextMenuStrip1.SuspendLayout()
            CType(Me.MMVARI, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.TopBtnBar.SuspendLayout()
            CType(Me.BtnTX, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.BtnTXOff, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.BtnAFC0, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.BtnNET, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.Alignbtn, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SpectrumPanel.SuspendLayout()
            CType(Me.XMMVLvl0, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.XMMVView, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.Channel1Panel.SuspendLayout()
            CType(Me.Swap0, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.XMMVLvl1, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.XMMVView1, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.BtnAFC1, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.Channel2Panel.SuspendLayout()
            CType(Me.Swap1, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.XMMVView2, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.XMMVLvl2, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.BtnAFC2, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.Channel3Panel.SuspendLayout()
            CType(Me.Swap2, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.XMMVView3, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.XMMVLvl3, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.BtnAFC3, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'MenuStrip1
            '
            Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFilterBase, Me.mnuAtc, Me.mnuFFT, Me.mnuShift, Me.mnuMultiChan, Me.mnuRTTYDemodulatorBase})
            Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
            Me.MenuStrip1.Name = "MenuStrip1"
            Me.MenuStrip1.Size = New System.Drawing.Size(576, 24)
            Me.MenuStrip1.TabIndex = 0
            Me.MenuStrip1.Text = "MenuStrip1"
            '
            'mnuFilterBase
            '
            Me.mnuFilterBase.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnufilterOnOff, Me.mnuFilter0, Me.mnuFilter1, Me.mnuFilter2, Me.mnuFilter3, Me.mnuFilter4})
            Me.mnuFilterBase.Name = "mnuFilterBase"
            Me.mnuFilterBase.Size = New System.Drawing.Size(39, 20)
            Me.mnuFilterBase.Text = "BPF"
            '
            'mnufilterOnOff
            '
            Me.mnufilterOnOff.Name = "mnufilterOnOff"
            Me.mnufilterOnOff.Size = New System.Drawing.Size(174, 22)
            Me.mnufilterOnOff.Text = "Off/On"
            '
            'mnuFilter0
            '
            Me.mnuFilter0.Name = "mnuFilter0"
            Me.mnuFilter0.Size = New System.Drawing.Size(174, 22)
            Me.mnuFilter0.Tag = "0"
            Me.mnuFilter0.Text = "Wide 1000hz"
            '
            'mnuFilter1
            '
            Me.mnuFilter1.Name = "mnuFilter1"
            Me.mnuFilter1.Size = New System.Drawing.Size(174, 22)
            Me.mnuFilter1.Tag = "1"
            Me.mnuFilter1.Text = "Middle 500hz"
            '
            'mnuFilter2
            '
            Me.mnuFilter2.Name = "mnuFilter2"
            Me.mnuFilter2.Size = New System.Drawing.Size(174, 22)
            Me.mnuFilter2.Tag = "2"
            Me.mnuFilter2.Text = "Narrow 250hz"
            '
            'mnuFilter3
            '
            Me.mnuFilter3.Name = "mnuFilter3"
            Me.mnuFilter3.Size = New System.Drawing.Size(174, 22)
            Me.mnuFilter3.Tag = "3"
            Me.mnuFilter3.Text = "Ultra Narrow 100hz"
            '
            'mnuFilter4
            '
            Me.mnuFilter4.Name = "mnuFilter4"
            Me.mnuFilter4.Size = New System.Drawing.Size(174, 22)
            Me.mnuFilter4.Tag = "4"
            Me.mnuFilter4.Text = "Custom"
            '
            'mnuAtc
            '
            Me.mnuAtc.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuATC0, Me.mnuATC1})
            Me.mnuAtc.Name = "mnuAtc"
            Me.mnuAtc.Size = New System.Drawing.Size(40, 20)
            Me.mnuAtc.Text = "ATC"
            '
            'mnuATC0
            '
            Me.mnuATC0.Name = "mnuATC0"
            Me.mnuATC0.Size = New System.Drawing.Size(91, 22)
            Me.mnuATC0.Text = "On"
            '
            'mnuATC1
            '
            Me.mnuATC1.Name = "mnuATC1"
            Me.mnuATC1.Size = New System.Drawing.Size(91, 22)
            Me.mnuATC1.Text = "Off"
            '
            'mnuFFT
            '
            Me.mnuFFT.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFFT1, Me.mnuFFTWidth, Me.mnufftscale, Me.mnuWaterfallAGC, Me.mnuAlignafterLeftClick})
            Me.mnuFFT.Name = "mnuFFT"
            Me.mnuFFT.Size = New System.Drawing.Size(38, 20)
            Me.mnuFFT.Text = "FFT"
            '
            'mnuFFT1
            '
            Me.mnuFFT1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFFTType0, Me.mnuFFTType1, Me.mnuFFTType2, Me.mnuFFTType3})
            Me.mnuFFT1.Name = "mnuFFT1"
            Me.mnuFFT1.Size = New System.Drawing.Size(181, 22)
            Me.mnuFFT1.Text = "FFT Type"
            '
            'mnuFFTType0
            '
            Me.mnuFFTType0.Name = "mnuFFTType0"
            Me.mnuFFTType0.Size = New System.Drawing.Size(134, 22)
            Me.mnuFFTType0.Tag = "0"
            Me.mnuFFTType0.Text = "Spectrum"
            '
            'mnuFFTType1
            '
            Me.mnuFFTType1.Name = "mnuFFTType1"
            Me.mnuFFTType1.Size = New System.Drawing.Size(134, 22)
            Me.mnuFFTType1.Tag = "1"
            Me.mnuFFTType1.Text = "Waterfall"
            '
            'mnuFFTType2
            '
            Me.mnuFFTType2.Name = "mnuFFTType2"
            Me.mnuFFTType2.Size = New System.Drawing.Size(134, 22)
            Me.mnuFFTType2.Tag = "2"
            Me.mnuFFTType2.Text = "Sync"
            '
            'mnuFFTType3
            '
            Me.mnuFFTType3.Name = "mnuFFTType3"
            Me.mnuFFTType3.Size = New System.Drawing.Size(134, 22)
            Me.mnuFFTType3.Tag = "3"
            Me.mnuFFTType3.Text = "Wave Input"
            '
            'mnuFFTWidth
            '
            Me.mnuFFTWidth.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFFTWidth0, Me.mnuFFTWidth1, Me.mnuFFTWidth2, Me.mnuFFTWidth3, Me.mnuFFTWidth4, Me.mnuFFTWidth5})
            Me.mnuFFTWidth.Name = "mnuFFTWidth"
            Me.mnuFFTWidth.Size = New System.Drawing.Size(181, 22)
            Me.mnuFFTWidth.Text = "FFT Width"
            '
            'mnuFFTWidth0
            '
            Me.mnuFFTWidth0.Name = "mnuFFTWidth0"
            Me.mnuFFTWidth0.Size = New System.Drawing.Size(141, 22)
            Me.mnuFFTWidth0.Tag = "0"
            Me.mnuFFTWidth0.Text = "250hz"
            '
            'mnuFFTWidth1
            '
            Me.mnuFFTWidth1.Name = "mnuFFTWidth1"
            Me.mnuFFTWidth1.Size = New System.Drawing.Size(141, 22)
            Me.mnuFFTWidth1.Tag = "1"
            Me.mnuFFTWidth1.Text = "500hz"
            '
            'mnuFFTWidth2
            '
            Me.mnuFFTWidth2.Name = "mnuFFTWidth2"
            Me.mnuFFTWidth2.Size = New System.Drawing.Size(141, 22)
            Me.mnuFFTWidth2.Tag = "2"
            Me.mnuFFTWidth2.Text = "1000hz"
            '
            'mnuFFTWidth3
            '
            Me.mnuFFTWidth3.Name = "mnuFFTWidth3"
            Me.mnuFFTWidth3.Size = New System.Drawing.Size(141, 22)
            Me.mnuFFTWidth3.Tag = "3"
            Me.mnuFFTWidth3.Text = "2000hz"
            '
            'mnuFFTWidth4
            '
            Me.mnuFFTWidth4.Name = "mnuFFTWidth4"
            Me.mnuFFTWidth4.Size = New System.Drawing.Size(141, 22)
            Me.mnuFFTWidth4.Tag = "4"
            Me.mnuFFTWidth4.Text = "3000hz"
            '
            'mnuFFTWidth5
            '
            Me.mnuFFTWidth5.Name = "mnuFFTWidth5"
            Me.mnuFFTWidth5.Size = New System.Drawing.Size(141, 22)
            Me.mnuFFTWidth5.Tag = "5"
            Me.mnuFFTWidth5.Text = "User Defined"
            '
            'mnufftscale
            '
            Me.mnufftscale.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFFTScaleType0, Me.mnuFFTScaleType1})
            Me.mnufftscale.Name = "mnufftscale"
            Me.mnufftscale.Size = New System.Drawing.Size(181, 22)
            Me.mnufftscale.Text = "FFT Scale"
            '
            'mnuFFTScaleType0
            '
            Me.mnuFFTScaleType0.Name = "mnuFFTScaleType0"
            Me.mnuFFTScaleType0.Size = New System.Drawing.Size(169, 22)
            Me.mnuFFTScaleType0.Tag = "0"
            Me.mnuFFTScaleType0.Text = "db"
            '
            'mnuFFTScaleType1
            '
            Me.mnuFFTScaleType1.Name = "mnuFFTScaleType1"
            Me.mnuFFTScaleType1.Size = New System.Drawing.Size(169, 22)
            Me.mnuFFTScaleType1.Tag = "1"
            Me.mnuFFTScaleType1.Text = "Square Amplitude"
            '
            'mnuWaterfallAGC
            '
            Me.mnuWaterfallAGC.Name = "mnuWaterfallAGC"
            Me.mnuWaterfallAGC.Size = New System.Drawing.Size(181, 22)
            Me.mnuWaterfallAGC.Text = "Waterfall AGC"
            '
            'mnuAlignafterLeftClick
            '
            Me.mnuAlignafterLeftClick.Name = "mnuAlignafterLeftClick"
            Me.mnuAlignafterLeftClick.Size = New System.Drawing.Size(181, 22)
            Me.mnuAlignafterLeftClick.Text = "Align after Left Click"
            '
            'mnuShift
            '
            Me.mnuShift.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuShiftSelect0, Me.mnuShiftSelect1, Me.mnuShiftSelect2, Me.mnuShiftSelect3})
            Me.mnuShift.Name = "mnuShift"
            Me.mnuShift.Size = New System.Drawing.Size(50, 20)
            Me.mnuShift.Text = "SHIFT"
            '
            'mnuShiftSelect0
            '
            Me.mnuShiftSelect0.Name = "mnuShiftSelect0"
            Me.mnuShiftSelect0.Size = New System.Drawing.Size(141, 22)
            Me.mnuShiftSelect0.Tag = "0"
            Me.mnuShiftSelect0.Text = "170hz"
            '
            'mnuShiftSelect1
            '
            Me.mnuShiftSelect1.Name = "mnuShiftSelect1"
            Me.mnuShiftSelect1.Size = New System.Drawing.Size(141, 22)
            Me.mnuShiftSelect1.Tag = "1"
            Me.mnuShiftSelect1.Text = "200hz"
            '
            'mnuShiftSelect2
            '
            Me.mnuShiftSelect2.Name = "mnuShiftSelect2"
            Me.mnuShiftSelect2.Size = New System.Drawing.Size(141, 22)
            Me.mnuShiftSelect2.Tag = "2"
            Me.mnuShiftSelect2.Text = "23hz"
            '
            'mnuShiftSelect3
            '
            Me.mnuShiftSelect3.Name = "mnuShiftSelect3"
            Me.mnuShiftSelect3.Size = New System.Drawing.Size(141, 22)
            Me.mnuShiftSelect3.Tag = "3"
            Me.mnuShiftSelect3.Text = "User Defined"
            '
            'mnuMultiChan
            '
            Me.mnuMultiChan.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMultiChanRX, Me.mnuSetNumberofChannels, Me.mnuSetMultiChanRXAFCLevel, Me.mnuSetMultiChanRXAFCRange, Me.mnuSetSpectrumSearchFrequenciesBase, Me.mnuSetChannelmarkerDisplay, Me.mnuShowAudioFreqOnly})
            Me.mnuMultiChan.Name = "mnuMultiChan"
            Me.mnuMultiChan.Size = New System.Drawing.Size(113, 20)
            Me.mnuMultiChan.Text = "Multi-Channel RX"
            '
            'mnuMultiChanRX
            '
            Me.mnuMultiChanRX.Name = "mnuMultiChanRX"
            Me.mnuMultiChanRX.Size = New System.Drawing.Size(248, 22)
            Me.mnuMultiChanRX.Text = "Enable Multi Channel RX"
            '
            'mnuSetNumberofChannels
            '
            Me.mnuSetNumberofChannels.Name = "mnuSetNumberofChannels"
            Me.mnuSetNumberofChannels.Size = New System.Drawing.Size(248, 22)
            Me.mnuSetNumberofChannels.Text = "Set Number of RX Channels"
            '
            'mnuSetMultiChanRXAFCLevel
            '
            Me.mnuSetMultiChanRXAFCLevel.Name = "mnuSetMultiChanRXAFCLevel"
            Me.mnuSetMultiChanRXAFCLevel.Size = New System.Drawing.Size(248, 22)
            Me.mnuSetMultiChanRXAFCLevel.Text = "Set AFC Search Level"
            '
            'mnuSetMultiChanRXAFCRange
            '
            Me.mnuSetMultiChanRXAFCRange.Name = "mnuSetMultiChanRXAFCRange"
            Me.mnuSetMultiChanRXAFCRange.Size = New System.Drawing.Size(248, 22)
            Me.mnuSetMultiChanRXAFCRange.Text = "Set AFC Search Range"
            '
            'mnuSetSpectrumSearchFrequenciesBase
            '
            Me.mnuSetSpectrumSearchFrequenciesBase.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSetSpectrumSearchFrequencies0, Me.mnuSetSpectrumSearchFrequencies1})
            Me.mnuSetSpectrumSearchFrequenciesBase.Name = "mnuSetSpectrumSearchFrequenciesBase"
            Me.mnuSetSpectrumSearchFrequenciesBase.Size = New System.Drawing.Size(248, 22)
            Me.mnuSetSpectrumSearchFrequenciesBase.Text = "Set Spectrum Search Frequencies"
            '
            'mnuSetSpectrumSearchFrequencies0
            '
            Me.mnuSetSpectrumSearchFrequencies0.Name = "mnuSetSpectrumSearchFrequencies0"
            Me.mnuSetSpectrumSearchFrequencies0.Size = New System.Drawing.Size(306, 22)
            Me.mnuSetSpectrumSearchFrequencies0.Tag = "0"
            Me.mnuSetSpectrumSearchFrequencies0.Text = "Set spectrum search range Lower Frequency"
            '
            'mnuSetSpectrumSearchFrequencies1
            '
            Me.mnuSetSpectrumSearchFrequencies1.Name = "mnuSetSpectrumSearchFrequencies1"
            Me.mnuSetSpectrumSearchFrequencies1.Size = New System.Drawing.Size(306, 22)
            Me.mnuSetSpectrumSearchFrequencies1.Tag = "1"
            Me.mnuSetSpectrumSearchFrequencies1.Text = "Set spectrum search range Upper Frequency"
            '
            'mnuSetChannelmarkerDisplay
            '
            Me.mnuSetChannelmarkerDisplay.Name = "mnuSetChannelmarkerDisplay"
            Me.mnuSetChannelmarkerDisplay.Size = New System.Drawing.Size(248, 22)
            Me.mnuSetChannelmarkerDisplay.Text = "Turn Channel Markers On"
            '
            'mnuShowAudioFreqOnly
            '
            Me.mnuShowAudioFreqOnly.Name = "mnuShowAudioFreqOnly"
            Me.mnuShowAudioFreqOnly.Size = New System.Drawing.Size(248, 22)
            Me.mnuShowAudioFreqOnly.Text = "Show Audio Frequency Only"
            '
            'mnuRTTYDemodulatorBase
            '
            Me.mnuRTTYDemodulatorBase.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRTTYDemodulator0, Me.mnuRTTYDemodulator1})
            Me.mnuRTTYDemodulatorBase.Name = "mnuRTTYDemodulatorBase"
            Me.mnuRTTYDemodulatorBase.Size = New System.Drawing.Size(119, 20)
            Me.mnuRTTYDemodulatorBase.Text = "RTTY Demodulator"
            '
            'mnuRTTYDemodulator0
            '
            Me.mnuRTTYDemodulator0.Name = "mnuRTTYDemodulator0"
            Me.mnuRTTYDemodulator0.Size = New System.Drawing.Size(93, 22)
            Me.mnuRTTYDemodulator0.Tag = "0"
            Me.mnuRTTYDemodulator0.Text = "IIR"
            '
            'mnuRTTYDemodulator1
            '
            Me.mnuRTTYDemodulator1.Name = "mnuRTTYDemodulator1"
            Me.mnuRTTYDemodulator1.Size = New System.Drawing.Size(93, 22)
            Me.mnuRTTYDemodulator1.Tag = "1"
            Me.mnuRTTYDemodulator1.Text = "FFT"
            '
            'ContextMenuStrip1
            '
            Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSetNotch, Me.mnuDelAllNotches, Me.ToolStripMenuItem1, Me.mnuTxCarrier, Me.ToolStripMenuItem2, Me.mnuBPFOff, Me.mnuRXFreqMove0, Me.mnuRXFreqMove1, Me.mnuRXFreqMove2})
            Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
            Me.ContextMenuStrip1.Size = New System.Drawing.Size(202, 170)
            '
            'mnuSetNotch
            '
            Me.mnuSetNotch.Name = "mnuSetNotch"
            Me.mnuSetNotch.Size = New System.Drawing.Size(201, 22)
            Me.mnuSetNotch.Text = "Set notch on here"
            '
            'mnuDelAllNotches
            '
            Me.mnuDelAllNotches.Name = "mnuDelAllNotches"
            Me.mnuDelAllNotches.Size = New System.Drawing.Size(201, 22)
            Me.mnuDelAllNotches.Text = "Delete all notches"
            '
            'ToolStripMenuItem1
            '
            Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
            Me.ToolStripMenuItem1.Size = New System.Drawing.Size(198, 6)
            '
            'mnuTxCarrier
            '
            Me.mnuTxCarrier.Name = "mnuTxCarrier"
            Me.mnuTxCarrier.Size = New System.Drawing.Size(201, 22)
            Me.mnuTxCarrier.Text = "Set TX Carrier on here"
            '
            'ToolStripMenuItem2
            '
            Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
            Me.ToolStripMenuItem2.Size = New System.Drawing.Size(198, 6)
            '
            'mnuBPFOff
            '
            Me.mnuBPFOff.Name = "mnuBPFOff"
            Me.mnuBPFOff.Size = New System.Drawing.Size(201, 22)
            Me.mnuBPFOff.Text = "Turn Off Bandpass Filter"
            '
            'mnuRXFreqMove0
            '
            Me.mnuRXFreqMove0.Name = "mnuRXFreqMove0"
            Me.mnuRXFreqMove0.Size = New System.Drawing.Size(201, 22)
            Me.mnuRXFreqMove0.Tag = "0"
            Me.mnuRXFreqMove0.Text = "RX 1 Freq Here"
            '
            'mnuRXFreqMove1
            '
            Me.mnuRXFreqMove1.Name = "mnuRXFreqMove1"
            Me.mnuRXFreqMove1.Size = New System.Drawing.Size(201, 22)
            Me.mnuRXFreqMove1.Tag = "1"
            Me.mnuRXFreqMove1.Text = "RX 2 Freq Here"
            '
            'mnuRXFreqMove2
            '
            Me.mnuRXFreqMove2.Name = "mnuRXFreqMove2"
            Me.mnuRXFreqMove2.Size = New System.Drawing.Size(201, 22)
            Me.mnuRXFreqMove2.Tag = "2"
            Me.mnuRXFreqMove2.Text = "RX 3 Freq Here"
            '
            'MMVARI
            '
            Me.MMVARI.Enabled = True
            Me.MMVARI.Location = New System.Drawing.Point(509, 335)
            Me.MMVARI.Name = "MMVARI"
            Me.MMVARI.OcxState = CType(resources.GetObject("MMVARI.OcxState"), System.Windows.Forms.AxHost.State)
            Me.MMVARI.Size = New System.Drawing.Size(100, 50)
            Me.MMVARI.TabIndex = 2
            Me.MMVARI.Visible = False
            '
            'TopBtnBar
            '
            Me.TopBtnBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.TopBtnBar.ColumnCount = 10
            Me.TopBtnBar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
            Me.TopBtnBar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
            Me.TopBtnBar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
            Me.TopBtnBar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
            Me.TopBtnBar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
            Me.TopBtnBar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
            Me.TopBtnBar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
            Me.TopBtnBar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
            Me.TopBtnBar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
            Me.TopBtnBar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
            Me.TopBtnBar.Controls.Add(Me.AFreq0, 7, 0)
            Me.TopBtnBar.Controls.Add(Me.Gain0, 9, 0)
            Me.TopBtnBar.Controls.Add(Me.TXFreq, 8, 0)
            Me.TopBtnBar.Controls.Add(Me.BtnTX, 0, 0)
            Me.TopBtnBar.Controls.Add(Me.BtnTXOff, 1, 0)
            Me.TopBtnBar.Controls.Add(Me.BtnAFC0, 2, 0)
            Me.TopBtnBar.Controls.Add(Me.BtnNET, 3, 0)
            Me.TopBtnBar.Controls.Add(Me.Alignbtn, 4, 0)
            Me.TopBtnBar.Controls.Add(Me.ModeSelect0, 5, 0)
            Me.TopBtnBar.Controls.Add(Me.Speed0, 6, 0)
            Me.TopBtnBar.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
            Me.TopBtnBar.Location = New System.Drawing.Point(12, 27)
            Me.TopBtnBar.Name = "TopBtnBar"
            Me.TopBtnBar.RowCount = 1
            Me.TopBtnBar.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
            Me.TopBtnBar.Size = New System.Drawing.Size(552, 23)
            Me.TopBtnBar.TabIndex = 10
            '
            'AFreq0
            '
            Me.AFreq0.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.AFreq0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.AFreq0.Location = New System.Drawing.Point(385, 0)
            Me.AFreq0.Margin = New System.Windows.Forms.Padding(0)
            Me.AFreq0.Name = "AFreq0"
            Me.AFreq0.Size = New System.Drawing.Size(55, 23)
            Me.AFreq0.TabIndex = 23
            Me.AFreq0.Tag = "0"
            Me.AFreq0.Text = "AFreq"
            Me.AFreq0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'Gain0
            '
            Me.Gain0.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Gain0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.Gain0.Location = New System.Drawing.Point(495, 0)
            Me.Gain0.Margin = New System.Windows.Forms.Padding(0)
            Me.Gain0.Name = "Gain0"
            Me.Gain0.Size = New System.Drawing.Size(57, 23)
            Me.Gain0.TabIndex = 12
            Me.Gain0.Tag = "0"
            Me.Gain0.Text = "Gain"
            Me.Gain0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'TXFreq
            '
            Me.TXFreq.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.TXFreq.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.TXFreq.Location = New System.Drawing.Point(443, 0)
            Me.TXFreq.Name = "TXFreq"
            Me.TXFreq.Size = New System.Drawing.Size(49, 23)
            Me.TXFreq.TabIndex = 12
            Me.TXFreq.Tag = "0"
            Me.TXFreq.Text = "TXFreq"
            Me.TXFreq.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'BtnTX
            '
            Me.BtnTX.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.BtnTX.Enabled = True
            Me.BtnTX.Location = New System.Drawing.Point(0, 0)
            Me.BtnTX.Margin = New System.Windows.Forms.Padding(0)
            Me.BtnTX.Name = "BtnTX"
            Me.BtnTX.OcxState = CType(resources.GetObject("BtnTX.OcxState"), System.Windows.Forms.AxHost.State)
            Me.BtnTX.Size = New System.Drawing.Size(55, 23)
            Me.BtnTX.TabIndex = 10
            '
            'BtnTXOff
            '
            Me.BtnTXOff.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.BtnTXOff.Enabled = True
            Me.BtnTXOff.Location = New System.Drawing.Point(55, 0)
            Me.BtnTXOff.Margin = New System.Windows.Forms.Padding(0)
            Me.BtnTXOff.Name = "BtnTXOff"
            Me.BtnTXOff.OcxState = CType(resources.GetObject("BtnTXOff.OcxState"), System.Windows.Forms.AxHost.State)
            Me.BtnTXOff.Size = New System.Drawing.Size(55, 23)
            Me.BtnTXOff.TabIndex = 13
            '
            'BtnAFC0
            '
            Me.BtnAFC0.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.BtnAFC0.Enabled = True
            Me.BtnAFC0.Location = New System.Drawing.Point(110, 0)
            Me.BtnAFC0.Margin = New System.Windows.Forms.Padding(0)
            Me.BtnAFC0.Name = "BtnAFC0"
            Me.BtnAFC0.OcxState = CType(resources.GetObject("BtnAFC0.OcxState"), System.Windows.Forms.AxHost.State)
            Me.BtnAFC0.Size = New System.Drawing.Size(55, 23)
            Me.BtnAFC0.TabIndex = 16
            Me.BtnAFC0.Tag = "0"
            '
            'BtnNET
            '
            Me.BtnNET.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.BtnNET.Enabled = True
            Me.BtnNET.Location = New System.Drawing.Point(165, 0)
            Me.BtnNET.Margin = New System.Windows.Forms.Padding(0)
            Me.BtnNET.Name = "BtnNET"
            Me.BtnNET.OcxState = CType(resources.GetObject("BtnNET.OcxState"), System.Windows.Forms.AxHost.State)
            Me.BtnNET.Size = New System.Drawing.Size(55, 23)
            Me.BtnNET.TabIndex = 17
            '
            'Alignbtn
            '
            Me.Alignbtn.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Alignbtn.Enabled = True
            Me.Alignbtn.Location = New System.Drawing.Point(220, 0)
            Me.Alignbtn.Margin = New System.Windows.Forms.Padding(0)
            Me.Alignbtn.Name = "Alignbtn"
            Me.Alignbtn.OcxState = CType(resources.GetObject("Alignbtn.OcxState"), System.Windows.Forms.AxHost.State)
            Me.Alignbtn.Size = New System.Drawing.Size(55, 23)
            Me.Alignbtn.TabIndex = 19
            '
            'ModeSelect0
            '
            Me.ModeSelect0.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.ModeSelect0.CausesValidation = False
            Me.ModeSelect0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.ModeSelect0.FormattingEnabled = True
            Me.ModeSelect0.Location = New System.Drawing.Point(275, 0)
            Me.ModeSelect0.Margin = New System.Windows.Forms.Padding(0)
            Me.ModeSelect0.Name = "ModeSelect0"
            Me.ModeSelect0.Size = New System.Drawing.Size(55, 21)
            Me.ModeSelect0.TabIndex = 20
            Me.ModeSelect0.Tag = "0"
            '
            'Speed0
            '
            Me.Speed0.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Speed0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.Speed0.FormattingEnabled = True
            Me.Speed0.Location = New System.Drawing.Point(330, 0)
            Me.Speed0.Margin = New System.Windows.Forms.Padding(0)
            Me.Speed0.Name = "Speed0"
            Me.Speed0.Size = New System.Drawing.Size(55, 21)
            Me.Speed0.TabIndex = 22
            Me.Speed0.Tag = "0"
            '
            'SpectrumPanel
            '
            Me.SpectrumPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.SpectrumPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
            Me.SpectrumPanel.BackColor = System.Drawing.SystemColors.Control
            Me.SpectrumPanel.ColumnCount = 2
            Me.SpectrumPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.010025!))
            Me.SpectrumPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 95.98997!))
            Me.SpectrumPanel.Controls.Add(Me.XMMVLvl0, 0, 0)
            Me.SpectrumPanel.Controls.Add(Me.XMMVView, 1, 0)
            Me.SpectrumPanel.Location = New System.Drawing.Point(12, 53)
            Me.SpectrumPanel.Margin = New System.Windows.Forms.Padding(0)
            Me.SpectrumPanel.Name = "SpectrumPanel"
            Me.SpectrumPanel.RowCount = 1
            Me.SpectrumPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
            Me.SpectrumPanel.Size = New System.Drawing.Size(557, 146)
            Me.SpectrumPanel.TabIndex = 13
            '
            'XMMVLvl0
            '
            Me.XMMVLvl0.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.XMMVLvl0.Enabled = True
            Me.XMMVLvl0.Location = New System.Drawing.Point(2, 0)
            Me.XMMVLvl0.Margin = New System.Windows.Forms.Padding(2, 0, 1, 0)
            Me.XMMVLvl0.Name = "XMMVLvl0"
            Me.XMMVLvl0.OcxState = CType(resources.GetObject("XMMVLvl0.OcxState"), System.Windows.Forms.AxHost.State)
            Me.XMMVLvl0.Size = New System.Drawing.Size(19, 113)
            Me.XMMVLvl0.TabIndex = 12
            Me.XMMVLvl0.Tag = "0"
            '
            'XMMVView
            '
            Me.XMMVView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.XMMVView.ContextMenuStrip = Me.ContextMenuStrip1
            Me.XMMVView.Enabled = True
            Me.XMMVView.Location = New System.Drawing.Point(25, 0)
            Me.XMMVView.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
            Me.XMMVView.Name = "XMMVView"
            Me.XMMVView.OcxState = CType(resources.GetObject("XMMVView.OcxState"), System.Windows.Forms.AxHost.State)
            Me.XMMVView.Size = New System.Drawing.Size(532, 113)
            Me.XMMVView.TabIndex = 13
            '
            'Channel1Panel
            '
            Me.Channel1Panel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Channel1Panel.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.Outset
            Me.Channel1Panel.ColumnCount = 9
            Me.Channel1Panel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.509786!))
            Me.Channel1Panel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.95107!))
            Me.Channel1Panel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.95107!))
            Me.Channel1Panel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.95107!))
            Me.Channel1Panel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.95107!))
            Me.Channel1Panel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.95107!))
            Me.Channel1Panel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 13.35733!))
            Me.Channel1Panel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.40039!))
            Me.Channel1Panel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.97712!))
            Me.Channel1Panel.Controls.Add(Me.Speed1, 0, 0)
            Me.Channel1Panel.Controls.Add(Me.ModeSelect1, 0, 0)
            Me.Channel1Panel.Controls.Add(Me.Label1, 0, 0)
            Me.Channel1Panel.Controls.Add(Me.AFreq1, 3, 0)
            Me.Channel1Panel.Controls.Add(Me.Swap0, 8, 0)
            Me.Channel1Panel.Controls.Add(Me.XMMVLvl1, 6, 0)
            Me.Channel1Panel.Controls.Add(Me.XMMVView1, 7, 0)
            Me.Channel1Panel.Controls.Add(Me.BtnAFC1, 5, 0)
            Me.Channel1Panel.Controls.Add(Me.Gain1, 4, 0)
            Me.Channel1Panel.Location = New System.Drawing.Point(14, 202)
            Me.Channel1Panel.Margin = New System.Windows.Forms.Padding(0)
            Me.Channel1Panel.Name = "Channel1Panel"
            Me.Channel1Panel.RowCount = 1
            Me.Channel1Panel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
            Me.Channel1Panel.Size = New System.Drawing.Size(557, 25)
            Me.Channel1Panel.TabIndex = 14
            '
            'Speed1
            '
            Me.Speed1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Speed1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.Speed1.FormattingEnabled = True
            Me.Speed1.Location = New System.Drawing.Point(88, 2)
            Me.Speed1.Margin = New System.Windows.Forms.Padding(0)
            Me.Speed1.Name = "Speed1"
            Me.Speed1.Size = New System.Drawing.Size(58, 21)
            Me.Speed1.TabIndex = 23
            Me.Speed1.Tag = "1"
            '
            'ModeSelect1
            '
            Me.ModeSelect1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.ModeSelect1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.ModeSelect1.FormattingEnabled = True
            Me.ModeSelect1.Location = New System.Drawing.Point(28, 2)
            Me.ModeSelect1.Margin = New System.Windows.Forms.Padding(0)
            Me.ModeSelect1.Name = "ModeSelect1"
            Me.ModeSelect1.Size = New System.Drawing.Size(58, 21)
            Me.ModeSelect1.TabIndex = 21
            Me.ModeSelect1.Tag = "1"
            '
            'Label1
            '
            Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label1.Location = New System.Drawing.Point(5, 5)
            Me.Label1.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(21, 15)
            Me.Label1.TabIndex = 18
            Me.Label1.Text = "1"
            Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'AFreq1
            '
            Me.AFreq1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.AFreq1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.AFreq1.Location = New System.Drawing.Point(148, 2)
            Me.AFreq1.Margin = New System.Windows.Forms.Padding(0)
            Me.AFreq1.Name = "AFreq1"
            Me.AFreq1.Size = New System.Drawing.Size(58, 21)
            Me.AFreq1.TabIndex = 24
            Me.AFreq1.Tag = "1"
            Me.AFreq1.Text = "AFreq"
            Me.AFreq1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'Swap0
            '
            Me.Swap0.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Swap0.Enabled = True
            Me.Swap0.Location = New System.Drawing.Point(495, 2)
            Me.Swap0.Margin = New System.Windows.Forms.Padding(4, 0, 0, 0)
            Me.Swap0.Name = "Swap0"
            Me.Swap0.OcxState = CType(resources.GetObject("Swap0.OcxState"), System.Windows.Forms.AxHost.State)
            Me.Swap0.Size = New System.Drawing.Size(60, 21)
            Me.Swap0.TabIndex = 29
            Me.Swap0.Tag = "0"
            '
            'XMMVLvl1
            '
            Me.XMMVLvl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.XMMVLvl1.Enabled = True
            Me.XMMVLvl1.Location = New System.Drawing.Point(329, 2)
            Me.XMMVLvl1.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
            Me.XMMVLvl1.Name = "XMMVLvl1"
            Me.XMMVLvl1.OcxState = CType(resources.GetObject("XMMVLvl1.OcxState"), System.Windows.Forms.AxHost.State)
            Me.XMMVLvl1.Size = New System.Drawing.Size(69, 21)
            Me.XMMVLvl1.TabIndex = 27
            Me.XMMVLvl1.Tag = "1"
            '
            'XMMVView1
            '
            Me.XMMVView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.XMMVView1.Enabled = True
            Me.XMMVView1.Location = New System.Drawing.Point(402, 2)
            Me.XMMVView1.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
            Me.XMMVView1.Name = "XMMVView1"
            Me.XMMVView1.OcxState = CType(resources.GetObject("XMMVView1.OcxState"), System.Windows.Forms.AxHost.State)
            Me.XMMVView1.Size = New System.Drawing.Size(87, 21)
            Me.XMMVView1.TabIndex = 28
            '
            'BtnAFC1
            '
            Me.BtnAFC1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.BtnAFC1.Enabled = True
            Me.BtnAFC1.Location = New System.Drawing.Point(270, 2)
            Me.BtnAFC1.Margin = New System.Windows.Forms.Padding(2, 0, 0, 0)
            Me.BtnAFC1.Name = "BtnAFC1"
            Me.BtnAFC1.OcxState = CType(resources.GetObject("BtnAFC1.OcxState"), System.Windows.Forms.AxHost.State)
            Me.BtnAFC1.Size = New System.Drawing.Size(56, 21)
            Me.BtnAFC1.TabIndex = 26
            Me.BtnAFC1.Tag = "1"
            '
            'Gain1
            '
            Me.Gain1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Gain1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.Gain1.Location = New System.Drawing.Point(208, 2)
            Me.Gain1.Margin = New System.Windows.Forms.Padding(0)
            Me.Gain1.Name = "Gain1"
            Me.Gain1.Size = New System.Drawing.Size(58, 21)
            Me.Gain1.TabIndex = 25
            Me.Gain1.Tag = "1"
            Me.Gain1.Text = "Gain"
            Me.Gain1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'Channel2Panel
            '
            Me.Channel2Panel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Channel2Panel.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.Outset
            Me.Channel2Panel.ColumnCount = 9
            Me.Channel2Panel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.909173!))
            Me.Channel2Panel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.90927!))
            Me.Channel2Panel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.90927!))
            Me.Channel2Panel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.90927!))
            Me.Channel2Panel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.90927!))
            Me.Channel2Panel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.90927!))
            Me.Channel2Panel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 13.30397!))
            Me.Channel2Panel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.33123!))
            Me.Channel2Panel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.90927!))
            Me.Channel2Panel.Controls.Add(Me.Speed2, 0, 0)
            Me.Channel2Panel.Controls.Add(Me.ModeSelect2, 0, 0)
            Me.Channel2Panel.Controls.Add(Me.Label2, 0, 0)
            Me.Channel2Panel.Controls.Add(Me.AFreq2, 3, 0)
            Me.Channel2Panel.Controls.Add(Me.Swap1, 8, 0)
            Me.Channel2Panel.Controls.Add(Me.XMMVView2, 7, 0)
            Me.Channel2Panel.Controls.Add(Me.XMMVLvl2, 6, 0)
            Me.Channel2Panel.Controls.Add(Me.BtnAFC2, 5, 0)
            Me.Channel2Panel.Controls.Add(Me.Gain2, 4, 0)
            Me.Channel2Panel.Location = New System.Drawing.Point(13, 228)
            Me.Channel2Panel.Margin = New System.Windows.Forms.Padding(0)
            Me.Channel2Panel.Name = "Channel2Panel"
            Me.Channel2Panel.RowCount = 1
            Me.Channel2Panel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
            Me.Channel2Panel.Size = New System.Drawing.Size(557, 25)
            Me.Channel2Panel.TabIndex = 15
            '
            'Speed2
            '
            Me.Speed2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Speed2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.Speed2.FormattingEnabled = True
            Me.Speed2.Location = New System.Drawing.Point(90, 2)
            Me.Speed2.Margin = New System.Windows.Forms.Padding(0)
            Me.Speed2.Name = "Speed2"
            Me.Speed2.Size = New System.Drawing.Size(58, 21)
            Me.Speed2.TabIndex = 23
            Me.Speed2.Tag = "2"
            '
            'ModeSelect2
            '
            Me.ModeSelect2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.ModeSelect2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.ModeSelect2.FormattingEnabled = True
            Me.ModeSelect2.Location = New System.Drawing.Point(30, 2)
            Me.ModeSelect2.Margin = New System.Windows.Forms.Padding(0)
            Me.ModeSelect2.Name = "ModeSelect2"
            Me.ModeSelect2.Size = New System.Drawing.Size(58, 21)
            Me.ModeSelect2.TabIndex = 21
            Me.ModeSelect2.Tag = "2"
            '
            'Label2
            '
            Me.Label2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label2.Location = New System.Drawing.Point(5, 5)
            Me.Label2.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(23, 15)
            Me.Label2.TabIndex = 18
            Me.Label2.Text = "2"
            Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'AFreq2
            '
            Me.AFreq2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.AFreq2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.AFreq2.Location = New System.Drawing.Point(150, 2)
            Me.AFreq2.Margin = New System.Windows.Forms.Padding(0)
            Me.AFreq2.Name = "AFreq2"
            Me.AFreq2.Size = New System.Drawing.Size(58, 21)
            Me.AFreq2.TabIndex = 24
            Me.AFreq2.Tag = "2"
            Me.AFreq2.Text = "AFreq"
            Me.AFreq2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'Swap1
            '
            Me.Swap1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Swap1.Enabled = True
            Me.Swap1.Location = New System.Drawing.Point(496, 2)
            Me.Swap1.Margin = New System.Windows.Forms.Padding(4, 0, 0, 0)
            Me.Swap1.Name = "Swap1"
            Me.Swap1.OcxState = CType(resources.GetObject("Swap1.OcxState"), System.Windows.Forms.AxHost.State)
            Me.Swap1.Size = New System.Drawing.Size(59, 21)
            Me.Swap1.TabIndex = 30
            Me.Swap1.Tag = "1"
            '
            'XMMVView2
            '
            Me.XMMVView2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.XMMVView2.Enabled = True
            Me.XMMVView2.Location = New System.Drawing.Point(404, 2)
            Me.XMMVView2.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
            Me.XMMVView2.Name = "XMMVView2"
            Me.XMMVView2.OcxState = CType(resources.GetObject("XMMVView2.OcxState"), System.Windows.Forms.AxHost.State)
            Me.XMMVView2.Size = New System.Drawing.Size(86, 21)
            Me.XMMVView2.TabIndex = 29
            '
            'XMMVLvl2
            '
            Me.XMMVLvl2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.XMMVLvl2.Enabled = True
            Me.XMMVLvl2.Location = New System.Drawing.Point(331, 2)
            Me.XMMVLvl2.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
            Me.XMMVLvl2.Name = "XMMVLvl2"
            Me.XMMVLvl2.OcxState = CType(resources.GetObject("XMMVLvl2.OcxState"), System.Windows.Forms.AxHost.State)
            Me.XMMVLvl2.Size = New System.Drawing.Size(69, 21)
            Me.XMMVLvl2.TabIndex = 27
            Me.XMMVLvl2.Tag = "2"
            '
            'BtnAFC2
            '
            Me.BtnAFC2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.BtnAFC2.Enabled = True
            Me.BtnAFC2.Location = New System.Drawing.Point(272, 2)
            Me.BtnAFC2.Margin = New System.Windows.Forms.Padding(2, 0, 0, 0)
            Me.BtnAFC2.Name = "BtnAFC2"
            Me.BtnAFC2.OcxState = CType(resources.GetObject("BtnAFC2.OcxState"), System.Windows.Forms.AxHost.State)
            Me.BtnAFC2.Size = New System.Drawing.Size(56, 21)
            Me.BtnAFC2.TabIndex = 26
            Me.BtnAFC2.Tag = "2"
            '
            'Gain2
            '
            Me.Gain2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Gain2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.Gain2.Location = New System.Drawing.Point(210, 2)
            Me.Gain2.Margin = New System.Windows.Forms.Padding(0)
            Me.Gain2.Name = "Gain2"
            Me.Gain2.Size = New System.Drawing.Size(58, 21)
            Me.Gain2.TabIndex = 25
            Me.Gain2.Tag = "2"
            Me.Gain2.Text = "Gain"
            Me.Gain2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'ModeSelect3
            '
            Me.ModeSelect3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.ModeSelect3.BackColor = System.Drawing.Color.White
            Me.ModeSelect3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.ModeSelect3.FormattingEnabled = True
            Me.ModeSelect3.Location = New System.Drawing.Point(30, 2)
            Me.ModeSelect3.Margin = New System.Windows.Forms.Padding(0)
            Me.ModeSelect3.Name = "ModeSelect3"
            Me.ModeSelect3.Size = New System.Drawing.Size(59, 21)
            Me.ModeSelect3.TabIndex = 21
            Me.ModeSelect3.Tag = "3"
            '
            'Channel3Panel
            '
            Me.Channel3Panel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Channel3Panel.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.Outset
            Me.Channel3Panel.ColumnCount = 9
            Me.Channel3Panel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.904922!))
            Me.Channel3Panel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 11.01132!))
            Me.Channel3Panel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.89982!))
            Me.Channel3Panel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.89982!))
            Me.Channel3Panel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.89982!))
            Me.Channel3Panel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.89982!))
            Me.Channel3Panel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 13.27964!))
            Me.Channel3Panel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.305!))
            Me.Channel3Panel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.89982!))
            Me.Channel3Panel.Controls.Add(Me.Swap2, 8, 0)
            Me.Channel3Panel.Controls.Add(Me.XMMVView3, 7, 0)
            Me.Channel3Panel.Controls.Add(Me.XMMVLvl3, 6, 0)
            Me.Channel3Panel.Controls.Add(Me.BtnAFC3, 5, 0)
            Me.Channel3Panel.Controls.Add(Me.Gain3, 4, 0)
            Me.Channel3Panel.Controls.Add(Me.AFreq3, 3, 0)
            Me.Channel3Panel.Controls.Add(Me.Speed3, 2, 0)
            Me.Channel3Panel.Controls.Add(Me.Label6, 0, 0)
            Me.Channel3Panel.Controls.Add(Me.ModeSelect3, 1, 0)
            Me.Channel3Panel.Location = New System.Drawing.Point(12, 254)
            Me.Channel3Panel.Margin = New System.Windows.Forms.Padding(0)
            Me.Channel3Panel.Name = "Channel3Panel"
            Me.Channel3Panel.RowCount = 1
            Me.Channel3Panel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
            Me.Channel3Panel.Size = New System.Drawing.Size(557, 25)
            Me.Channel3Panel.TabIndex = 16
            '
            'Swap2
            '
            Me.Swap2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Swap2.Enabled = True
            Me.Swap2.Location = New System.Drawing.Point(497, 2)
            Me.Swap2.Margin = New System.Windows.Forms.Padding(4, 0, 0, 0)
            Me.Swap2.Name = "Swap2"
            Me.Swap2.OcxState = CType(resources.GetObject("Swap2.OcxState"), System.Windows.Forms.AxHost.State)
            Me.Swap2.Size = New System.Drawing.Size(58, 21)
            Me.Swap2.TabIndex = 30
            Me.Swap2.Tag = "2"
            '
            'XMMVView3
            '
            Me.XMMVView3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.XMMVView3.Enabled = True
            Me.XMMVView3.Location = New System.Drawing.Point(405, 2)
            Me.XMMVView3.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
            Me.XMMVView3.Name = "XMMVView3"
            Me.XMMVView3.OcxState = CType(resources.GetObject("XMMVView3.OcxState"), System.Windows.Forms.AxHost.State)
            Me.XMMVView3.Size = New System.Drawing.Size(86, 21)
            Me.XMMVView3.TabIndex = 29
            '
            'XMMVLvl3
            '
            Me.XMMVLvl3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.XMMVLvl3.Enabled = True
            Me.XMMVLvl3.Location = New System.Drawing.Point(332, 2)
            Me.XMMVLvl3.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
            Me.XMMVLvl3.Name = "XMMVLvl3"
            Me.XMMVLvl3.OcxState = CType(resources.GetObject("XMMVLvl3.OcxState"), System.Windows.Forms.AxHost.State)
            Me.XMMVLvl3.Size = New System.Drawing.Size(69, 21)
            Me.XMMVLvl3.TabIndex = 27
            Me.XMMVLvl3.Tag = "3"
            '
            'BtnAFC3
            '
            Me.BtnAFC3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.BtnAFC3.Enabled = True
            Me.BtnAFC3.Location = New System.Drawing.Point(273, 2)
            Me.BtnAFC3.Margin = New System.Windows.Forms.Padding(2, 0, 0, 0)
            Me.BtnAFC3.Name = "BtnAFC3"
            Me.BtnAFC3.OcxState = CType(resources.GetObject("BtnAFC3.OcxState"), System.Windows.Forms.AxHost.State)
            Me.BtnAFC3.Size = New System.Drawing.Size(56, 21)
            Me.BtnAFC3.TabIndex = 26
            Me.BtnAFC3.Tag = "3"
            '
            'Gain3
            '
            Me.Gain3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Gain3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.Gain3.Location = New System.Drawing.Point(211, 2)
            Me.Gain3.Margin = New System.Windows.Forms.Padding(0)
            Me.Gain3.Name = "Gain3"
            Me.Gain3.Size = New System.Drawing.Size(58, 21)
            Me.Gain3.TabIndex = 25
            Me.Gain3.Tag = "3"
            Me.Gain3.Text = "Gain"
            Me.Gain3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'AFreq3
            '
            Me.AFreq3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.AFreq3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.AFreq3.Location = New System.Drawing.Point(151, 2)
            Me.AFreq3.Margin = New System.Windows.Forms.Padding(0)
            Me.AFreq3.Name = "AFreq3"
            Me.AFreq3.Size = New System.Drawing.Size(58, 21)
            Me.AFreq3.TabIndex = 24
            Me.AFreq3.Tag = "3"
            Me.AFreq3.Text = "AFreq"
            Me.AFreq3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'Speed3
            '
            Me.Speed3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Speed3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.Speed3.FormattingEnabled = True
            Me.Speed3.Location = New System.Drawing.Point(91, 2)
            Me.Speed3.Margin = New System.Windows.Forms.Padding(0)
            Me.Speed3.Name = "Speed3"
            Me.Speed3.Size = New System.Drawing.Size(58, 21)
            Me.Speed3.TabIndex = 23
            Me.Speed3.Tag = "3"
            '
            'Label6
            '
            Me.Label6.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label6.Location = New System.Drawing.Point(5, 5)
            Me.Label6.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
            Me.Label6.Name = "Label6"
            Me.Label6.Size = New System.Drawing.Size(23, 15)
            Me.Label6.TabIndex = 18
            Me.Label6.Text = "3"
            Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'Timer1
            '
            Me.Timer1.Enabled = True
            Me.Timer1.Interval = 5000
            '
            'Timer2
            '
            Me.Timer2.Interval = 4000
            '
            'UpdateFreq
            '
            Me.UpdateFreq.Enabled = True
            Me.UpdateFreq.Interval = 750
            '
            'PSKEngine
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.ClientSize = New System.Drawing.Size(576, 281)
            Me.Controls.Add(Me.Channel3Panel)
            Me.Controls.Add(Me.Channel1Panel)
            Me.Controls.Add(Me.Channel2Panel)
            Me.Controls.Add(Me.SpectrumPanel)
            Me.Controls.Add(Me.MMVARI)
            Me.Controls.Add(Me.TopBtnBar)
            Me.Controls.Add(Me.MenuStrip1)
            Me.DoubleBuffered = True
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.MainMenuStrip = Me.MenuStrip1
            Me.Name = "PSKEngine"
            Me.Text = "PSKEngine"
            Me.MenuStrip1.ResumeLayout(False)
            Me.MenuStrip1.PerformLayout()
            Me.ContextMenuStrip1.ResumeLayout(False)
            CType(Me.MMVARI, System.ComponentModel.ISupportInitialize).EndInit()
            Me.TopBtnBar.ResumeLayout(False)
            CType(Me.BtnTX, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.BtnTXOff, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.BtnAFC0, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.BtnNET, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.Alignbtn, System.ComponentModel.ISupportInitialize).EndInit()
            Me.SpectrumPanel.ResumeLayout(False)
            CType(Me.XMMVLvl0, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.XMMVView, System.ComponentModel.ISupportInitialize).EndInit()
            Me.Channel1Panel.ResumeLayout(False)
            CType(Me.Swap0, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.XMMVLvl1, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.XMMVView1, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.BtnAFC1, System.ComponentModel.ISupportInitialize).EndInit()
            Me.Channel2Panel.ResumeLayout(False)
            CType(Me.Swap1, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.XMMVView2, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.XMMVLvl2, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.BtnAFC2, System.ComponentModel.ISupportInitialize).EndInit()
            Me.Channel3Panel.ResumeLayout(False)
            CType(Me.Swap2, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.XMMVView3, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.XMMVLvl3, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.BtnAFC3, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
    End Class
End Namespace
