// The rest of the component's interop types: the coclass interface MaxExchEvents, the event
// interface IMaxExchEvents_Event and the rest of the event provider. MaxExchEvents names a small
// managed coclass (MaxExchEventsObject) instead of the COM class itself: Mono ignores
// [ComEventInterface], so the object behind `New MaxExchEvents` routes its events through the
// project's own IMaxExchEvents_EventProvider explicitly (what the .NET runtime does implicitly for
// a COM object), and forwards the methods to the COM object.
namespace MaxExchEventsLib
{
    using System;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The CoClass attribute is what lets `new MaxExchEvents()` in C# build a MaxExchEventsObject.
    /// Callers then get the forwarded methods and the six events through one interface type.
    /// </summary>
    [ComImport]
    [Guid("F8BEF04F-A1C7-4B84-8039-FEB95C0FCD79")]
    [CoClass(typeof(MaxExchEventsObject))]
    public interface MaxExchEvents : IMaxExchRaiseEvents, IMaxExchEvents_Event
    {
    }

    /// <summary>
    /// ComEventInterface pairs this interface with the source interface IMaxExchEvents and with the
    /// provider type that performs subscription. ComVisible(false) keeps it out of what COM clients
    /// see.
    /// </summary>
    [ComEventInterface(typeof(IMaxExchEvents), typeof(IMaxExchEvents_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComVisible(false)]
    public interface IMaxExchEvents_Event
    {
        /// <summary>
        /// Each event matches, by name, an add_/remove_ pair on IMaxExchEvents_EventProvider. Both
        /// MaxExchEventsObject and the provider's own explicit implementations call that pair.
        /// </summary>
        event IMaxExchEvents_StatusEventHandler Status;
        event IMaxExchEvents_CurrentStateEventHandler CurrentState;
        event IMaxExchEvents_ProgressEventHandler Progress;
        event IMaxExchEvents_ProcessSiteInfoEventHandler ProcessSiteInfo;
        event IMaxExchEvents_OpenMessageBoxEventHandler OpenMessageBox;
        event IMaxExchEvents_CloseMessageBoxEventHandler CloseMessageBox;
    }

    /// <summary>
    /// ClassInterfaceType.None means no class interface is generated, so COM clients reach this
    /// object only through the interfaces it implements.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class MaxExchEventsObject : MaxExchEvents
    {
        /// <summary>
        /// There is one COM instance per wrapper, created with the wrapper. Every forwarded call
        /// and the lazily built provider use this same instance.
        /// </summary>
        private readonly IMaxExchRaiseEvents com = new MaxExchEventsClass();
        /// <summary>
        /// Stays null until the first subscribe or unsubscribe reads Events.
        /// </summary>
        private IMaxExchEvents_EventProvider provider;

        private IMaxExchEvents_EventProvider Events
        {
            // Locking on the wrapper means concurrent first subscriptions build a single provider.
            // Without the lock, two threads could each create a provider over the same COM object,
            // and one would overwrite the other in the field.
            get { lock (this) { return provider ?? (provider = new IMaxExchEvents_EventProvider(com)); } }
        }

        /// <summary>
        /// The raise methods pass their arguments unchanged to the COM object and touch no wrapper
        /// state. They work whether or not any handler is attached.
        /// </summary>
        public void RaiseEvent_Status(int lEventId, string bstrStatus) { com.RaiseEvent_Status(lEventId, bstrStatus); }
        public void RaiseEvent_CurrentState(int lEventId, int lState) { com.RaiseEvent_CurrentState(lEventId, lState); }
        public void RaiseEvent_Progress(int lEventId, int lPercent) { com.RaiseEvent_Progress(lEventId, lPercent); }
        public void RaiseEvent_ProcessSiteInfo(int lEventId, string bstrAddressBookName, string bstrSiteName, int lSiteId, int lPacketNumber) { com.RaiseEvent_ProcessSiteInfo(lEventId, bstrAddressBookName, bstrSiteName, lSiteId, lPacketNumber); }
        public void RaiseEvent_OpenMessageBox(int lEventId, string bstrMsg, int lButton, int lIcon, int lDefaultButton) { com.RaiseEvent_OpenMessageBox(lEventId, bstrMsg, lButton, lIcon, lDefaultButton); }
        public void RaiseEvent_CloseMessageBox(int lEventId, int lButtonId) { com.RaiseEvent_CloseMessageBox(lEventId, lButtonId); }
        /// <summary>
        /// pbstrOutText is whatever the COM object's Encrypt returns in its out parameter.
        /// </summary>
        public void Encrypt(string bstrInText, out string pbstrOutText) { com.Encrypt(bstrInText, out pbstrOutText); }

        /// <summary>
        /// Both add and remove go through Events, so even a remove made before any add creates the
        /// provider. All six events follow the same pattern.
        /// </summary>
        public event IMaxExchEvents_StatusEventHandler Status { add { Events.add_Status(value); } remove { Events.remove_Status(value); } }
        public event IMaxExchEvents_CurrentStateEventHandler CurrentState { add { Events.add_CurrentState(value); } remove { Events.remove_CurrentState(value); } }
        public event IMaxExchEvents_ProgressEventHandler Progress { add { Events.add_Progress(value); } remove { Events.remove_Progress(value); } }
        public event IMaxExchEvents_ProcessSiteInfoEventHandler ProcessSiteInfo { add { Events.add_ProcessSiteInfo(value); } remove { Events.remove_ProcessSiteInfo(value); } }
        public event IMaxExchEvents_OpenMessageBoxEventHandler OpenMessageBox { add { Events.add_OpenMessageBox(value); } remove { Events.remove_OpenMessageBox(value); } }
        public event IMaxExchEvents_CloseMessageBoxEventHandler CloseMessageBox { add { Events.add_CloseMessageBox(value); } remove { Events.remove_CloseMessageBox(value); } }
    }

    internal sealed partial class IMaxExchEvents_EventProvider
    {
        /// <summary>
        /// These explicit implementations route the interface's event syntax to the same
        /// add_/remove_ methods that MaxExchEventsObject calls. Subscribing through either path
        /// therefore reaches the same provider code.
        /// </summary>
        event IMaxExchEvents_StatusEventHandler IMaxExchEvents_Event.Status { add { add_Status(value); } remove { remove_Status(value); } }
        event IMaxExchEvents_CurrentStateEventHandler IMaxExchEvents_Event.CurrentState { add { add_CurrentState(value); } remove { remove_CurrentState(value); } }
        event IMaxExchEvents_ProgressEventHandler IMaxExchEvents_Event.Progress { add { add_Progress(value); } remove { remove_Progress(value); } }
        event IMaxExchEvents_ProcessSiteInfoEventHandler IMaxExchEvents_Event.ProcessSiteInfo { add { add_ProcessSiteInfo(value); } remove { remove_ProcessSiteInfo(value); } }
        event IMaxExchEvents_OpenMessageBoxEventHandler IMaxExchEvents_Event.OpenMessageBox { add { add_OpenMessageBox(value); } remove { remove_OpenMessageBox(value); } }
        event IMaxExchEvents_CloseMessageBoxEventHandler IMaxExchEvents_Event.CloseMessageBox { add { add_CloseMessageBox(value); } remove { remove_CloseMessageBox(value); } }

        /// <summary>Ends every connection and releases the connection point (called by Dispose).</summary>
#pragma warning disable 465
        public void Finalize()
#pragma warning restore 465
        {
            // Locks on the provider itself. The finally block releases the lock even when the
            // teardown throws.
            System.Threading.Monitor.Enter(this);
            // Exceptions are swallowed. If an Unadvise throws, the loop stops, and the connection
            // point and helper list stay as they were.
            try
            {
                // Null when no connection was ever made or the teardown already ran, so a repeat
                // call does nothing.
                if (m_ConnectionPoint != null)
                {
                    // Each sink helper holds the cookie from its Advise, and that cookie is what
                    // ends its connection.
                    foreach (IMaxExchEvents_SinkHelper h in m_aEventSinkHelpers)
                        m_ConnectionPoint.Unadvise(h.m_dwCookie);
                    // Released only after every sink has been unadvised. Nulling both fields
                    // afterwards marks the provider as torn down.
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                    m_ConnectionPoint = null;
                    m_aEventSinkHelpers = null;
                }
            }
            catch (Exception) { }
            finally { System.Threading.Monitor.Exit(this); }
        }
    }
}
