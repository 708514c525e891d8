// Stand-in for the enterprise PDM vault API (interop assembly EdmLib, namespace CWEdmLib), limited to the members
// the program calls. A vault view is a folder on this machine: the views are named in the environment variable
// EDM_VAULT_VIEWS as "name=folder" pairs separated by ';'. Files added to a view are kept with their versions,
// check-out state and the vault's users in a ".edm" folder under the view's root.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;

namespace CWEdmLib
{
    public enum EdmUtility
    {
        EdmUtil_BatchAdd = 1
    }

    [Flags]
    public enum EdmUnlockFlag
    {
        EdmUnlock_Simple = 0,
        EdmUnlock_KeepLocked = 1,
        EdmUnlock_RemoveLocalCopy = 2
    }

    public struct EdmViewInfo
    {
        public string mbsVaultName;
    }

    public struct EdmFileInfo
    {
        public string mbsPath;
    }

    public interface IEdmUser5
    {
        int ID { get; }
    }

    public interface IEdmFolder5
    {
        int ID { get; }
        IEdmFolder5 GetSubFolder(string name);
        IEdmFolder5 AddFolder(int hParentWnd, string name, object options);
    }

    public interface IEdmFile5
    {
        int CurrentVersion { get; }
        string CurrentRevision { get; }
        string LockedOnComputer { get; }
        int LockedByUserID { get; }
        int GetLocalVersionNo(string path);
        void GetFileCopy(int hParentWnd, object versionOrRevision, object pathOrFolder, int flags, string newName);
        void UnlockFile(int hParentWnd, string comment, int flags, object callback);
    }

    public interface IEdmBatchAdd
    {
        int AddFileFromPath(string path, int folderId, int userData, string newName, int flags);
        int CommitAdd(int hParentWnd, ref EdmFileInfo[] created, int flags, object callback);
    }

    public interface IEdmSearchResult5
    {
        string Path { get; }
    }

    public interface IEdmSearch5
    {
        string FileName { get; set; }
        bool FindFiles { get; set; }
        bool FindFolders { get; set; }
        IEdmSearchResult5 GetFirstResult();
        IEdmSearchResult5 GetNextResult();
    }

    public interface IEdmUserMgr5
    {
        IEdmUser5 GetLoggedInUser();
    }

    public interface IEdmVault8
    {
        void GetVaultViews(out EdmViewInfo[] views, bool loggedInOnly);
    }

    public class EdmVault5 : IEdmVault8, IEdmUserMgr5
    {
        internal VaultStore Store;
        private int mUserId;

        public bool IsLoggedIn
        {
            get { return Store != null; }
        }

        public string RootFolderPath
        {
            get { return LoggedIn().Root; }
        }

        public IEdmFolder5 RootFolder
        {
            get { return GetFolderFromPath(RootFolderPath); }
        }

        /// <summary>
        /// The password is never checked, and a user name the vault has not seen gets a new ID on
        /// its first login, whereas the real vault rejects unknown users and wrong passwords.
        /// </summary>
        public void Login(string userName, string password, string vaultName)
        {
            string root = ViewFolder(vaultName);
            if (root == null) throw new COMException("No vault view named '" + vaultName + "' on this machine.");
            if (string.IsNullOrEmpty(userName)) throw new COMException("A user name is needed to log in.");
            Store = new VaultStore(root);
            mUserId = Store.UserId(userName);
        }

        public void LoginAuto(string vaultName, int hParentWnd)
        {
            Login(Environment.UserName, "", vaultName);
        }

        public void GetVaultViews(out EdmViewInfo[] views, bool loggedInOnly)
        {
            var list = new List<EdmViewInfo>();
            foreach (var pair in Views())
            {
                if (loggedInOnly && (Store == null || !SamePath(Store.Root, pair.Value))) continue;
                list.Add(new EdmViewInfo { mbsVaultName = pair.Key });
            }
            views = list.Count == 0 ? null : list.ToArray();
        }

        public IEdmUser5 GetLoggedInUser()
        {
            LoggedIn();
            return new EdmUser(mUserId);
        }

        public IEdmFolder5 GetFolderFromPath(string path)
        {
            string rel = LoggedIn().Relative(path);
            if (rel == null || !Directory.Exists(Store.Full(rel))) return null;
            return new EdmFolder(this, rel);
        }

        public IEdmFile5 GetFileFromPath(string path, out IEdmFolder5 folder)
        {
            folder = null;
            string rel = LoggedIn().Relative(path);
            if (rel == null) return null;
            var doc = Store.Load().Documents.FirstOrDefault(d => d.SameRel(rel));
            if (doc == null) return null;
            folder = new EdmFolder(this, Path.GetDirectoryName(doc.Rel) ?? "");
            return new EdmFile(this, doc.Id);
        }

        public object CreateUtility(EdmUtility utility)
        {
            LoggedIn();
            if (utility == EdmUtility.EdmUtil_BatchAdd) return new EdmBatchAdd(this);
            throw new ArgumentException("Unknown utility " + utility);
        }

        public IEdmSearch5 CreateSearch()
        {
            LoggedIn();
            return new EdmSearch(this);
        }

        internal int UserId
        {
            get { return mUserId; }
        }

        internal VaultStore LoggedIn()
        {
            if (Store == null) throw new COMException("Not logged in to a vault.");
            return Store;
        }

        internal static Dictionary<string, string> Views()
        {
            var views = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            string value = Environment.GetEnvironmentVariable("EDM_VAULT_VIEWS") ?? "";
            foreach (string entry in value.Split(';'))
            {
                int eq = entry.IndexOf('=');
                if (eq <= 0) continue;
                views[entry.Substring(0, eq).Trim()] = entry.Substring(eq + 1).Trim();
            }
            return views;
        }

        private static string ViewFolder(string vaultName)
        {
            string folder;
            if (vaultName == null || !Views().TryGetValue(vaultName, out folder)) return null;
            return Directory.Exists(VaultStore.Normal(folder)) ? VaultStore.Normal(folder) : null;
        }

        private static bool SamePath(string a, string b)
        {
            return string.Equals(VaultStore.Normal(a), VaultStore.Normal(b), StringComparison.OrdinalIgnoreCase);
        }
    }

    internal class EdmUser : IEdmUser5
    {
        private readonly int mId;

        internal EdmUser(int id)
        {
            mId = id;
        }

        public int ID
        {
            get { return mId; }
        }
    }

    internal class EdmFolder : IEdmFolder5
    {
        private readonly EdmVault5 mVault;
        internal readonly string Rel;

        internal EdmFolder(EdmVault5 vault, string rel)
        {
            mVault = vault;
            Rel = rel;
        }

        public int ID
        {
            get { return mVault.LoggedIn().FolderId(Rel); }
        }

        public IEdmFolder5 GetSubFolder(string name)
        {
            string dir = mVault.LoggedIn().Full(Rel);
            foreach (string sub in Directory.GetDirectories(dir))
            {
                string subName = Path.GetFileName(sub);
                if (string.Equals(subName, name, StringComparison.OrdinalIgnoreCase) && subName != VaultStore.StateFolder)
                    return new EdmFolder(mVault, Path.Combine(Rel, subName));
            }
            return null;
        }

        public IEdmFolder5 AddFolder(int hParentWnd, string name, object options)
        {
            var existing = GetSubFolder(name);
            if (existing != null) return existing;
            Directory.CreateDirectory(Path.Combine(mVault.LoggedIn().Full(Rel), name));
            return new EdmFolder(mVault, Path.Combine(Rel, name));
        }
    }

    internal class EdmFile : IEdmFile5
    {
        private readonly EdmVault5 mVault;
        private readonly int mId;

        internal EdmFile(EdmVault5 vault, int id)
        {
            mVault = vault;
            mId = id;
        }

        private VaultDocument Doc(VaultState state)
        {
            var doc = state.Documents.FirstOrDefault(d => d.Id == mId);
            if (doc == null) throw new COMException("The file is no longer in the vault.");
            return doc;
        }

        public int CurrentVersion
        {
            get { return Doc(mVault.LoggedIn().Load()).Version; }
        }

        /// <summary>
        /// Nothing in this stub assigns a revision, so this is empty unless vault.txt already holds
        /// one; the real vault reports the revision set under its revision scheme.
        /// </summary>
        public string CurrentRevision
        {
            get { return Doc(mVault.LoggedIn().Load()).Revision; }
        }

        public string LockedOnComputer
        {
            get { return Doc(mVault.LoggedIn().Load()).LockComputer; }
        }

        public int LockedByUserID
        {
            get { return Doc(mVault.LoggedIn().Load()).LockUser; }
        }

        /// <summary>
        /// The path argument is not read: the stub checks the file's own place in the view and
        /// gives -1 when that copy is absent, while the real call uses the argument to choose which
        /// folder's local copy to check.
        /// </summary>
        public int GetLocalVersionNo(string path)
        {
            var store = mVault.LoggedIn();
            var doc = Doc(store.Load());
            return File.Exists(store.Full(doc.Rel)) ? doc.LocalVersion : -1;
        }

        public void GetFileCopy(int hParentWnd, object versionOrRevision, object pathOrFolder, int flags, string newName)
        {
            var store = mVault.LoggedIn();
            var state = store.Load();
            var doc = Doc(state);
            int version = doc.Version;
            // Only a positive int selects a version here; a revision name is ignored and the
            // latest version is copied, while the real call also accepts a revision string. The
            // flags argument is not used either.
            if (versionOrRevision is int && (int)versionOrRevision > 0) version = (int)versionOrRevision;
            if (version < 1 || version > doc.Version) throw new COMException("The vault holds no version " + version + " of " + doc.Rel + ".");

            string folder = pathOrFolder as string;
            if (string.IsNullOrEmpty(folder)) folder = Path.GetDirectoryName(store.Full(doc.Rel));
            folder = VaultStore.Normal(folder);
            string target = Path.Combine(folder, string.IsNullOrEmpty(newName) ? Path.GetFileName(doc.Rel) : newName);
            Directory.CreateDirectory(folder);
            File.Copy(store.VersionFile(doc.Id, version), target, true);

            if (string.Equals(VaultStore.Normal(target), store.Full(doc.Rel), StringComparison.OrdinalIgnoreCase))
            {
                doc.LocalVersion = version;
                store.Save(state);
            }
        }

        /// <summary>
        /// The comment and callback are not used, and each check-in adds a version; the real vault
        /// keeps the comment in the file's history.
        /// </summary>
        public void UnlockFile(int hParentWnd, string comment, int flags, object callback)
        {
            var store = mVault.LoggedIn();
            var state = store.Load();
            var doc = Doc(state);
            if (doc.LockUser != mVault.UserId || !string.Equals(doc.LockComputer, Environment.MachineName, StringComparison.OrdinalIgnoreCase))
                throw new COMException(doc.Rel + " is not checked out to you on this computer.");
            string local = store.Full(doc.Rel);
            if (!File.Exists(local)) throw new COMException("The local copy of " + doc.Rel + " is missing.");

            doc.Version += 1;
            string copy = store.VersionFile(doc.Id, doc.Version);
            Directory.CreateDirectory(Path.GetDirectoryName(copy));
            File.Copy(local, copy, true);
            doc.LocalVersion = doc.Version;
            if ((flags & (int)EdmUnlockFlag.EdmUnlock_KeepLocked) == 0)
            {
                doc.LockUser = 0;
                doc.LockComputer = "";
            }
            if ((flags & (int)EdmUnlockFlag.EdmUnlock_RemoveLocalCopy) != 0)
            {
                // The checked-in version is kept in the vault; only this machine's copy goes.
                File.Delete(local);
                doc.LocalVersion = 0;
            }
            store.Save(state);
        }
    }

    internal class EdmBatchAdd : IEdmBatchAdd
    {
        private readonly EdmVault5 mVault;
        private readonly List<KeyValuePair<string, string>> mPending = new List<KeyValuePair<string, string>>();

        internal EdmBatchAdd(EdmVault5 vault)
        {
            mVault = vault;
        }

        public int AddFileFromPath(string path, int folderId, int userData, string newName, int flags)
        {
            var store = mVault.LoggedIn();
            string folderRel = store.FolderRel(folderId);
            if (folderRel == null) throw new COMException("No vault folder with ID " + folderId + ".");
            string name = string.IsNullOrEmpty(newName) ? Path.GetFileName(VaultStore.Normal(path)) : newName;
            mPending.Add(new KeyValuePair<string, string>(VaultStore.Normal(path), Path.Combine(folderRel, name)));
            return mPending.Count;
        }

        public int CommitAdd(int hParentWnd, ref EdmFileInfo[] created, int flags, object callback)
        {
            var store = mVault.LoggedIn();
            var state = store.Load();
            var added = new List<EdmFileInfo>();
            foreach (var item in mPending)
            {
                string target = store.Full(item.Value);
                if (!File.Exists(item.Key)) continue;
                if (state.Documents.Any(d => d.SameRel(item.Value))) continue;
                if (!string.Equals(item.Key, target, StringComparison.OrdinalIgnoreCase)) File.Copy(item.Key, target, true);
                // A file added to the vault stays checked out to the one who added it until its first check-in.
                state.Documents.Add(new VaultDocument
                {
                    Id = state.NextId++,
                    Rel = item.Value,
                    LockUser = mVault.UserId,
                    LockComputer = Environment.MachineName
                });
                added.Add(new EdmFileInfo { mbsPath = target });
            }
            mPending.Clear();
            store.Save(state);
            created = added.ToArray();
            return added.Count;
        }
    }

    internal class EdmSearchResult : IEdmSearchResult5
    {
        private readonly string mPath;

        internal EdmSearchResult(string path)
        {
            mPath = path;
        }

        public string Path
        {
            get { return mPath; }
        }
    }

    internal class EdmSearch : IEdmSearch5
    {
        private readonly EdmVault5 mVault;
        private List<string> mResults;
        private int mNext;

        internal EdmSearch(EdmVault5 vault)
        {
            mVault = vault;
            FindFiles = true;
        }

        public string FileName { get; set; }
        public bool FindFiles { get; set; }
        public bool FindFolders { get; set; }

        public IEdmSearchResult5 GetFirstResult()
        {
            var store = mVault.LoggedIn();
            mResults = new List<string>();
            // Matching here is only on an exact, case-insensitive file name, with no wildcard such
            // as % expanded as the real search does, and setting FindFolders returns no folders.
            if (FindFiles)
            {
                foreach (var doc in store.Load().Documents.OrderBy(d => d.Rel, StringComparer.OrdinalIgnoreCase))
                {
                    if (string.IsNullOrEmpty(FileName) || string.Equals(System.IO.Path.GetFileName(doc.Rel), FileName, StringComparison.OrdinalIgnoreCase))
                        mResults.Add(store.Full(doc.Rel));
                }
            }
            mNext = 0;
            return GetNextResult();
        }

        public IEdmSearchResult5 GetNextResult()
        {
            if (mResults == null || mNext >= mResults.Count) return null;
            return new EdmSearchResult(mResults[mNext++]);
        }
    }

    internal class VaultDocument
    {
        public int Id;
        public string Rel;
        public int Version;
        public int LocalVersion;
        public int LockUser;
        public string LockComputer = "";
        public string Revision = "";

        public bool SameRel(string rel)
        {
            return string.Equals(Rel, rel, StringComparison.OrdinalIgnoreCase);
        }
    }

    internal class VaultState
    {
        public int NextId = 1;
        public List<VaultDocument> Documents = new List<VaultDocument>();
        public Dictionary<string, int> Folders = new Dictionary<string, int>(StringComparer.OrdinalIgnoreCase);
        public Dictionary<string, int> Users = new Dictionary<string, int>(StringComparer.OrdinalIgnoreCase);
    }

    /// <summary>The vault's record: one tab-separated line per folder (F), file (D) and user (U) in .edm/vault.txt,
    /// and each checked-in version of a file as .edm/versions/&lt;file id&gt;/&lt;version&gt;.</summary>
    internal class VaultStore
    {
        internal const string StateFolder = ".edm";
        internal readonly string Root;

        internal VaultStore(string root)
        {
            Root = Normal(root);
        }

        private string StateFile
        {
            get { return Path.Combine(Root, StateFolder, "vault.txt"); }
        }

        internal static string Normal(string path)
        {
            string p = (path ?? "").Replace('\\', Path.DirectorySeparatorChar).Replace('/', Path.DirectorySeparatorChar);
            if (p == "") return p;
            p = Path.GetFullPath(p);
            return p.Length > 1 ? p.TrimEnd(Path.DirectorySeparatorChar) : p;
        }

        /// <summary>The path relative to the vault root ("" for the root), or null when it lies outside the vault.</summary>
        internal string Relative(string path)
        {
            string full = Normal(path);
            if (string.Equals(full, Root, StringComparison.OrdinalIgnoreCase)) return "";
            string prefix = Root + Path.DirectorySeparatorChar;
            if (!full.StartsWith(prefix, StringComparison.OrdinalIgnoreCase)) return null;
            return full.Substring(prefix.Length);
        }

        internal string Full(string rel)
        {
            return rel == "" ? Root : Path.Combine(Root, rel);
        }

        internal string VersionFile(int id, int version)
        {
            return Path.Combine(Root, StateFolder, "versions", id.ToString(), version.ToString());
        }

        internal int FolderId(string rel)
        {
            var state = Load();
            int id;
            if (!state.Folders.TryGetValue(rel, out id))
            {
                id = state.NextId++;
                state.Folders[rel] = id;
                Save(state);
            }
            return id;
        }

        internal string FolderRel(int id)
        {
            foreach (var pair in Load().Folders)
                if (pair.Value == id) return pair.Key;
            return null;
        }

        internal int UserId(string name)
        {
            var state = Load();
            int id;
            if (!state.Users.TryGetValue(name, out id))
            {
                id = state.NextId++;
                state.Users[name] = id;
                Save(state);
            }
            return id;
        }

        internal VaultState Load()
        {
            var state = new VaultState();
            if (!File.Exists(StateFile)) return state;
            foreach (string line in File.ReadAllLines(StateFile))
            {
                string[] f = line.Split('\t');
                switch (f[0])
                {
                    case "N":
                        state.NextId = int.Parse(f[1]);
                        break;
                    case "F":
                        state.Folders[f[2]] = int.Parse(f[1]);
                        break;
                    case "U":
                        state.Users[f[2]] = int.Parse(f[1]);
                        break;
                    case "D":
                        state.Documents.Add(new VaultDocument
                        {
                            Id = int.Parse(f[1]),
                            Rel = f[2],
                            Version = int.Parse(f[3]),
                            LocalVersion = int.Parse(f[4]),
                            LockUser = int.Parse(f[5]),
                            LockComputer = f[6],
                            Revision = f[7]
                        });
                        break;
                }
            }
            return state;
        }

        internal void Save(VaultState state)
        {
            var lines = new List<string> { "N\t" + state.NextId };
            lines.AddRange(state.Folders.Select(p => "F\t" + p.Value + "\t" + p.Key));
            lines.AddRange(state.Users.Select(p => "U\t" + p.Value + "\t" + p.Key));
            lines.AddRange(state.Documents.Select(d => string.Join("\t", "D", d.Id.ToString(), d.Rel, d.Version.ToString(),
                d.LocalVersion.ToString(), d.LockUser.ToString(), d.LockComputer, d.Revision)));
            Directory.CreateDirectory(Path.GetDirectoryName(StateFile));
            File.WriteAllLines(StateFile, lines);
        }
    }
}
