// Stand-in for the CAD host's routing interop assembly: the component manager a document hands out.
// The program reaches its platform calls by name. The sign-in values come from the settings the web
// platform stand-in is started with (environment): CW_PLATFORM_PORT, the port on 127.0.0.1;
// CW_PLATFORM_USER, the user; CW_PLATFORM_TICKET, the sign-in cookie. The host signs in and reaches
// the platform's documents through the web client's own helpers.
using System;
using System.IO;
using System.Linq;
using _cw3DXWebClient.API;
using _cw3DXWebClient.APIHelper;
using Newtonsoft.Json.Linq;

namespace SolidWorks.Interop.SWRoutingLib
{
    public class RoutingComponentManager
    {
        private readonly Func<string, bool> saveOpenDocument;
        private readonly Func<string, string> fileId;
        private readonly Action<string, string> keepId;

        /// <summary>A manager whose SaveFileOnDisk saves through the host's save of the open document at a path; fileId gives
        /// the platform id the host keeps with a file ("" for none), keepId keeps one with a file (a missing file is made an
        /// empty assembly of that id).</summary>
        public RoutingComponentManager(Func<string, bool> saveOpenDocument, Func<string, string> fileId, Action<string, string> keepId)
        {
            this.saveOpenDocument = saveOpenDocument;
            this.fileId = fileId;
            this.keepId = keepId;
        }

        /// <summary>One sign-in value: 0 the space URL, 1 the user name, 2 the sign-in cookie, 3 the passport URL.</summary>
        public string GetLoginInformation(object which) { return Login(Convert.ToInt32(which)); }

        private static string Login(int which)
        {
            int port;
            string server = int.TryParse(Environment.GetEnvironmentVariable("CW_PLATFORM_PORT"), out port) ? "http://127.0.0.1:" + port : "";
            switch (which)
            {
                case 0: return server == "" ? "" : server + "/space";
                case 1: return Environment.GetEnvironmentVariable("CW_PLATFORM_USER") ?? "";
                case 2: return Environment.GetEnvironmentVariable("CW_PLATFORM_TICKET") ?? "";
                case 3: return server == "" ? "" : server + "/passport";
                default: return "";
            }
        }

        /// <summary>The host's platform session with the sign-in values; null when it is not signed in.</summary>
        public static LoginHelper SignIn()
        {
            if (Login(0) == "") return null;
            var login = new LoginHelper();
            login.InitializeClient(Login(2), Login(3), Login(0));
            return login.IsInitialized ? login : null;
        }

        /// <summary>Saves the file as a new platform document with that file: the document's id, "" when it is not saved.</summary>
        public static string SaveOnPlatform(LoginHelper login, string path)
        {
            string reply = new DocumentHelper(login, new RESTClientAPI(login)).CreateNewDocumentWithRelatedFiles(path, DocumentAttribute.MAIN);
            try { return (string)JObject.Parse(reply)["data"][0]["id"] ?? ""; }
            catch (Exception) { return ""; }
        }

        /// <summary>The collaborative spaces the signed-in user may use (the space of the user's security context); none when not signed in.</summary>
        public string[] GetAllCollabSpaces()
        {
            var login = SignIn();
            return login == null || string.IsNullOrEmpty(login.CollabSpace) ? new string[0] : new[] { login.CollabSpace };
        }

        /// <summary>The name of a file and, when it is on the platform, its id.</summary>
        public string[] GetFileNameAndDocID(string fileName)
        {
            string id = fileId(fileName ?? "");
            return id == "" ? new[] { Path.GetFileName(fileName ?? "") } : new[] { Path.GetFileName(fileName), id };
        }

        /// <summary>The platform id of the file (this host keeps one id a file, whatever the configuration); "" when it is not on the platform.</summary>
        public string GetConfigPLMID(object filePath, object configurationId) { return fileId(Convert.ToString(filePath)); }

        /// <summary>Downloads the file of a platform document into the local cache (a folder for each id under PlatformCache in
        /// the temporary folder) and gives its path, the file keeping the id. An engineering item gives the file of the first
        /// document under it; a physical product holding none, an empty assembly named after its title. "" when not signed in
        /// or nothing is found.</summary>
        public string DownloadFileFromPlatform(string docId)
        {
            var login = SignIn();
            return login == null ? "" : Download(login, docId, true);
        }

        public string DownloadFileFromPlatformForUES(string docId) { return DownloadFileFromPlatform(docId); }

        private string Download(LoginHelper login, string id, bool top)
        {
            var rest = new RESTClientAPI(login);
            string folder = Path.Combine(Path.GetTempPath(), "PlatformCache", id);
            Directory.CreateDirectory(folder);
            string name = new DocumentHelper(login, rest).DownloadTaskDeliverable(id, folder);
            string path = Path.Combine(folder, name);
            if (name == "")
            {
                JToken item;
                try { item = JObject.Parse(rest.HTTPGetData(new Uri(login.SpaceURL.OriginalString + "/resources/v1/modeler/dseng/dseng:EngItem/" + id)))["PhysicalProducts"][0]; }
                catch (Exception) { return ""; }
                string inner = item["Instances"].Select(i => Download(login, (string)i, false)).FirstOrDefault(p => p != "");
                if (inner != null) return inner;
                if (!top) return "";
                path = Path.Combine(folder, (string)item["Title"] + ".SLDASM");
            }
            keepId(path, id);
            return path;
        }

        /// <summary>Saves the open document at that path: "True" when it is saved there.</summary>
        public string SaveFileOnDisk(string filePath) { return saveOpenDocument(filePath) ? "True" : "False"; }
    }
}
