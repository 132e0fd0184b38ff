using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using InetCtlsObjects;

namespace PLINET
{
    /// <summary>
    /// The settings and events of the component class; the component supplies them by DispId.
    /// </summary>
    public partial class PLCOMMSClass
    {
        public virtual extern DataTypeConstants FetchMode { [DispId(1073938445)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(1073938445)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        public virtual extern string FTPScript { [DispId(1745027076)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(1745027076)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        public virtual extern int Timeout { [DispId(1745027075)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(1745027075)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        public virtual extern int Delays { [DispId(1745027074)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(1745027074)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        public virtual extern bool Interactive { [DispId(1745027073)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(1745027073)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        public virtual extern object HTTPResponseBuffer { [DispId(1745027072)][MethodImpl(MethodImplOptions.InternalCall)] get; }
        public virtual extern AccessConstants AccessType { [DispId(1073938460)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(1073938460)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        public virtual extern bool AccessAuthenticate { [DispId(1073938461)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(1073938461)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        public virtual extern string NamedProxy { [DispId(1073938462)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(1073938462)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        public virtual extern string ProxyUserName { [DispId(1073938463)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(1073938463)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        public virtual extern string ProxyPassword { [DispId(1073938464)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(1073938464)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        public virtual extern int SolutionID { [DispId(1073938478)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(1073938478)][MethodImpl(MethodImplOptions.InternalCall)] set; }

        public virtual extern event __PLCOMMS_StartedEventHandler Started;
        public virtual extern event __PLCOMMS_CommandInfoEventHandler CommandInfo;
        public virtual extern event __PLCOMMS_StatusEventHandler Status;
        public virtual extern event __PLCOMMS_ProgressEventHandler Progress;
        public virtual extern event __PLCOMMS_CompleteEventHandler Complete;
        public virtual extern event __PLCOMMS_CancelledEventHandler Cancelled;
        public virtual extern event __PLCOMMS_ErrorEventHandler Error;
    }
}
