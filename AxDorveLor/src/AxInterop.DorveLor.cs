/*
 * Wraps a COM ActiveX control, selected by its class id, as a Windows Forms control so that a form
 * can host it and call it from managed code. The base class creates the control. AttachInterfaces
 * then stores the control's dispatch interface in ocx, and each property and method here forwards
 * to that field, throwing InvalidActiveXStateException while the field is still null. CreateSink
 * connects an event multicaster to the control's event interface and keeps the connection cookie
 * so DetachSink can undo the connection. The two events keep their handlers in private delegate
 * fields that are updated without locks, and the internal Raise methods invoke those fields.
 */
namespace AxDorveLor {
    /// <summary>
    /// Naming PlayDone here makes it the event the Windows Forms designer wires up by default, so
    /// the string must keep matching the event declared below.
    /// </summary>
    [System.ComponentModel.DefaultEvent("PlayDone")]
    [System.ComponentModel.DesignTimeVisible(true)]
    [System.Windows.Forms.AxHost.ClsidAttribute("{7de62c46-68f3-4bb6-a44e-a5c49be34208}")]
    public class AxN1MMV12Wave : System.Windows.Forms.AxHost {
        /// <summary>
        /// Null from construction until AttachInterfaces succeeds in casting the hosted object.
        /// Every member below tests it first, so a failed cast leaves the wrapper raising
        /// InvalidActiveXStateException rather than half-working.
        /// </summary>
        private DorveLor._DN1MMV12Wave ocx;

        /// <summary>
        /// Created in CreateSink with a reference back to this wrapper. It is the object registered
        /// with the control's connection point, so the control's events reach managed code through
        /// it.
        /// </summary>
        private AxN1MMV12WaveEventMulticaster eventMulticaster;

        /// <summary>
        /// Holds the connection-point registration made in CreateSink so that DetachSink can
        /// disconnect it. It stays null if CreateSink threw before assigning it.
        /// </summary>
        private System.Windows.Forms.AxHost.ConnectionPointCookie cookie;

        /// <summary>
        /// Passing the class id to AxHost decides which COM class gets instantiated. The body is
        /// empty because the remaining setup happens later, in the overridden AttachInterfaces and
        /// CreateSink hooks.
        /// </summary>
        public AxN1MMV12Wave() : 
                base("7de62c46-68f3-4bb6-a44e-a5c49be34208") {
        }
        
        /// <summary>
        /// Hidden keeps the designer from writing this property into generated initialization code,
        /// so it has to be set at runtime after the control exists. DispId 1 ties it to the
        /// dispatch member of that id, and the ids 1 to 20 on these properties must stay aligned
        /// with the COM interface.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        public virtual int RecordBitsPerSample {
            get {
                // The null check turns a call made too early, or made after interface attachment
                // failed, into an exception that names the property and says whether it was a get
                // or a set, rather than a bare NullReferenceException.
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("RecordBitsPerSample", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // Each read is a new call on the control's interface. Nothing is cached or
                // range-checked on this side.
                return this.ocx.RecordBitsPerSample;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("RecordBitsPerSample", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The value goes to the control unvalidated, so any rejection comes from the
                // control itself.
                this.ocx.RecordBitsPerSample = value;
            }
        }
        
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        public virtual int RecordSamplesPerSecond {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("RecordSamplesPerSecond", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.RecordSamplesPerSecond;
            }
            set {
                // The same guard as the getter, but it reports PropertySet so the exception shows
                // that a write was attempted.
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("RecordSamplesPerSecond", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.RecordSamplesPerSecond = value;
            }
        }
        
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        public virtual string PlayFileName {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PlayFileName", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PlayFileName;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PlayFileName", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.PlayFileName = value;
            }
        }
        
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        public virtual string RecordFileName {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("RecordFileName", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.RecordFileName;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("RecordFileName", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.RecordFileName = value;
            }
        }
        
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        public virtual bool PlayAuto {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PlayAuto", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PlayAuto;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PlayAuto", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.PlayAuto = value;
            }
        }
        
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        public virtual short RecordChannels {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("RecordChannels", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.RecordChannels;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("RecordChannels", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.RecordChannels = value;
            }
        }
        
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        public virtual int RecordDeviceIndex {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("RecordDeviceIndex", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.RecordDeviceIndex;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("RecordDeviceIndex", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.RecordDeviceIndex = value;
            }
        }
        
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(8)]
        public virtual int RecordDeviceSourceIndex {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("RecordDeviceSourceIndex", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.RecordDeviceSourceIndex;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("RecordDeviceSourceIndex", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.RecordDeviceSourceIndex = value;
            }
        }
        
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(9)]
        public virtual int PlayDeviceIndex {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PlayDeviceIndex", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PlayDeviceIndex;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PlayDeviceIndex", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.PlayDeviceIndex = value;
            }
        }
        
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(10)]
        public virtual int PlayMuteDeviceSourceIndex {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PlayMuteDeviceSourceIndex", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PlayMuteDeviceSourceIndex;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PlayMuteDeviceSourceIndex", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.PlayMuteDeviceSourceIndex = value;
            }
        }
        
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(11)]
        public virtual short RecordMaxLengthSeconds {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("RecordMaxLengthSeconds", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.RecordMaxLengthSeconds;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("RecordMaxLengthSeconds", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.RecordMaxLengthSeconds = value;
            }
        }
        
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(12)]
        public virtual int SO2RBitsPerSample {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SO2RBitsPerSample", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.SO2RBitsPerSample;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SO2RBitsPerSample", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.SO2RBitsPerSample = value;
            }
        }
        
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(13)]
        public virtual int SO2RSamplesPerSecond {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SO2RSamplesPerSecond", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.SO2RSamplesPerSecond;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SO2RSamplesPerSecond", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.SO2RSamplesPerSecond = value;
            }
        }
        
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(14)]
        public virtual short SO2RChannels {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SO2RChannels", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.SO2RChannels;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SO2RChannels", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.SO2RChannels = value;
            }
        }
        
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(15)]
        public virtual int SO2RDeviceIndex {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SO2RDeviceIndex", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.SO2RDeviceIndex;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SO2RDeviceIndex", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.SO2RDeviceIndex = value;
            }
        }
        
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(16)]
        public virtual int SO2RDeviceSourceIndex {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SO2RDeviceSourceIndex", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.SO2RDeviceSourceIndex;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SO2RDeviceSourceIndex", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.SO2RDeviceSourceIndex = value;
            }
        }
        
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(17)]
        public virtual short SO2RRouting {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SO2RRouting", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.SO2RRouting;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SO2RRouting", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.SO2RRouting = value;
            }
        }
        
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(18)]
        public virtual string FileSaveErrorString {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("FileSaveErrorString", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.FileSaveErrorString;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("FileSaveErrorString", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.FileSaveErrorString = value;
            }
        }
        
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(19)]
        public virtual short IsPlaying {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("IsPlaying", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.IsPlaying;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("IsPlaying", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.IsPlaying = value;
            }
        }
        
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(20)]
        public virtual short RecordPeakLevel {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("RecordPeakLevel", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.RecordPeakLevel;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("RecordPeakLevel", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.RecordPeakLevel = value;
            }
        }
        /// <summary>
        /// Together these two fields are the whole subscriber state for their events. Null means
        /// there are no handlers; otherwise the field holds a multicast delegate that the add and
        /// remove accessors replace atomically.
        /// </summary>
        private System.EventHandler playDoneHandler;
        private System.EventHandler fileSaveErrorHandler;
        
        /// <summary>
        /// Uses custom accessors so that subscription is lock-free. The handlers run only when
        /// RaiseOnPlayDone is called.
        /// </summary>
        public event System.EventHandler PlayDone {
            add {
                System.EventHandler ev;
                // Takes a snapshot of the current list. The loop builds a combined delegate from
                // the snapshot and publishes it only if no other thread changed the field in
                // between.
                System.EventHandler cevt = this.playDoneHandler;
                do {
                    ev = cevt;
                    // Combine with a null list returns value itself. Subscribing the same handler
                    // twice puts it in the list twice, so it then runs twice per raise.
                    System.EventHandler combev = (System.EventHandler)System.Delegate.Combine(ev, value);
                    // CompareExchange writes combev only if the field still equals ev, and it
                    // always returns what it found. Example: thread A reads list L while thread B
                    // publishes L+h2. A's exchange returns L+h2, which differs from L, so A
                    // retries and combines onto L+h2, and both subscriptions survive.
                    cevt = System.Threading.Interlocked.CompareExchange(ref this.playDoneHandler, combev, ev);
                } while ((cevt != ev));
            }
            remove {
                System.EventHandler ev;
                System.EventHandler cevt = this.playDoneHandler;
                do {
                    ev = cevt;
                    // Remove drops the last occurrence of value. If value is not in the list, the
                    // result equals ev and the exchange simply rewrites the same list. Removing
                    // the only handler yields null.
                    System.EventHandler rmev = (System.EventHandler)System.Delegate.Remove(ev, value);
                    // Same retry rule as in add: a concurrent change makes cevt differ from ev,
                    // and the removal is recomputed on the newer list.
                    cevt = System.Threading.Interlocked.CompareExchange(ref this.playDoneHandler, rmev, ev);
                } while ((cevt != ev));
            }
        }
        
        /// <summary>
        /// Same lock-free pattern as PlayDone, but on its own field, so the two events never share
        /// subscribers.
        /// </summary>
        public event System.EventHandler FileSaveError {
            add {
                System.EventHandler ev;
                System.EventHandler cevt = this.fileSaveErrorHandler;
                do {
                    ev = cevt;
                    System.EventHandler combev = (System.EventHandler)System.Delegate.Combine(ev, value);
                    // Retries exactly like the PlayDone add until no other thread has swapped
                    // fileSaveErrorHandler between the read and the exchange.
                    cevt = System.Threading.Interlocked.CompareExchange(ref this.fileSaveErrorHandler, combev, ev);
                } while ((cevt != ev));
            }
            remove {
                System.EventHandler ev;
                System.EventHandler cevt = this.fileSaveErrorHandler;
                do {
                    ev = cevt;
                    System.EventHandler rmev = (System.EventHandler)System.Delegate.Remove(ev, value);
                    // Removing a handler that was never added leaves the list unchanged, and the
                    // loop still ends after one pass.
                    cevt = System.Threading.Interlocked.CompareExchange(ref this.fileSaveErrorHandler, rmev, ev);
                } while ((cevt != ev));
            }
        }
        
        /// <summary>
        /// Returns the control's short result as-is. The wrapper neither interprets it nor throws
        /// on any value, so a caller that cares about failure has to inspect it.
        /// </summary>
        public virtual short Init() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Init", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.Init();
        }
        
        /// <summary>
        /// Only forwards the call. No state on this side tracks whether recording is running, so
        /// each call reaches the control.
        /// </summary>
        public virtual short StartRecord() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("StartRecord", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.StartRecord();
        }
        
        /// <summary>
        /// Forwards without checking whether StartRecord was called first. Any ordering rule is
        /// enforced by the control, not here.
        /// </summary>
        public virtual short StopRecord() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("StopRecord", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.StopRecord();
        }
        
        /// <summary>
        /// Returns the control's short result. Completion is signalled separately through PlayDone,
        /// which fires only if CreateSink connected the sink.
        /// </summary>
        public virtual short StartPlay() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("StartPlay", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.StartPlay();
        }
        
        /// <summary>
        /// Like StopRecord, this makes no check that a play is in progress before forwarding.
        /// </summary>
        public virtual short StopPlay() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("StopPlay", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.StopPlay();
        }
        
        /// <summary>
        /// Returns the control's single string unparsed. Any splitting into entries is left to the
        /// caller.
        /// </summary>
        public virtual string GetDeviceList() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetDeviceList", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetDeviceList();
        }
        
        /// <summary>
        /// deviceIndex is short here, while RecordDeviceIndex and PlayDeviceIndex are int. An
        /// unchecked cast of 40000 to short gives -25536, so out-of-range indexes arrive at the
        /// control as negative numbers.
        /// </summary>
        public virtual string GetRecordingSourceListForDevice(short deviceIndex) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetRecordingSourceListForDevice", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetRecordingSourceListForDevice(deviceIndex);
        }
        
        /// <summary>
        /// Same shape and the same short deviceIndex as the recording variant. Only the
        /// control-side method differs.
        /// </summary>
        public virtual string GetPlaySourceListForDevice(short deviceIndex) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetPlaySourceListForDevice", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetPlaySourceListForDevice(deviceIndex);
        }
        
        /// <summary>
        /// Forwards. It is paired with StopSO2R, and neither call tracks on this side whether SO2R
        /// is active.
        /// </summary>
        public virtual short StartSO2R() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("StartSO2R", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.StartSO2R();
        }
        
        /// <summary>
        /// Returns the control's short result unchanged, like StartSO2R.
        /// </summary>
        public virtual short StopSO2R() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("StopSO2R", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.StopSO2R();
        }
        
        /// <summary>
        /// Both arguments are short and go to the control unchecked. The meaning of state is
        /// defined by the control, not here.
        /// </summary>
        public virtual short SetSoundOut(short deviceIndex, short state) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetSoundOut", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetSoundOut(deviceIndex, state);
        }
        
        /// <summary>
        /// Takes three short arguments, all forwarded in the same order with no validation.
        /// </summary>
        public virtual short SetSoundIn(short deviceIndex, short portIndex, short state) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetSoundIn", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetSoundIn(deviceIndex, portIndex, state);
        }
        
        /// <summary>
        /// The multicaster is handed this wrapper, and ConnectionPointCookie then registers it with
        /// the control's connection point for the event interface named by the typeof. Any
        /// exception is swallowed, so the control stays usable, but then its events are not
        /// delivered and cookie stays null.
        /// </summary>
        protected override void CreateSink() {
            try {
                this.eventMulticaster = new AxN1MMV12WaveEventMulticaster(this);
                this.cookie = new System.Windows.Forms.AxHost.ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(DorveLor._DN1MMV12WaveEvents));
            }
            catch (System.Exception) {
            }
        }
        
        /// <summary>
        /// If CreateSink never assigned cookie, calling Disconnect throws a NullReferenceException
        /// that the empty catch absorbs, so teardown never throws from here.
        /// </summary>
        protected override void DetachSink() {
            try {
                this.cookie.Disconnect();
            }
            catch (System.Exception) {
            }
        }
        
        /// <summary>
        /// GetOcx returns the hosted COM object, and casting it to the dispatch interface is what
        /// fills ocx. An InvalidCastException or any other failure is swallowed and leaves ocx
        /// null, so the next property or method call throws InvalidActiveXStateException.
        /// </summary>
        protected override void AttachInterfaces() {
            try {
                this.ocx = ((DorveLor._DN1MMV12Wave)(this.GetOcx()));
            }
            catch (System.Exception) {
            }
        }
        
        /// <summary>
        /// Internal, so only code in this assembly can fire the event. sender and e are passed
        /// through unchanged rather than being replaced with this wrapper, and with no subscribers
        /// nothing happens.
        /// </summary>
        internal void RaiseOnPlayDone(object sender, System.EventArgs e) {
            if ((this.playDoneHandler != null)) {
                this.playDoneHandler(sender, e);
            }
        }
        
        /// <summary>
        /// Works like RaiseOnPlayDone, but reads fileSaveErrorHandler, so only FileSaveError
        /// subscribers are invoked, in the order they were added.
        /// </summary>
        internal void RaiseOnFileSaveError(object sender, System.EventArgs e) {
            if ((this.fileSaveErrorHandler != null)) {
                this.fileSaveErrorHandler(sender, e);
            }
        }
    }
}
