/*
 * Relays COM event callbacks to an AxN1MMV12Wave wrapper: each incoming event calls the matching
 * raise method on the parent, with the parent as sender and empty EventArgs.
 */
namespace AxDorveLor
{


    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class AxN1MMV12WaveEventMulticaster
        : DorveLor._DN1MMV12WaveEvents
    {

        private AxN1MMV12Wave parent;

        public AxN1MMV12WaveEventMulticaster(AxN1MMV12Wave parent)
        {
            this.parent = parent;
        }

        public virtual void PlayDone()
        {
            this.parent.RaiseOnPlayDone(this.parent, new System.EventArgs());
        }

        public virtual void FileSaveError()
        {
            this.parent.RaiseOnFileSaveError(this.parent, new System.EventArgs());
        }
    }
}
