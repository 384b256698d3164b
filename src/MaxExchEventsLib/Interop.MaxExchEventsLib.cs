/*
 * Binds .NET code to a COM component whose events carry status text, a state code, a percent
 * value, per-site data and message-box open and close requests. The component calls the
 * IMaxExchEvents dispatch interface by DISPID. The sink helper implements that interface and
 * forwards each call to the delegate stored for that event, so subscribers are ordinary .NET
 * delegates. IMaxExchRaiseEvents is the inbound side: each RaiseEvent_ method takes an event id
 * plus that event's arguments, and the interface also exposes Encrypt. MaxExchEventsClass is the
 * creatable coclass, and the runtime's COM interop layer supplies the bodies of all its members.
 */
namespace MaxExchEventsLib
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Receives outgoing calls from the COM source and relays each one to a delegate. FHidden hides
    /// it from type library browsers, and ClassInterfaceType.None gives it no class interface, so
    /// COM reaches it only through IMaxExchEvents.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class IMaxExchEvents_SinkHelper : IMaxExchEvents
    {
        /// <summary>
        /// The delegate fields are public so code outside the class can assign and clear them
        /// directly; a null field means no handler is attached for that event.
        /// </summary>
        public IMaxExchEvents_StatusEventHandler m_StatusDelegate;

        public IMaxExchEvents_CurrentStateEventHandler m_CurrentStateDelegate;

        public IMaxExchEvents_ProgressEventHandler m_ProgressDelegate;

        public IMaxExchEvents_ProcessSiteInfoEventHandler m_ProcessSiteInfoDelegate;

        public IMaxExchEvents_OpenMessageBoxEventHandler m_OpenMessageBoxDelegate;

        public IMaxExchEvents_CloseMessageBoxEventHandler m_CloseMessageBoxDelegate;

        /// <summary>
        /// Connection cookie for this sink; it starts at zero and nothing else in this class reads
        /// or changes it.
        /// </summary>
        public int m_dwCookie;

        public void Status(string status)
        {
            // The null check silently drops the event when no handler is assigned, instead of
            // throwing NullReferenceException back into the COM caller.
            if (m_StatusDelegate != null)
            {
                m_StatusDelegate(status);
            }
        }

        public void CurrentState(int state)
        {
            if (m_CurrentStateDelegate != null)
            {
                m_CurrentStateDelegate(state);
            }
        }

        public void Progress(int percent)
        {
            if (m_ProgressDelegate != null)
            {
                m_ProgressDelegate(percent);
            }
        }

        /// <summary>
        /// Arguments pass through unchanged and in declared order; swapping siteId and packetNumber
        /// would still compile because both are int.
        /// </summary>
        public void ProcessSiteInfo(string addressBookName, string siteName, int siteId, int packetNumber)
        {
            if (m_ProcessSiteInfoDelegate != null)
            {
                m_ProcessSiteInfoDelegate(addressBookName, siteName, siteId, packetNumber);
            }
        }

        /// <summary>
        /// The button, icon and default-button codes are forwarded as raw integers; nothing here
        /// maps them to .NET enums.
        /// </summary>
        public void OpenMessageBox(string message, int button, int icon, int defaultButton)
        {
            if (m_OpenMessageBoxDelegate != null)
            {
                m_OpenMessageBoxDelegate(message, button, icon, defaultButton);
            }
        }

        public void CloseMessageBox(int buttonId)
        {
            if (m_CloseMessageBoxDelegate != null)
            {
                m_CloseMessageBoxDelegate(buttonId);
            }
        }

        /// <summary>
        /// Internal, so only this assembly can create sinks; every delegate and the cookie start
        /// cleared, which matches the field defaults anyway.
        /// </summary>
        internal IMaxExchEvents_SinkHelper()
        {
            m_dwCookie = 0;
            m_StatusDelegate = null;
            m_CurrentStateDelegate = null;
            m_ProgressDelegate = null;
            m_ProcessSiteInfoDelegate = null;
            m_OpenMessageBoxDelegate = null;
            m_CloseMessageBoxDelegate = null;
        }
    }

    /// <summary>
    /// Dispatch-only source interface: the component invokes members through IDispatch::Invoke by
    /// DISPID, so the DispId values, not the method names, must match what the component fires.
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [Guid("5DCF9B37-A641-4F96-954C-EA23E12BE6B6")]
    public interface IMaxExchEvents
    {
        /// <summary>
        /// Strings marshal as BSTR, and a null string marshals as a null BSTR.
        /// </summary>
        [DispId(1)]
        void Status([In][MarshalAs(UnmanagedType.BStr)] string bstrStatus);

        [DispId(2)]
        void CurrentState([In] int lState);

        [DispId(3)]
        void Progress([In] int lPercent);

        [DispId(4)]
        void ProcessSiteInfo([In][MarshalAs(UnmanagedType.BStr)] string bstrAddressBookName, [In][MarshalAs(UnmanagedType.BStr)] string bstrSiteName, [In] int lSiteId, [In] int lPacketNumber);

        [DispId(5)]
        void OpenMessageBox([In][MarshalAs(UnmanagedType.BStr)] string bstrMsg, [In] int lButton, [In] int lIcon, [In] int lDefaultButton);

        [DispId(6)]
        void CloseMessageBox([In] int lButtonId);
    }

    /// <summary>
    /// These delegate types mirror the IMaxExchEvents signatures one to one and are hidden from
    /// COM, since only .NET handlers use them.
    /// </summary>
    [ComVisible(false)]
    public delegate void IMaxExchEvents_CloseMessageBoxEventHandler([In] int lButtonId);

    [ComVisible(false)]
    public delegate void IMaxExchEvents_CurrentStateEventHandler([In] int lState);

    [ComVisible(false)]
    public delegate void IMaxExchEvents_OpenMessageBoxEventHandler([In][MarshalAs(UnmanagedType.BStr)] string bstrMsg, [In] int lButton, [In] int lIcon, [In] int lDefaultButton);

    [ComVisible(false)]
    public delegate void IMaxExchEvents_ProcessSiteInfoEventHandler([In][MarshalAs(UnmanagedType.BStr)] string bstrAddressBookName, [In][MarshalAs(UnmanagedType.BStr)] string bstrSiteName, [In] int lSiteId, [In] int lPacketNumber);

    [ComVisible(false)]
    public delegate void IMaxExchEvents_ProgressEventHandler([In] int lPercent);

    [ComVisible(false)]
    public delegate void IMaxExchEvents_StatusEventHandler([In][MarshalAs(UnmanagedType.BStr)] string bstrStatus);

    /// <summary>
    /// Dual interface that callers use to drive the component; with no InterfaceType attribute it
    /// can be called through the vtable or through IDispatch, and FNonExtensible means its dispatch
    /// side adds no members at run time.
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("F8BEF04F-A1C7-4B84-8039-FEB95C0FCD79")]
    public interface IMaxExchRaiseEvents
    {
        /// <summary>
        /// Each RaiseEvent_ method takes an event id first, then the arguments of the
        /// IMaxExchEvents member with the same DISPID. For example, DISPID 4 adds lEventId in front
        /// of the four ProcessSiteInfo arguments.
        /// </summary>
        [DispId(1)]
        void RaiseEvent_Status([In] int lEventId, [In][MarshalAs(UnmanagedType.BStr)] string bstrStatus);

        [DispId(2)]
        void RaiseEvent_CurrentState([In] int lEventId, int lState);

        [DispId(3)]
        void RaiseEvent_Progress([In] int lEventId, [In] int lPercent);

        [DispId(4)]
        void RaiseEvent_ProcessSiteInfo([In] int lEventId, [In][MarshalAs(UnmanagedType.BStr)] string bstrAddressBookName, [In][MarshalAs(UnmanagedType.BStr)] string bstrSiteName, [In] int lSiteId, [In] int lPacketNumber);

        [DispId(5)]
        void RaiseEvent_OpenMessageBox([In] int lEventId, [In][MarshalAs(UnmanagedType.BStr)] string bstrMsg, [In] int lButton, [In] int lIcon, [In] int lDefaultButton);

        [DispId(6)]
        void RaiseEvent_CloseMessageBox([In] int lEventId, [In] int lButtonId);

        /// <summary>
        /// Encrypt returns its result through an out BSTR rather than a return value; the marshaler
        /// turns that BSTR into a managed string for the caller.
        /// </summary>
        [DispId(7)]
        void Encrypt([In][MarshalAs(UnmanagedType.BStr)] string bstrInText, [MarshalAs(UnmanagedType.BStr)] out string pbstrOutText);
    }

    /// <summary>
    /// Creatable coclass. ComSourceInterfaces lists IMaxExchEvents in the null-separated,
    /// double-null-terminated name format, which tells the runtime which source interface the .NET
    /// events below map onto.
    /// </summary>
    [ComImport]
    [Guid("9CD7588B-936D-40D2-AFF6-3316C4CF4A55")]
    [ComSourceInterfaces("MaxExchEventsLib.IMaxExchEvents\0\0")]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class MaxExchEventsClass : IMaxExchRaiseEvents, MaxExchEvents, IMaxExchEvents_Event
    {
        /// <summary>
        /// InternalCall with MethodCodeType.Runtime means the CLR supplies each body and forwards
        /// the call to the underlying COM object, so there is no C# body to step into or edit.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void RaiseEvent_Status([In] int lEventId, [In][MarshalAs(UnmanagedType.BStr)] string bstrStatus);

        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void RaiseEvent_CurrentState([In] int lEventId, int lState);

        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void RaiseEvent_Progress([In] int lEventId, [In] int lPercent);

        [DispId(4)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void RaiseEvent_ProcessSiteInfo([In] int lEventId, [In][MarshalAs(UnmanagedType.BStr)] string bstrAddressBookName, [In][MarshalAs(UnmanagedType.BStr)] string bstrSiteName, [In] int lSiteId, [In] int lPacketNumber);

        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void RaiseEvent_OpenMessageBox([In] int lEventId, [In][MarshalAs(UnmanagedType.BStr)] string bstrMsg, [In] int lButton, [In] int lIcon, [In] int lDefaultButton);

        [DispId(6)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void RaiseEvent_CloseMessageBox([In] int lEventId, [In] int lButtonId);

        /// <summary>
        /// Adding and removing handlers is runtime-implemented too, so the interop layer decides
        /// how subscription behaves, not C# code here.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern event IMaxExchEvents_StatusEventHandler Status;
        [method: MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern event IMaxExchEvents_CurrentStateEventHandler CurrentState;
        [method: MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern event IMaxExchEvents_ProgressEventHandler Progress;
        [method: MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern event IMaxExchEvents_ProcessSiteInfoEventHandler ProcessSiteInfo;
        [method: MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern event IMaxExchEvents_OpenMessageBoxEventHandler OpenMessageBox;
        [method: MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern event IMaxExchEvents_CloseMessageBoxEventHandler CloseMessageBox;

        /// <summary>
        /// Encrypt uses the same DISPID 7 as in IMaxExchRaiseEvents, so late-bound and interface
        /// calls both reach the same component member.
        /// </summary>
        [DispId(7)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void Encrypt([In][MarshalAs(UnmanagedType.BStr)] string bstrInText, [MarshalAs(UnmanagedType.BStr)] out string pbstrOutText);
    }
}
