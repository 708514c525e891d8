using System;
using System.IO;
using belbeLor;
using cwUDTDEF;

namespace cwEDMDUDT
{
    /// <summary>
    /// EDMD messages: watches the shared EDMD folder for new IDX/IDZ files and keeps the message
    /// table (belbeLor.clsDatabase.Message) in step with the files written and received.
    /// Here rather than in the cwEDMDUDT part because it loads and describes the EDMD files of this
    /// part, which in turn records each file it saves through CreateMessage.
    /// </summary>
    public static class Messaging
    {
        public delegate void MessageCreatedHandler(object sender, clsDatabase.Message msg);
        public delegate bool OpenBaselineHandler(string filePath);

        /// <summary>
        /// A new EDMD file arrived in the watched folder. sender is the file loaded as EDMD.EDMDMain,
        /// msg its row in the message table.
        /// </summary>
        public static event MessageCreatedHandler MessageCreated;

        /// <summary>
        /// A new baseline arrived; a handler returns True when it opened it.
        /// </summary>
        public static event OpenBaselineHandler OpenBaseline;

        private static FileSystemWatcher watcher;
        private static readonly object watchLock = new object();

        /// <summary>The folder being watched, "" when stopped.</summary>
        public static string WatchedFolder { get; private set; } = "";

        /// <summary>
        /// Starts watching folder (and its subfolders) for new .idx/.idz files. A missing folder is
        /// not watched.
        /// </summary>
        public static void Start(string folder)
        {
            lock (watchLock)
            {
                Stop();
                if (string.IsNullOrEmpty(folder) || !Directory.Exists(folder))
                    return;
                watcher = new FileSystemWatcher(folder);
                watcher.IncludeSubdirectories = true;
                watcher.NotifyFilter = NotifyFilters.FileName | NotifyFilters.LastWrite;
                watcher.Created += Watcher_Created;
                watcher.Renamed += Watcher_Created;
                watcher.EnableRaisingEvents = true;
                WatchedFolder = folder;
            }
        }

        public static void Stop()
        {
            lock (watchLock)
            {
                if (watcher != null)
                {
                    watcher.EnableRaisingEvents = false;
                    watcher.Created -= Watcher_Created;
                    watcher.Renamed -= Watcher_Created;
                    watcher.Dispose();
                    watcher = null;
                }
                WatchedFolder = "";
            }
        }

        /// <summary>
        /// Watches folder from now on; with resync the files already there are first entered in the
        /// message table (SyncToDB), this program's own in the sent box.
        /// </summary>
        public static void Reset(string folder, bool resync)
        {
            Stop();
            if (resync && !string.IsNullOrEmpty(folder) && Directory.Exists(folder))
                SyncToDB(folder, true, true);
            Start(folder);
        }

        private static bool IsMessageFile(string fileName)
        {
            string ext = Path.GetExtension(fileName).ToUpperInvariant();
            return ext == ".IDX" || ext == ".IDZ";
        }

        private static void Watcher_Created(object sender, FileSystemEventArgs e)
        {
            if (!IsMessageFile(e.FullPath))
                return;
            FileArrived(e.FullPath);
        }

        /// <summary>
        /// A new file in the shared folder: waits until the writer has closed it, records it in the
        /// inbox and raises OpenBaseline (for a baseline) or MessageCreated. A file already in the
        /// table, such as one this program sent (recorded before it is written), is left as it is.
        /// </summary>
        public static void FileArrived(string fileName)
        {
            if (clsDatabase.Message.MessageExists(fileName) || !WaitUntilReadable(fileName, 50, 100))
                return;

            clsImportError[] errors = null;
            EDMD.EDMDMain edmd = EDMD.EDMDMain.Load(fileName, cwOPTDEF.clsOptions.Instance.GetEDMDDecimalDelimiter(), ref errors, null);
            if (edmd == null)
                return;

            clsDatabase.Message msg;
            CreateMessage(edmd, false, clsEDMDMessage.Inbox, out msg);

            if (edmd.MessageType == EDMD.EDMDMain.MessageTypes.Baseline && OpenBaseline != null)
            {
                if (OpenBaseline(fileName))
                    return;
            }
            MessageCreated?.Invoke(edmd, msg);
        }

        private static bool WaitUntilReadable(string fileName, int tries, int pauseMs)
        {
            for (int i = 0; i < tries; i++)
            {
                try
                {
                    using (FileStream fs = new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.None))
                    {
                        if (fs.Length > 0)
                            return true;
                    }
                }
                catch (IOException)
                {
                }
                catch (UnauthorizedAccessException)
                {
                    return false;
                }
                System.Threading.Thread.Sleep(pauseMs);
            }
            return false;
        }

        private static clsDatabase.Message NewMessage(string fileName, string messageType, string description, string owner, bool isRead, int mailBox)
        {
            clsDatabase.Message msg = new clsDatabase.Message();
            msg.Filename = fileName;
            msg.MessageType = messageType;
            msg.Description = description ?? "";
            msg.Owner = owner ?? "";
            msg.User = Environment.UserName;
            msg.Timestamp = (File.Exists(fileName) ? File.GetLastWriteTime(fileName) : DateTime.Now).Ticks.ToString();
            msg.IsRead = isRead ? 1 : 0;
            msg.IsSynchronised = 0;
            msg.MailBox = mailBox;
            msg.ResponseFile = "";
            msg.Contents = "";
            return msg;
        }

        private static bool Store(clsDatabase.Message msg)
        {
            bool exists = clsDatabase.Message.MessageExists(msg.Filename);
            return msg.ToDatabase(exists) != 0;
        }

        /// <summary>
        /// Records in the sent box a file this program is about to write in the watched folder, unless
        /// the table holds it already, so that the watcher leaves it to its writer.
        /// </summary>
        public static void RecordSent(string fileName)
        {
            if (WatchedFolder != "" && fileName.StartsWith(WatchedFolder) && !clsDatabase.Message.MessageExists(fileName))
                NewMessage(fileName, EDMD.EDMDMain.MessageTypes.Baseline, "", "", false, clsEDMDMessage.Sent).ToDatabase(false);
        }

        /// <summary>
        /// Gives the sent box's row of a file this program has written (RecordSent) the description the
        /// file holds, as a received file's row has.
        /// </summary>
        public static void DescribeSent(string fileName)
        {
            clsDatabase.Message[] rows = clsDatabase.Message.FromDatabase(fileName, true, true, clsEDMDMessage.Sent);
            if (rows == null)
                return;
            clsImportError[] errors = null;
            EDMD.EDMDMain edmd = EDMD.EDMDMain.Load(fileName, cwOPTDEF.clsOptions.Instance.GetEDMDDecimalDelimiter(), ref errors, null);
            if (edmd == null || edmd.dataset == null || edmd.dataset.Header == null)
                return;
            foreach (clsDatabase.Message row in rows)
            {
                if (row.Filename != fileName)
                    continue;
                row.Description = edmd.dataset.Header.Description ?? "";
                row.ToDatabase(true);
            }
        }

        /// <summary>
        /// Enters a 2.x file in the message table (mailBox: clsEDMDMessage.Inbox or Sent).
        /// </summary>
        public static bool CreateMessage(EDMD.EDMDMain edmd, bool isRead, int mailBox, out clsDatabase.Message msg)
        {
            // A change saved into an archive is entered under the archive, the file on disk.
            msg = NewMessage(edmd.SavedFileName, edmd.MessageType,
                edmd.dataset != null && edmd.dataset.Header != null ? edmd.dataset.Header.Description : "",
                edmd.dataset != null && edmd.dataset.Header != null ? edmd.dataset.Header.Creator : "",
                isRead, mailBox);
            return Store(msg);
        }

        /// <summary>
        /// Enters a 3.x file in the message table.
        /// </summary>
        public static bool CreateMessage(EDMD3X.EDMDMain edmd, bool isRead, int mailBox, out clsDatabase.Message msg)
        {
            msg = NewMessage(edmd.fileName, edmd.MessageType,
                edmd.dataset != null && edmd.dataset.Header != null ? edmd.dataset.Header.Description : "",
                edmd.dataset != null && edmd.dataset.Header != null ? edmd.dataset.Header.Creator : "",
                isRead, mailBox);
            return Store(msg);
        }

        /// <summary>
        /// Enters a file of the newest 3.x dialect in the message table.
        /// </summary>
        public static bool CreateMessage(LORRELIO.EDMDMain edmd, bool isRead, int mailBox, out clsDatabase.Message msg)
        {
            msg = NewMessage(edmd.fileName, edmd.MessageType,
                edmd.dataset != null && edmd.dataset.Header != null ? edmd.dataset.Header.Description : "",
                edmd.dataset != null && edmd.dataset.Header != null ? edmd.dataset.Header.Creator : "",
                isRead, mailBox);
            return Store(msg);
        }

        /// <summary>
        /// Sets the read / synchronised flags of a file, or of every file under a folder (-1 leaves a flag).
        /// </summary>
        public static int UpdateMessage(string fileName, int isRead, int isSynchronised)
        {
            return clsDatabase.Message.UpdateMessage(fileName, isRead, isSynchronised);
        }

        /// <summary>
        /// Marks the messages deleted (they no longer show in the lists).
        /// </summary>
        public static int DeleteMessages(clsDatabase.Message[] msgs)
        {
            return clsDatabase.Message.DeleteMessages(msgs);
        }

        /// <summary>
        /// The messages under folder in one mailbox, newest first; getRead / getSynchronised False keep
        /// only unread / unsynchronised ones. Nothing when there are none.
        /// </summary>
        public static clsDatabase.Message[] GetMessages(string folder, bool getRead, bool getSynchronised, int mailBox)
        {
            return clsDatabase.Message.FromDatabase(folder, getRead, getSynchronised, mailBox);
        }

        /// <summary>When the folder was last entered in the table (Nothing/MinValue: never).</summary>
        public static DateTime GetLastSynchronisation()
        {
            return clsDatabase.Message.GetLastSyncTime();
        }

        /// <summary>
        /// Enters every IDX/IDZ file under folder that the table doesn't hold yet in the inbox, as read
        /// when markRead, and records the synchronisation. Files this program wrote (MCAD_*, or made by
        /// this CAD system as its header tells) go to the sent box unless includeSent is False, in which
        /// case they are skipped. Returns the number added.
        /// </summary>
        public static int SyncToDB(string folder, bool markRead, bool includeSent)
        {
            int added = 0;
            if (string.IsNullOrEmpty(folder) || !Directory.Exists(folder))
                return 0;

            foreach (string file in Directory.GetFiles(folder, "*.*", SearchOption.AllDirectories))
            {
                if (!IsMessageFile(file) || clsDatabase.Message.MessageExists(file))
                    continue;
                bool sent = Path.GetFileName(file).ToUpperInvariant().StartsWith("MCAD_")
                    || LORRELIO.EDMDMain.DetermineCreatorFromIDXFile(file) == cwLanguage.clsLanguage.langStr(630);
                if (sent && !includeSent)
                    continue;

                clsImportError[] errors = null;
                EDMD.EDMDMain edmd = EDMD.EDMDMain.Load(file, cwOPTDEF.clsOptions.Instance.GetEDMDDecimalDelimiter(), ref errors, null);
                if (edmd == null)
                    continue;
                clsDatabase.Message msg;
                if (CreateMessage(edmd, markRead, sent ? clsEDMDMessage.Sent : clsEDMDMessage.Inbox, out msg))
                    added++;
            }
            clsDatabase.Message.AddSyncEntry(added);
            return added;
        }
    }
}
