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
        public SwDMDocument GetDocument(string fileName, SwDmDocumentType type, bool readOnly, out SwDmDocumentOpenError error)
        {
            error = SwDmDocumentOpenError.swDmDocumentOpenErrorFail;
            return null;
        }
    }

    public class SwDMDocument
    {
        public SwDMConfigurationMgr ConfigurationManager { get { return null; } }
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
