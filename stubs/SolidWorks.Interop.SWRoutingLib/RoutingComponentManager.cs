// Stand-in for the CAD host's routing interop assembly: the component manager a document hands out.
// The program reaches its platform calls by name. The sign-in values come from the settings the web
// platform stand-in is started with (environment): CW_PLATFORM_PORT, the port on 127.0.0.1;
// CW_PLATFORM_USER, the user; CW_PLATFORM_TICKET, the sign-in cookie. There is no platform file store
// behind this host, so downloads find nothing.
using System;
using System.IO;

namespace SolidWorks.Interop.SWRoutingLib
{
    public class RoutingComponentManager
    {
        private readonly Func<string, bool> saveOpenDocument;

        /// <summary>A manager whose SaveFileOnDisk saves through the host's save of the open document at a path.</summary>
        public RoutingComponentManager(Func<string, bool> saveOpenDocument) { this.saveOpenDocument = saveOpenDocument; }

        /// <summary>One sign-in value: 0 the space URL, 1 the user name, 2 the sign-in cookie, 3 the passport URL.</summary>
        public string GetLoginInformation(object which)
        {
            int port;
            string server = int.TryParse(Environment.GetEnvironmentVariable("CW_PLATFORM_PORT"), out port) ? "http://127.0.0.1:" + port : "";
            switch (Convert.ToInt32(which))
            {
                case 0: return server == "" ? "" : server + "/space";
                case 1: return Environment.GetEnvironmentVariable("CW_PLATFORM_USER") ?? "";
                case 2: return Environment.GetEnvironmentVariable("CW_PLATFORM_TICKET") ?? "";
                case 3: return server == "" ? "" : server + "/passport";
                default: return "";
            }
        }

        /// <summary>The collaborative spaces the signed-in user may use: none are known to this host.</summary>
        public string[] GetAllCollabSpaces()
        {
            return new string[0];
        }

        /// <summary>The name of a file and its platform id (none: the file is not on a platform).</summary>
        public string[] GetFileNameAndDocID(string fileName)
        {
            return new[] { Path.GetFileName(fileName ?? "") };
        }

        /// <summary>No platform ids are known for local files.</summary>
        public string GetConfigPLMID(object filePath, object configurationId) { return ""; }

        public string DownloadFileFromPlatform(string docId) { return ""; }
        public string DownloadFileFromPlatformForUES(string docId) { return ""; }

        /// <summary>Saves the open document at that path: "True" when it is saved there.</summary>
        public string SaveFileOnDisk(string filePath) { return saveOpenDocument(filePath) ? "True" : "False"; }
    }
}
