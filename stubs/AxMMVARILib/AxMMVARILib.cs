// Stand-in for AxMMVARILib, the ActiveX wrappers of an outside PSK/RTTY modem program (the modem
// AxMMVARI, its buttons AxXMMVBtn, spectrum/waterfall views AxXMMVView and level meters
// AxXMMVLvl). That program does not run here: these are plain controls (not AxHost) that keep
// the settings the logger gives them; the modem draws nothing and raises only OnMode (channel and
// the mode's index in its list) when the logger sets strMode(channel), and OnSpeed (channel) when
// it sets dblSpeed(channel); the buttons show their caption and toggle on a click. Only the members
// the logger calls are here.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace AxMMVARILib
{
    /// <summary>A property the logger reads and writes with an index, as in MMVARI.wRxCarrier(0).</summary>
    public class Indexed<T>
    {
        readonly T[] values = new T[32];
        readonly Action<int> changed;
        public Indexed() { }
        public Indexed(Action<int> changed) { this.changed = changed; }
        public Indexed(params T[] initial) { initial.CopyTo(values, 0); }
        public T this[int index] { get { return values[index]; } set { values[index] = value; changed?.Invoke(index); } }
    }

    public abstract class AxStandIn : Control, ISupportInitialize
    {
        public AxHost.State OcxState { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
    }

    public class AxMMVARI : AxStandIn
    {
        public Indexed<short> wRxCarrier { get; } = new Indexed<short>();
        public short get_wRxCarrier(int index) { return wRxCarrier[index]; }
        public void set_wRxCarrier(int index, short value) { wRxCarrier[index] = value; }
        public Indexed<double> dblRxShift { get; } = new Indexed<double>();
        public double get_dblRxShift(int index) { return dblRxShift[index]; }
        public Indexed<bool> bAFC { get; } = new Indexed<bool>();
        public void set_bAFC(int index, bool value) { bAFC[index] = value; }
        public Indexed<string> strMode { get; }
        // The mode list, in the order the logger selects it by index: 4 is PSK ("bpsk", PSK31-250
        // from the entry window), 5 and 6 are RTTY lower and upper sideband (the entry window's
        // InStatePSKMode, TinyFSK's entries 5 and 6); the names are those PSKEngine's
        // ModeSelect_Click turns into strMode, in its order.
        static readonly string[] modeNames = { "GMSK", "FSK", "FSK-W", "BPSK", "bpsk", "rtty-L", "rtty-U", "mfsk-L", "mfsk-U", "qpsk-L", "qpsk-U" };
        public Indexed<string> strModeList { get; } = new Indexed<string>(modeNames);
        public Indexed<double> dblSpeed { get; }
        public Indexed<short> wSN { get; } = new Indexed<short>();
        public Indexed<bool> bRxEnabled { get; } = new Indexed<bool>();
        public Indexed<short> wRxCenter { get; } = new Indexed<short>();
        public Indexed<bool> bRTTYFFT { get; } = new Indexed<bool>();
        public Indexed<bool> bPTTLines { get; } = new Indexed<bool>();
        public Indexed<bool> bUOS { get; } = new Indexed<bool>();
        public Indexed<short> wSQLevel { get; } = new Indexed<short>();

        public AxMMVARI()
        {
            strMode = new Indexed<string>(ch => OnMode?.Invoke(this, new _DMMVARIEvents_OnModeEvent { nIndex = (short)ch, mIndex = (short)Array.IndexOf(modeNames, strMode[ch]) }));
            dblSpeed = new Indexed<double>(ch => OnSpeed?.Invoke(this, new _DMMVARIEvents_OnSpeedEvent { nIndex = (short)ch }));
        }

        public short wTxCarrier { get; set; }
        public double dblTxShift { get; set; }
        public bool bCOMFSK { get; set; }
        public short wCollectType { get; set; }
        public short wAFCWidth { get; set; }
        public short wAFCLevel { get; set; }
        public bool bNET { get; set; }
        public short wFFTType { get; set; }
        public bool bTX { get; set; }
        public double dblSampleFreq { get; set; }
        public double dblTxOffset { get; set; }
        public bool bATC { get; set; }
        public bool bActive { get; set; }
        public string strSoundID { get; set; }
        public string strPTTPort { get; set; }
        public int dwHandle { get { return 0; } }
        public bool bReqRX { get; set; }
        public bool bSendSingleTone { get; set; }
        public short wModeMax { get { return (short)modeNames.Length; } }
        public short wSoundRxFIFO { get; set; }
        public short wSoundTxFIFO { get; set; }
        public short wSoundCH { get; set; }
        public short wModGain { get; set; }
        public bool bHPF { get; set; }
        public bool bTreatCenterMFSK { get; set; }
        public short wBufferCount { get; set; }
        public short wNumNotches { get; private set; }

        public void SetTX(int state) { bTX = state != 0; }
        public void SendChar(short c) { }
        public void SendText(string text) { }
        public void SendCWID(string cwid) { }
        public void CreateCustomFilterByKW(short type, short taps, double f1, double f2, double att) { }
        public void DeleteCustomFilter() { }
        public void AddNotchFreq(short frequency) { wNumNotches++; }
        public void DeleteNotch(int index) { wNumNotches = (short)(index < 0 ? 0 : Math.Max(0, wNumNotches - 1)); }
        public void SetClockAdjust(int samples, double frequency) { }
        public void AdjustClock(int samples) { }

        public event _DMMVARIEvents_OnClockAdjustEventHandler OnClockAdjust;
        public event _DMMVARIEvents_OnDrawFFTEventHandler OnDrawFFT;
        public event _DMMVARIEvents_OnDrawWaveEventHandler OnDrawWave;
        public event _DMMVARIEvents_OnModeEventHandler OnMode;
        public event _DMMVARIEvents_OnNETEventHandler OnNET;
        public event _DMMVARIEvents_OnPTTEventHandler OnPTT;
        public event _DMMVARIEvents_OnRxCarrierEventHandler OnRxCarrier;
        public event _DMMVARIEvents_OnRxCharEventHandler OnRxChar;
        public event _DMMVARIEvents_OnSpeedEventHandler OnSpeed;
        public event _DMMVARIEvents_OnTxCarrierEventHandler OnTxCarrier;
        public event _DMMVARIEvents_OnTxStateEventHandler OnTxState;
    }

    public delegate void _DMMVARIEvents_OnClockAdjustEventHandler(object sender, _DMMVARIEvents_OnClockAdjustEvent e);
    public delegate void _DMMVARIEvents_OnDrawFFTEventHandler(object sender, _DMMVARIEvents_OnDrawFFTEvent e);
    public delegate void _DMMVARIEvents_OnDrawWaveEventHandler(object sender, _DMMVARIEvents_OnDrawWaveEvent e);
    public delegate void _DMMVARIEvents_OnModeEventHandler(object sender, _DMMVARIEvents_OnModeEvent e);
    public delegate void _DMMVARIEvents_OnNETEventHandler(object sender, _DMMVARIEvents_OnNETEvent e);
    public delegate void _DMMVARIEvents_OnPTTEventHandler(object sender, _DMMVARIEvents_OnPTTEvent e);
    public delegate void _DMMVARIEvents_OnRxCarrierEventHandler(object sender, _DMMVARIEvents_OnRxCarrierEvent e);
    public delegate void _DMMVARIEvents_OnRxCharEventHandler(object sender, _DMMVARIEvents_OnRxCharEvent e);
    public delegate void _DMMVARIEvents_OnSpeedEventHandler(object sender, _DMMVARIEvents_OnSpeedEvent e);
    public delegate void _DMMVARIEvents_OnTxCarrierEventHandler(object sender, _DMMVARIEvents_OnTxCarrierEvent e);
    public delegate void _DMMVARIEvents_OnTxStateEventHandler(object sender, _DMMVARIEvents_OnTxStateEvent e);

    public class _DMMVARIEvents_OnClockAdjustEvent { }
    public class _DMMVARIEvents_OnDrawFFTEvent { public short wCount; }
    public class _DMMVARIEvents_OnDrawWaveEvent { }
    public class _DMMVARIEvents_OnModeEvent { public short nIndex; public short mIndex; }
    public class _DMMVARIEvents_OnNETEvent { public bool bNET; }
    public class _DMMVARIEvents_OnPTTEvent { public short wTX; }
    public class _DMMVARIEvents_OnRxCarrierEvent { public short nIndex; public short wFreq; }
    public class _DMMVARIEvents_OnRxCharEvent { public short nIndex; public string strChar; }
    public class _DMMVARIEvents_OnSpeedEvent { public short nIndex; }
    public class _DMMVARIEvents_OnTxCarrierEvent { }
    public class _DMMVARIEvents_OnTxStateEvent { public short wState; }

    /// <summary>A caption button that toggles CtlState and raises OnLButtonClick on a left click.</summary>
    public class AxXMMVBtn : AxStandIn
    {
        bool state;
        Color textColor = Color.Black;

        public bool CtlState { get { return state; } set { state = value; Invalidate(); } }
        public Color TextColor { get { return textColor; } set { textColor = value; Invalidate(); } }
        public string Caption { get { return Text; } set { Text = value; Invalidate(); } }
        public event EventHandler OnLButtonClick;

        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            if (e.Button != MouseButtons.Left) return;
            CtlState = !CtlState;
            OnLButtonClick?.Invoke(this, EventArgs.Empty);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            ControlPaint.DrawButton(e.Graphics, ClientRectangle, state ? ButtonState.Pushed : ButtonState.Normal);
            TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, textColor, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
        }
    }

    public class AxXMMVView : AxStandIn
    {
        public Indexed<int> ColorWater { get; } = new Indexed<int>();
        public Indexed<int> ColorFFT { get; } = new Indexed<int>();
        public Indexed<short> wWaterLevel { get; } = new Indexed<short>();
        public short wType { get; set; }
        public bool bAttachMouse { get; set; }
        public short wWidthFreq { get; set; }
        public short wBaseFreq { get; set; }
        public bool bShowSubChannelMarkers { get; set; }
        public bool bWaterAGC { get; set; }
        public bool bLSB { get; set; }
        public short wMouseNotch { get { return 0; } }
        public short wCursorFreq { get; set; }
        public int dwFreqHz { get; set; }
        public bool bHighQuality { get; set; }

        public void Draw(int handle) { }
        public void DrawWave(int handle) { }
        public void DrawSmallWater(int handle, short channel) { }

        public event _DXMMVViewEvents_OnLMouseDownEventHandler OnLMouseDown;
        public event _DXMMVViewEvents_OnLMouseMoveEventHandler OnLMouseMove;
        public event _DXMMVViewEvents_OnLMouseUpEventHandler OnLMouseUp;
        public event _DXMMVViewEvents_OnRMouseDownEventHandler OnRMouseDown;
        public event _DXMMVViewEvents_OnWindowsRMouseUpEventHandler OnWindowsRMouseUp;
        public event _DXMMVViewEvents_OnWindowsLMouseDownEventHandler OnWindowsLMouseDown;
        public event _DXMMVViewEvents_OnWindowsLMouseUpEventHandler OnWindowsLMouseUp;
        public event _DXMMVViewEvents_OnWindowsMouseMoveEventHandler OnWindowsMouseMove;
    }

    public delegate void _DXMMVViewEvents_OnLMouseDownEventHandler(object sender, _DXMMVViewEvents_OnLMouseDownEvent e);
    public delegate void _DXMMVViewEvents_OnLMouseMoveEventHandler(object sender, _DXMMVViewEvents_OnLMouseMoveEvent e);
    public delegate void _DXMMVViewEvents_OnLMouseUpEventHandler(object sender, _DXMMVViewEvents_OnLMouseUpEvent e);
    public delegate void _DXMMVViewEvents_OnRMouseDownEventHandler(object sender, _DXMMVViewEvents_OnRMouseDownEvent e);
    public delegate void _DXMMVViewEvents_OnWindowsRMouseUpEventHandler(object sender, _DXMMVViewEvents_OnWindowsRMouseUpEvent e);
    public delegate void _DXMMVViewEvents_OnWindowsLMouseDownEventHandler(object sender, _DXMMVViewEvents_OnWindowsLMouseDownEvent e);
    public delegate void _DXMMVViewEvents_OnWindowsLMouseUpEventHandler(object sender, _DXMMVViewEvents_OnWindowsLMouseUpEvent e);
    public delegate void _DXMMVViewEvents_OnWindowsMouseMoveEventHandler(object sender, _DXMMVViewEvents_OnWindowsMouseMoveEvent e);

    public class _DXMMVViewEvents_OnLMouseDownEvent { public short wFreq; }
    public class _DXMMVViewEvents_OnLMouseMoveEvent { public short wFreq; }
    public class _DXMMVViewEvents_OnLMouseUpEvent { public short wFreq; }
    public class _DXMMVViewEvents_OnRMouseDownEvent { public short wFreq; }
    public class _DXMMVViewEvents_OnWindowsRMouseUpEvent { public short wX; public short wY; }
    public class _DXMMVViewEvents_OnWindowsLMouseDownEvent { public short wX; public short wY; }
    public class _DXMMVViewEvents_OnWindowsLMouseUpEvent { public short wX; public short wY; }
    public class _DXMMVViewEvents_OnWindowsMouseMoveEvent { public short wX; public short wY; }

    public class AxXMMVLvl : AxStandIn
    {
        public void Draw(int handle, short channel) { }
        public event _DXMMVLvlEvents_OnLMouseDownEventHandler OnLMouseDown;
    }

    public delegate void _DXMMVLvlEvents_OnLMouseDownEventHandler(object sender, _DXMMVLvlEvents_OnLMouseDownEvent e);
    public class _DXMMVLvlEvents_OnLMouseDownEvent { public short wLevel; }
}
