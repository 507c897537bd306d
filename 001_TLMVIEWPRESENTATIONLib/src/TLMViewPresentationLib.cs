/*
 * Provides the dispatch interface for the control together with helper types for its
 * connection-point events. _DTLMViewPresentation declares the same members under the same dispatch
 * IDs as TLMViewPresentationClass and is called late-bound through IDispatch. The event provider
 * wraps the control object as an IConnectionPointContainer, and its Init method looks up the
 * connection point for _DTLMViewPresentationEvents and starts an empty list of sink helpers. Each
 * sink helper carries the cookie of its connection. Init must run before the connection point or
 * the list is used, and Dispose runs finalization once and then stops the garbage collector from
 * repeating it.
 */
namespace TLMVIEWPRESENTATIONLib {
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// _DTLMViewPresentationEvents_SinkHelper
    /// </summary>
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FHidden)]
    public sealed class _DTLMViewPresentationEvents_SinkHelper : _DTLMViewPresentationEvents {
        
        /// <summary>
        /// Holds the connection cookie. A cookie returned by IConnectionPoint.Advise is the value
        /// IConnectionPoint.Unadvise needs to break that same connection.
        /// </summary>
        public int m_dwCookie;
        
        /// <summary>
        /// The constructor is internal, so only code in this assembly can create sink helpers.
        /// </summary>
        internal _DTLMViewPresentationEvents_SinkHelper() {
            // The cookie starts at 0, meaning no connection has been recorded for this sink yet.
            this.m_dwCookie = 0;
        }
    }
    
    /// <summary>
    /// _DTLMViewPresentationEvents_EventProvider
    /// </summary>
    internal sealed partial class _DTLMViewPresentationEvents_EventProvider : _DTLMViewPresentationEvents_Event, System.IDisposable {
        
        /// <summary>
        /// Set only by the constructor from the wrapped control object. Init depends on it being
        /// non-null.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// Stays null until Init runs.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// Stays null until Init runs. It is the single connection point for the events interface,
        /// shared by all the sinks in the list.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// Init is separate from the constructor, so a new provider has no connection point and no
        /// sink list yet.
        /// </summary>
        private void Init() {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint pCP = null;
            // The GUID goes into a local because FindConnectionPoint takes it by ref, and a
            // property value cannot be passed by ref.
            System.Guid g = typeof(_DTLMViewPresentationEvents).GUID;
            // The ComTypes declaration does not preserve the HRESULT, so a container without this
            // connection point makes the call throw COMException instead of returning null.
            this.m_ConnectionPointContainer.FindConnectionPoint(ref g, out pCP);
            this.m_ConnectionPoint = pCP;
            // Each call creates a fresh list, so running Init again drops any helpers held before.
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        /// The constructor only stores the container. It does not look up a connection point or
        /// make any COM connection.
        /// </summary>
        public _DTLMViewPresentationEvents_EventProvider(object container) {
            // If the object does not support IConnectionPointContainer, this cast throws
            // InvalidCastException.
            this.m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(container));
        }

        public void Dispose() {
            // Runs the cleanup in Finalize directly.
            this.Finalize();
            // Tells the garbage collector not to run Finalize again after Dispose has already run
            // it.
            System.GC.SuppressFinalize(this);
        }
    }

    /// <summary>
    /// ComImport with InterfaceIsIDispatch means calls are late-bound through IDispatch::Invoke
    /// using each member's DispId, so the order of members here does not define a vtable.
    /// </summary>
    [ComImport()]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [GuidAttribute("DACEB9F1-C23C-41D1-9BF4-9508BDBC8156")]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    public interface _DTLMViewPresentation {
        /// <summary>
        /// Same DispId as CloseDocument on the class. Renumbering one side alone would send calls
        /// to a different member.
        /// </summary>
        [DispId(4)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void CloseDocument();

        [DispId(5)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetNumberBookmarks();

        [DispId(6)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void OpenDocument();

        [DispId(7)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SetDrawBookmark();

        [DispId(8)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SetDrawPlayList();

        /// <summary>
        /// Returns an sbyte for a file named by a BSTR argument.
        /// </summary>
        [DispId(9)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        sbyte TestTLMFile([MarshalAs(UnmanagedType.BStr)] string strTLMFileName);

        [DispId(10)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SetCurrentTLMFile([MarshalAs(UnmanagedType.BStr)] string strTLMFileName);

        /// <summary>
        /// The marshaler copies the returned BSTR into a managed string.
        /// </summary>
        [DispId(11)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetBookmarkName(int bookmarkIndex);

        [DispId(12)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetFocusEffect();

        [DispId(13)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SetFocusEffect([MarshalAs(UnmanagedType.BStr)] string strFocusEffect);

        [DispId(14)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetStepMode();

        [DispId(15)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SetStepMode([MarshalAs(UnmanagedType.BStr)] string strStepMode);

        [DispId(16)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void DrawStaticImage(int nDrawImage);

        /// <summary>
        /// The window handle travels as an int here as well, matching the class declaration.
        /// </summary>
        [DispId(17)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SetParentWnd(int hWnd);

        [DispId(18)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string SelectFileDlg();

        [DispId(19)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        sbyte IsBookmarkInPlayList(int nBookmarkIndex);

        /// <summary>
        /// A bool parameter here, while the matching query IsChartBroken returns an sbyte.
        /// </summary>
        [DispId(20)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SetBroken(bool bBroken);

        [DispId(21)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        sbyte IsChartBroken();

        [DispId(22)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SetCurrentChartId(int nChartId);

        [DispId(23)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        sbyte TestChart([MarshalAs(UnmanagedType.BStr)] string strTLMFileName, int nChartId);

        [DispId(24)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetTLMFileVersion([MarshalAs(UnmanagedType.BStr)] string strTLMFileName);

        [DispId(25)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetChartID(int nBookmarkIndex);

        [DispId(26)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SetFocus(int hWnd);

        [DispId(27)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SetFileMissing(bool bMissing);

        [DispId(28)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        sbyte IsFileMissing();

        [DispId(29)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ValidateTLMVersion([MarshalAs(UnmanagedType.BStr)] string strTLMFileName);

        /// <summary>
        /// The only member whose DispId falls outside the 4–29 range.
        /// </summary>
        [DispId(-552)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void AboutBox();
    }
}
