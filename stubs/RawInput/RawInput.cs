// Stand-in for RawInput_dll, a wrapper of the Windows raw-input API that tells which keyboard a
// key came from. There is no raw input here: the constructor throws ApplicationException, which
// the caller catches (it then runs with one keyboard).
using System;
using System.Windows.Forms;

namespace RawInput_dll
{
    public class RawInput
    {
        public RawInput(IntPtr parentHandle, bool captureOnlyInForeground)
        {
            throw new ApplicationException("Raw keyboard input is not available on this system.");
        }

        public event EventHandler<RawInputEventArg> KeyPressed;

        protected void OnKeyPressed(RawInputEventArg e) { KeyPressed?.Invoke(this, e); }
    }

    public class RawInputEventArg : EventArgs
    {
        public RawInputEventArg(KeyPressEvent keyPressEvent) { KeyPressEvent = keyPressEvent; }
        public KeyPressEvent KeyPressEvent { get; private set; }
    }

    public class KeyPressEvent
    {
        public string DeviceName { get; set; }
        public string DeviceType { get; set; }
        public string KeyPressState { get; set; }
        public Keys VKey { get; set; }
    }
}
