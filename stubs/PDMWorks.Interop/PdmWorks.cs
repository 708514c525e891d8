// Stand-in for the workgroup PDM vault API (interop assembly PDMWorks.Interop), limited to the members the program
// calls. A vault server is a folder on this machine: the servers are named in the environment variable PDMW_VAULTS as
// "server=folder" pairs separated by ';'. Each sub-folder of a server's folder is a project, each file a document.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;

namespace PDMWorks.Interop.pdmworks
{
    /// <summary>
    /// Login binds the connection to the folder that PDMW_VAULTS names for the server and returns
    /// 1. The password, port and timeout are ignored in this stub, unlike a vault server, which
    /// checks the user's password. Until Login succeeds, Projects, Refresh, Documents and
    /// GetSpecificDocument all throw a COMException. After it, each of them reads that folder
    /// afresh on every call.
    /// </summary>
    public interface IPDMWDocument
    {
        string Name { get; }
        void Save(string folder);
    }

    public interface PDMWDocument : IPDMWDocument
    {
    }

    public interface IPDMWDocuments
    {
        int Count { get; }
        PDMWDocument this[int index] { get; }
    }

    public interface IPDMWProject
    {
        IPDMWDocuments Documents { get; }
    }

    public interface PDMWProject : IPDMWProject
    {
    }

    public interface IPDMWProjects
    {
        PDMWProject Item(object index);
    }

    public interface IPDMWConnection
    {
        IPDMWProjects Projects { get; }
        int Login(string userName, string password, string serverName, int port, int timeout);
        void Refresh();
        IPDMWDocuments Documents(string filter);
        PDMWDocument GetSpecificDocument(string name, object revision);
    }

    public interface PDMWConnection : IPDMWConnection
    {
    }

    public class PDMWConnectionClass : PDMWConnection
    {
        private string mRoot;

        private string Root
        {
            get
            {
                if (mRoot == null) throw new COMException("Not logged in to a vault server.");
                return mRoot;
            }
        }

        public IPDMWProjects Projects
        {
            get { return new Projects(Root); }
        }

        public int Login(string userName, string password, string serverName, int port, int timeout)
        {
            string folder = null;
            foreach (string entry in (Environment.GetEnvironmentVariable("PDMW_VAULTS") ?? "").Split(';'))
            {
                int eq = entry.IndexOf('=');
                if (eq > 0 && string.Equals(entry.Substring(0, eq).Trim(), serverName, StringComparison.OrdinalIgnoreCase))
                    folder = entry.Substring(eq + 1).Trim().Replace('\\', Path.DirectorySeparatorChar);
            }
            if (folder == null || !Directory.Exists(folder)) throw new COMException("No vault server named '" + serverName + "'.");
            if (string.IsNullOrEmpty(userName)) throw new COMException("A user name is needed to log in.");
            mRoot = folder;
            return 1;
        }

        public void Refresh()
        {
            if (!Directory.Exists(Root)) throw new COMException("The vault server's folder is gone.");
        }

        public IPDMWDocuments Documents(string filter)
        {
            return new Documents(Root, filter);
        }

        public PDMWDocument GetSpecificDocument(string name, object revision)
        {
            // The folder vault keeps only the current file of each document, no named revisions.
            if (revision != null && !(revision is string && (string)revision == "")) return null;
            var docs = new Documents(Root, "");
            for (int i = 0; i < docs.Count; i++)
                if (string.Equals(docs[i].Name, name, StringComparison.OrdinalIgnoreCase)) return docs[i];
            return null;
        }
    }

    internal class Document : PDMWDocument
    {
        private readonly string mPath;

        internal Document(string path)
        {
            mPath = path;
        }

        public string Name
        {
            get { return Path.GetFileName(mPath); }
        }

        public void Save(string folder)
        {
            folder = folder.Replace('\\', Path.DirectorySeparatorChar);
            Directory.CreateDirectory(folder);
            File.Copy(mPath, Path.Combine(folder, Name), true);
        }
    }

    internal class Documents : IPDMWDocuments
    {
        private readonly List<Document> mDocs;

        internal Documents(string folder, string filter)
        {
            mDocs = Directory.GetFiles(folder, "*", SearchOption.AllDirectories)
                .Where(f => string.IsNullOrEmpty(filter) || Path.GetFileName(f).IndexOf(filter, StringComparison.OrdinalIgnoreCase) >= 0)
                .OrderBy(f => f, StringComparer.OrdinalIgnoreCase)
                .Select(f => new Document(f)).ToList();
        }

        public int Count
        {
            get { return mDocs.Count; }
        }

        public PDMWDocument this[int index]
        {
            get { return mDocs[index]; }
        }
    }

    internal class Project : PDMWProject
    {
        private readonly string mFolder;

        internal Project(string folder)
        {
            mFolder = folder;
        }

        public IPDMWDocuments Documents
        {
            get { return new Documents(mFolder, ""); }
        }
    }

    internal class Projects : IPDMWProjects
    {
        private readonly string mRoot;

        internal Projects(string root)
        {
            mRoot = root;
        }

        public PDMWProject Item(object index)
        {
            string folder = Path.Combine(mRoot, Convert.ToString(index));
            if (!Directory.Exists(folder)) throw new COMException("No project named '" + index + "'.");
            return new Project(folder);
        }
    }
}
