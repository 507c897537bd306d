namespace AxTLMVIEWPRESENTATIONLib {
    
    
    /// <summary>
    /// Windows Forms wrapper of the timeline-chart control. It derives from Control, not AxHost:
    /// Mono's AxHost cannot create an ActiveX control (its CreateControl throws
    /// NotSupportedException), so CreateControl makes the control by its ProgId and this class
    /// forwards to it.
    /// </summary>
    public class AxTLMViewPresentation : System.Windows.Forms.Control {
        
        private const string ProgId = "TLMVIEWPRESENTATION.TLMViewPresentationCtrl.1";
        
        private TLMVIEWPRESENTATIONLib._DTLMViewPresentation ocx;
        
        /// <summary>
        /// Attaches the control, made by its ProgId.
        /// </summary>
        public new void CreateControl() {
            this.ocx = ((TLMVIEWPRESENTATIONLib._DTLMViewPresentation)(Microsoft.VisualBasic.Interaction.CreateObject(ProgId, "")));
        }
        
        public virtual string SelectFileDlg() {
            return this.ocx.SelectFileDlg();
        }
        
        public virtual string ValidateTLMVersion(string strTLMFileName) {
            return this.ocx.ValidateTLMVersion(strTLMFileName);
        }
        
        public virtual sbyte TestTLMFile(string strTLMFileName) {
            return this.ocx.TestTLMFile(strTLMFileName);
        }
        
        public virtual int GetTLMFileVersion(string strTLMFileName) {
            return this.ocx.GetTLMFileVersion(strTLMFileName);
        }
        
        public virtual int GetNumberBookmarks() {
            return this.ocx.GetNumberBookmarks();
        }
        
        public virtual string GetBookmarkName(int bookmarkIndex) {
            return this.ocx.GetBookmarkName(bookmarkIndex);
        }
        
        public virtual sbyte IsBookmarkInPlayList(int nBookmarkIndex) {
            return this.ocx.IsBookmarkInPlayList(nBookmarkIndex);
        }
        
        public virtual int GetChartID(int nBookmarkIndex) {
            return this.ocx.GetChartID(nBookmarkIndex);
        }
    }
}
