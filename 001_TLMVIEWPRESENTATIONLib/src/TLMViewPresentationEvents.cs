namespace TLMVIEWPRESENTATIONLib {
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// The control's dispatch event interface, whose connection point
    /// _DTLMViewPresentationEvents_EventProvider.Init looks up by its IID. No caller handles an
    /// event, so none is declared.
    /// </summary>
    [ComImport()]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [GuidAttribute("EAA3C2E6-9145-4D25-A010-31FBBD2B89DD")]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    public interface _DTLMViewPresentationEvents {
    }
    
    /// <summary>
    /// The managed event interface of the control, served by the event provider.
    /// </summary>
    [ComEventInterface(typeof(_DTLMViewPresentationEvents), typeof(_DTLMViewPresentationEvents_EventProvider))]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FHidden)]
    public interface _DTLMViewPresentationEvents_Event {
    }
    
    /// <summary>
    /// The coclass interface: the control's methods and its events, created as
    /// TLMViewPresentationClass.
    /// </summary>
    [ComImport()]
    [GuidAttribute("DACEB9F1-C23C-41D1-9BF4-9508BDBC8156")]
    [CoClass(typeof(TLMViewPresentationClass))]
    public interface TLMViewPresentation : _DTLMViewPresentation, _DTLMViewPresentationEvents_Event {
    }
    
    internal sealed partial class _DTLMViewPresentationEvents_EventProvider {
        
        /// <summary>
        /// Unadvises every sink helper from the connection point, when Init found one, and
        /// releases the connection point.
        /// </summary>
#pragma warning disable 465
        public void Finalize() {
#pragma warning restore 465
            if (this.m_ConnectionPoint == null) {
                return;
            }
            foreach (_DTLMViewPresentationEvents_SinkHelper sinkHelper in this.m_aEventSinkHelpers) {
                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
            }
            this.m_aEventSinkHelpers.Clear();
            Marshal.ReleaseComObject(this.m_ConnectionPoint);
            this.m_ConnectionPoint = null;
        }
    }
}
