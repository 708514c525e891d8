// Stand-in for the CAD host's document manager interop assembly: the class factory and the application it hands out.
// The factory needs a licence key: this stand-in accepts none, so no application is ever handed out.
using System.Runtime.InteropServices;

namespace SolidWorks.Interop.swdocumentmgr
{
    [ComVisible(true)]
    [ProgId("SwDocumentMgr.SwDMClassFactory")]
    public class SwDMClassFactory
    {
        /// <summary>Always refused: returns Nothing whatever the key.</summary>
        public SwDMApplication GetApplication(string licenseKey) { return null; }
    }

    public class SwDMApplication
    {
        /// <summary>
        /// This stub always fails with swDmDocumentOpenErrorFail and gives no document; the
        /// document manager opens the named file.
        /// </summary>
        public SwDMDocument GetDocument(string fileName, SwDmDocumentType type, bool readOnly, out SwDmDocumentOpenError error)
        {
            error = SwDmDocumentOpenError.swDmDocumentOpenErrorFail;
            return null;
        }
    }

    public class SwDMDocument
    {
        private readonly System.Collections.Generic.Dictionary<string, string> mProperties = new System.Collections.Generic.Dictionary<string, string>();
        /// <summary>
        /// Always null in this stub; a document manager document hands out its configuration
        /// manager.
        /// </summary>
        public SwDMConfigurationMgr ConfigurationManager { get { return null; } }
        /// <summary>The file's own custom property; "" when it has none of that name.</summary>
        public string GetCustomProperty(string name, out SwDmCustomInfoType type)
        {
            type = SwDmCustomInfoType.swDmCustomInfoText;
            string value;
            return mProperties.TryGetValue(name, out value) ? value : "";
        }
        public bool AddCustomProperty(string name, SwDmCustomInfoType type, string value)
        {
            if (mProperties.ContainsKey(name)) return false;
            mProperties[name] = value;
            return true;
        }
        public bool SetCustomProperty(string name, string value)
        {
            if (!mProperties.ContainsKey(name)) return false;
            mProperties[name] = value;
            return true;
        }
        /// <summary>
        /// Reports no error here without writing anything, whereas the document manager saves the
        /// file.
        /// </summary>
        public SwDmDocumentSaveError Save() { return SwDmDocumentSaveError.swDmDocumentSaveErrorNone; }
        public void CloseDoc() { }
    }

    public enum SwDmCustomInfoType
    {
        swDmCustomInfoUnknown = 0,
        swDmCustomInfoText = 2,
    }

    public enum SwDmDocumentSaveError
    {
        swDmDocumentSaveErrorNone = 0,
        swDmDocumentSaveErrorFail = 1,
    }

    public class SwDMConfigurationMgr
    {
        public string GetActiveConfigurationName() { return ""; }
        public object GetConfigurationNames() { return new string[0]; }
        public SwDMConfiguration2 GetConfigurationByName(string name) { return null; }
    }

    public class SwDMConfiguration2
    {
        public stdole.IPictureDisp GetPreviewBitmap(out SwDmPreviewError error)
        {
            error = SwDmPreviewError.swDmPreviewErrorNoPreview;
            return null;
        }
    }

    public enum SwDmDocumentType
    {
        swDmDocumentUnknown = 0,
        swDmDocumentPart = 1,
        swDmDocumentAssembly = 2,
        swDmDocumentDrawing = 3,
    }

    public enum SwDmDocumentOpenError
    {
        swDmDocumentOpenErrorNone = 0,
        swDmDocumentOpenErrorFail = 1,
    }

    public enum SwDmPreviewError
    {
        swDmPreviewErrorNone = 0,
        swDmPreviewErrorNoPreview = 1,
    }
}
