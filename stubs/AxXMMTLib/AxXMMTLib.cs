// Stand-in for AxXMMTLib.AxXMMR, the ActiveX remote-control link to an outside RTTY modem
// program. That program does not run here: AxXMMR is a plain control (not AxHost) that keeps
// the settings the logger gives it, starts nothing and raises no events, so the logger sees an
// engine that never connects. Only the members the logger calls are here.
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace AxXMMTLib
{
    public class AxXMMR : Control, ISupportInitialize
    {
        public AxHost.State OcxState { get; set; }
        public void BeginInit() { }
        public void EndInit() { }

        public string InvokeCommand { get; set; }
        public string ComName { get; set; }
        public string Title { get; set; }
        public bool bActive { get; set; }
        public bool bInvoking { get { return false; } }
        public bool VisibleMmtty { get; set; }
        public bool PTT { get; set; }
        /// <summary>Version of the connected program; empty, since none connects.</summary>
        public string verMMTTY { get { return ""; } }
        public int hwnd { get { return IsHandleCreated ? Handle.ToInt32() : 0; } }
        public short sOnExit { get { return 1; } }
        public short sOnShow { get { return 2; } }
        public short sOnHide { get { return 3; } }
        public int kickHello { get { return 0; } }

        /// <summary>Posts a message to the modem program; false, as none is running.</summary>
        public bool PostMmttyMessage(int msg, int param) { return false; }
        public bool PostMmttyMessage(int msg, int param, int window) { return false; }
        public void SendString(string text) { }
        public void SetMmttyPTT(int state) { PTT = state != 0; }

        public event _DXMMREvents_OnCharRcvdEventHandler OnCharRcvd;
        public event _DXMMREvents_OnComNameChangedEventHandler OnComNameChanged;
        public event EventHandler OnConnected;
        public event _DXMMREvents_OnDisconnectedEventHandler OnDisconnected;
        public event _DXMMREvents_OnNotifyFFTEventHandler OnNotifyFFT;
        public event _DXMMREvents_OnNotifyNMMREventHandler OnNotifyNMMR;
        public event _DXMMREvents_OnPttEventEventHandler OnPttEvent;
        public event _DXMMREvents_OnSwitchChangedEventHandler OnSwitchChanged;
    }

    public delegate void _DXMMREvents_OnCharRcvdEventHandler(object sender, _DXMMREvents_OnCharRcvdEvent e);
    public delegate void _DXMMREvents_OnComNameChangedEventHandler(object sender, _DXMMREvents_OnComNameChangedEvent e);
    public delegate void _DXMMREvents_OnDisconnectedEventHandler(object sender, _DXMMREvents_OnDisconnectedEvent e);
    public delegate void _DXMMREvents_OnNotifyFFTEventHandler(object sender, _DXMMREvents_OnNotifyFFTEvent e);
    public delegate void _DXMMREvents_OnNotifyNMMREventHandler(object sender, _DXMMREvents_OnNotifyNMMREvent e);
    public delegate void _DXMMREvents_OnPttEventEventHandler(object sender, _DXMMREvents_OnPttEventEvent e);
    public delegate void _DXMMREvents_OnSwitchChangedEventHandler(object sender, _DXMMREvents_OnSwitchChangedEvent e);

    public class _DXMMREvents_OnCharRcvdEvent { public int status; }
    public class _DXMMREvents_OnComNameChangedEvent { public int status; }
    public class _DXMMREvents_OnDisconnectedEvent { public int status; }
    public class _DXMMREvents_OnNotifyFFTEvent { public int status; }
    public class _DXMMREvents_OnNotifyNMMREvent { public int status; }
    public class _DXMMREvents_OnPttEventEvent { public int status; }
    public class _DXMMREvents_OnSwitchChangedEvent { public int status; }
}
