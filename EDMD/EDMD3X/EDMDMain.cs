/*
 * Converts between the revision model (clsECADRevisions and its clsRevision entries) and EDMD
 * exchange files: single .idx or .xml files, or .idz archives. On the save side, Save and
 * GetRevisionsToBeSaved walk the revisions and derive a file name for each one (baseline, changeN
 * or responseN). They skip revisions that RevisionExistsOnDisk or ExistsOnDisk report as already
 * written, build an EDMDMain with FromUDT and write it with the instance Save. On the load side,
 * LoadAll and LoadAllFromZip read a whole folder or archive through Load, MergeChanges fills in
 * missing items, and ToUDTAll sorts the results and converts them back into revisions. Several
 * things are shared by every call: the options read through AppendEDMDFiles and SaveAsIDZ, the
 * static HasIDXFile, Version and singular change/response objects, and the current thread's
 * culture, which SetDecimalDelimiter changes before parsing or writing and resets afterwards.
 */
using System;
using System.IO;
using System.Collections;
using System.Windows.Forms;
using belbeLor;
using cwUDTDEF;
using cwOPTDEF;
using System.Globalization;
using System.Threading;


namespace EDMD3X
{
	public class EDMDMain
	{
        /// <summary>
        /// Set by RevisionExistsOnDisk when the first revision's file is an EDMD file that is not
        /// an .idz archive. While it is true, SaveAsIDZ returns false, so a board already stored as
        /// IDX stays IDX even if the options ask for IDZ. Being static, it affects every later call
        /// on any instance.
        /// </summary>
        public static bool HasIDXFile = false;
        /// <summary>
        /// Path this object was loaded from or will be written to. When appending without IDZ, the
        /// instance Save replaces it with the path of the shared change or response file.
        /// </summary>
        public String fileName = "";
        /// <summary>
        /// Archive path for IDZ output or input. GetRevisionsToBeSaved and LoadAllFromZip set it,
        /// SendChanges.Save receives it, and ToUDT copies it into the revision's
        /// ECADLibraryFilePath. It stays empty for plain IDX files.
        /// </summary>
        public String idzFileName = "";
        /// <summary>The time of the archive's entry the file was read from (LoadAllFromZip), as fileName is not on disk.</summary>
        public DateTime entryTime;
        public class MessageTypes
        {
            public const string Baseline = "New";
            public const string Change = "Change";
            public const string Response = "Response";
            public const string Customized = "Customized";
            /// <summary>
            /// Only Response maps to ECADSYSTEM. Baseline, Change, Customized and any other string,
            /// including an empty one, map to MCADSYSTEM. The result is passed as the scope
            /// argument to FromUDT.
            /// </summary>
            public static string GetSystemScopeFromMessageType(string msgType)
            {
                switch (msgType)
                {
                    case MessageTypes.Baseline:
                        return "MCADSYSTEM";
                    case MessageTypes.Change:
                        return "MCADSYSTEM";
                    case MessageTypes.Response:
                        return "ECADSYSTEM";
                    default:
                        return "MCADSYSTEM";
                }
			}
		}
	
		/// <summary>
		/// Starts as Baseline. Load overwrites it with Change, Response or Customized depending on
		/// what the file contains, and the save paths overwrite it with the message type they
		/// computed.
		/// </summary>
		public String MessageType = MessageTypes.Baseline;
		/// <summary>
		/// Identifier of a change message. Load copies it from SendChanges.id, and it is the text
		/// the EDMDBoardInfo string constructor parses as prefix::board::version or
		/// prefix::board::timestamp.
		/// </summary>
		public String id = "";
		
		//4.0.579 New member for accurately distinguishing messages
		public class EDMDBoardInfo
		{
			public int noItems = 0;
			/// <summary>
			/// DateTime.MinValue has a tick count of zero, so the result is simply the date with
			/// this tick count. GetSplitRevisions feeds it the version number read from a change's
			/// history.
			/// </summary>
			public void SetTimestampFromTicks(long ticks)
			{
				timestamp = DateTime.MinValue.AddTicks(ticks);
			}
			/// <summary>
			/// Returns the timestamp's ticks when one was set; otherwise it parses the version text
			/// as a long. A version such as "abc" fails to parse and yields 0. A board id carrying
			/// a timestamp therefore compares by ticks, and one carrying a plain number compares by
			/// that number.
			/// </summary>
			public long GetVersionAsLong()
			{
				if(timestamp != DateTime.MinValue)
				{
					return timestamp.Ticks;
				}
				long n = 0;
				long.TryParse(this.version, out n);
				return n;
			}
			/// <summary>
			/// The prefix is ignored: two infos are equal when the board names match exactly and
			/// the numeric versions from GetVersionAsLong are the same. Passing null throws.
			/// </summary>
			public bool IsEqualTo(EDMDMain.EDMDBoardInfo bi)
			{
				return (bi.boardName == this.boardName && bi.GetVersionAsLong() == this.GetVersionAsLong());
			}
			public string boardName = "";
			public string version = "0";
			/// <summary>
			/// DateTime.MinValue means no timestamp. GetVersionAsLong and ToString test for that
			/// value to fall back to the version text.
			/// </summary>
			public DateTime timestamp = DateTime.MinValue;
			public string prefix = "";
			public EDMDBoardInfo(){}
			/// <summary>
			/// Parses text in the layout ToString writes. Null or empty text leaves the defaults
			/// (empty names, version "0"). Parts beyond the third are ignored.
			/// </summary>
			public EDMDBoardInfo(string sBoardInfo)
			{
				if(sBoardInfo != "" && sBoardInfo != null)
				{
					// After splitting on "::", one part is a board name alone, two parts are
					// prefix and board name, and three or more also carry a timestamp or version
					// in the third part.
					string[] s = sBoardInfo.Split(new string[]{"::"},StringSplitOptions.None);
                    if (s != null)
                    {
                        if (s.Length == 1)
                        {
                            boardName = s[0];
                            return;
                        }
                        else if (s.Length == 2)
                        {
                            prefix = s[0];
                            boardName = s[1];
                            return;
                        }
                        this.prefix = s[0];
                        this.boardName = s[1];
                        DateTime dtTemp;
                        // The en-US culture is tried first because ToString writes the stamp month
                        // first. Text written on one machine then reads back the same way whatever
                        // the current culture is. The second attempt uses the current culture.
                        CultureInfo ci = CultureInfo.CreateSpecificCulture("en-US");
                        DateTimeStyles dtstyle = DateTimeStyles.None;
                        if (DateTime.TryParse(s[2], ci, dtstyle, out dtTemp))
                        {
                            timestamp = dtTemp;
                        }
                        else
                        {
                            if (DateTime.TryParse(s[2], out dtTemp))
                            {
                                timestamp = dtTemp;
                            }
                            else
                            {
                                // Neither date parse accepted the third part, so it is kept
                                // verbatim as the version. GetVersionAsLong later reads it as a
                                // number, or as 0 if it is not numeric.
                                this.version = s[2];
                            }
                        }
                    }
				}
			}
			/// <summary>
			/// Produces prefix::board::stamp or prefix::board::version, the layout the string
			/// constructor parses. The stamp keeps whole seconds only, so ticks below a second are
			/// lost when the text is parsed back.
			/// </summary>
			public override string ToString()
			{
                if(timestamp != DateTime.MinValue)
				{
                    return this.prefix + "::" + this.boardName + "::" + timestamp.ToString("MM/dd/yy HH:mm:ss");
				}
				return this.prefix + "::" + this.boardName + "::" + this.version;
			}
		}
		/// <summary>
		/// Null for a baseline and set for a change or response. Much of this class, including
		/// SortRevs, LoadAll, GetSingularFileObjects and GetSplitChangesFromArray, tells the two
		/// kinds apart by testing this field for null.
		/// </summary>
		public EDMDChanges changes = null;
		public EDMDDataSet dataset = null;
		public EDMDBoardInfo boardInfo = null;

		public static int RoundAccuracy = 6;
		//4.0.579 New version enum now represents the EDMD schema version that EDMD is writing files with
        public static Namespaces.EDMDSchemaVersion Version = Namespaces.EDMDSchemaVersion.v30;
		/// <summary>
		/// The getter returns the stored object only while files are appended without IDZ and
		/// returns null in every other mode, so callers need no option check of their own. The
		/// setter stores the value regardless of mode.
		/// </summary>
		public static EDMDMain SingularChangesObject
		{
			get
			{
				if(AppendEDMDFiles() && !SaveAsIDZ())
				{
					return mSingularChangesObject;
				}
				return null;
			}
			set
			{
				mSingularChangesObject = value;
			}
		}
        private static EDMDMain mSingularChangesObject = null;
		public static EDMDMain SingularResponsesObject
		{
			get
			{
				if(AppendEDMDFiles() && !SaveAsIDZ())
				{
					return mSingularResponsesObject;
				}
				return null;
			}
			set 
			{
				mSingularResponsesObject = value;
			}
		}
        /// <summary>
        /// Static copy of the flag the callers pass in. FromUDT and ToUDTAll store it before
        /// converting, so the conversion code reads it from here rather than as an argument.
        /// </summary>
        public static bool rotateBottomComponents = false;
        private static EDMDMain mSingularResponsesObject = null;

        /// <summary>
        /// Turns one appended file holding several revisions' transactions back into one EDMDMain
        /// per revision. Transactions are grouped by GetSplitChanges. With a single group, or with
        /// no changes at all, the result is an array holding this object itself.
        /// </summary>
        public EDMDMain[] GetSplitRevisions()
        {
            EDMDMain[] splitRevs = null;
            EDMDMain oneRevision = null;
            EDMDChanges[] chgs = GetSplitChanges();
            if (chgs != null)
            {
                if (chgs.Length == 1)
                {
                    return new EDMDMain[] { this };
                }
                else
                {
                    foreach (EDMDChanges chg in chgs)
                    {
                        oneRevision = new EDMDMain();
                        // The "::0" gives the constructor three parts so that it fills in prefix
                        // and board name. The timestamp set on the next line then takes precedence
                        // over version "0" in GetVersionAsLong and ToString.
                        oneRevision.boardInfo = new EDMDBoardInfo(this.boardInfo.prefix + "::" + this.boardInfo.boardName + "::0");
                        // The version comes from history entry 0 of the first change of the first
                        // transaction in the group, so each group needs at least one transaction
                        // with at least one change.
                        oneRevision.boardInfo.SetTimestampFromTicks(chg.AbstractChanges[0].Change[0].GetVersionFromHistory(0));
                        oneRevision.fileName = this.fileName;
                        oneRevision.id = oneRevision.boardInfo.ToString();
                        oneRevision.MessageType = this.MessageType;
                        oneRevision.changes = chg;
                        oneRevision.dataset = new EDMDDataSet();
                        // The new body starts from one built from the source body. The loop below
                        // then copies the complete item of each change in this group from the
                        // source body into it.
                        oneRevision.dataset.Body = new EDMDDataSetBody(this.dataset.Body);
                        oneRevision.dataset.ProcessInstruction = new EDMDProcessInstructionSendChanges(chg.AbstractChanges[0].Actor, chg.AbstractChanges);
                        oneRevision.dataset.Header = this.dataset.Header;
                        foreach (EDMDTransaction t in chg.AbstractChanges)
                        {
                            foreach(EDMDChange c in t.Change)
                            {
                                // Each change in the group is copied with its complete item, so
                                // the split revision holds every item its own transactions refer
                                // to.
                                this.dataset.Body.CopyCompleteItemTo(c, ref oneRevision.dataset.Body, true);
                            }
                        }
                        EDMD.Common.AddItem<EDMDMain>(ref splitRevs, oneRevision, "", false);
                    }
                }
            }
            if (splitRevs == null)
            {
                splitRevs = new EDMDMain[] { this };
            }
            return splitRevs;
        }

        /// <summary>
        /// Groups transactions by their GetIdPrefix value into one EDMDChanges per distinct prefix,
        /// keeping each transaction's order within its group. Returns null when there is no change
        /// list or no transactions.
        /// </summary>
        public EDMDChanges[] GetSplitChanges()
        {
            EDMDChanges[] changes = null;
            EDMDChanges changeSet = null;
            Hashtable htChanges = new Hashtable();
            string key = "";
            if (this.changes != null)
            {
                if (this.changes.AbstractChanges != null)
                {
                    foreach (EDMDTransaction t in this.changes.AbstractChanges)
                    {
                        key = t.GetIdPrefix();
                        if (htChanges.ContainsKey(key))
                        {
                            changeSet = (EDMDChanges)htChanges[key];
                        }
                        else
                        {
                            changeSet = new EDMDChanges();
                            htChanges.Add(key, changeSet);
                        }
                        EDMD.Common.AddItem<EDMDTransaction>(ref changeSet.AbstractChanges, t, "", false);
                    }
                }
            }
            // Hashtable enumeration order is not defined, so the groups come back in no guaranteed
            // order. Callers that need chronological order sort afterwards.
            if (htChanges.Count > 0)
            {
                foreach (object obj in htChanges.Values)
                {
                    EDMD.Common.AddItem<EDMDChanges>(ref changes, (EDMDChanges)obj, "", false);
                }
                htChanges.Clear();
            }
            return changes;
        }

        /// <summary>
        /// Tells whether any transaction id starts with the given text, using culture-sensitive,
        /// case-sensitive StartsWith. ExistsOnDisk passes a name such as "MCAD_change2.idx", the
        /// same text SetTransactionIdPrefixes passes as prefix. Because the extension is included,
        /// "MCAD_change1.idx" does not match ids beginning "MCAD_change10.idx".
        /// </summary>
        public bool HasChangesWithPrefix(string prefix)
        {
            if (this.changes != null)
            {
                if (this.changes.AbstractChanges != null)
                {
                    foreach (EDMDTransaction t in this.changes.AbstractChanges)
                    {
                        if (t.id.StartsWith(prefix))
                        {
                            return true;
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Both singular objects are cleared first, so a mode without appending leaves them null.
        /// Files without changes (baselines) are ignored. A file with an accept item becomes the
        /// response object and any other becomes the change object; when several qualify, the last
        /// one in the array wins.
        /// </summary>
        static public void GetSingularFileObjects(EDMDMain[] idxFiles)
        {
            SingularChangesObject = null;
            SingularResponsesObject = null;
            if (AppendEDMDFiles() && !SaveAsIDZ())
            {
                if (idxFiles != null)
                {
                    foreach (EDMDMain idx in idxFiles)
                    {
                        if (idx.changes != null)
                        {
                            if (idx.dataset.Body.HasAcceptItem())
                            {
                                SingularResponsesObject = idx;
                            }
                            else
                            {
                                SingularChangesObject = idx;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Returns NotSpecified when there is no dataset or no header, so callers can compare the
        /// result without null checks.
        /// </summary>
        public EDMDHeader.EDMDFFileType GetEDMDFileType()
        {
            if (this.dataset != null)
            {
                if (this.dataset.Header != null)
                {
                    return this.dataset.Header.GetEDMDFileType();
                }
            }
            return EDMDHeader.EDMDFFileType.NotSpecified;
        }

        /// <summary>
        /// Returns the board's subfolder of the given folder, with characters invalid in file names
        /// removed from the board name. For example, folder "out" and board "A:B" give "out" +
        /// separator + "AB". An empty board name returns the folder itself. When create is set, the
        /// directory is created if it is missing.
        /// </summary>
        private static string BuildFolder(string folder, string boardName, bool create)
        {
            string fld = "";
            if (boardName == "")
            {
                fld = folder;
            }
            else if (boardName.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0)
            {
                foreach (char ch in Path.GetInvalidFileNameChars())
                {
                    boardName = boardName.Replace(ch.ToString(), "");
                }
            }
            if (fld == "")
            {
                // TrimEnd avoids a doubled separator when the folder already ends with one. A
                // board name made only of invalid characters becomes empty here and yields the
                // folder followed by a separator.
                fld = folder.TrimEnd(Path.DirectorySeparatorChar) + Path.DirectorySeparatorChar + boardName;
            }
            if (create)
            {
                if (Directory.Exists(fld) == false)
                {
                    Directory.CreateDirectory(fld);
                }
            }
            return fld;
        }

        /// <summary>
        /// True when the revision is owned by the project and its status is anything other than
        /// Pending.
        /// </summary>
        private static bool IsComplete(clsRevision rev)
        {
            if (rev.GetRevisionStatus(false) != clsRevision.RevisionStatus.Pending)
            {
                if (rev.Owner == clsRevision.RevisionOwner.Project)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Case-insensitive test for the .xml, .idx or .idz extension. An empty name or a name
        /// without an extension returns false. The file does not have to exist.
        /// </summary>
        static public bool IsEDMDFile(string fileName)
        {
            if (fileName == "") return false;
            string ext = Path.GetExtension(fileName);
            if (ext == "") return false;
            return (ext.ToUpper() == ".XML" || ext.ToUpper() == ".IDX" || ext.ToUpper() == ".IDZ");
        }

        /// <summary>
        /// Decides whether the file for one revision was already written. In append mode without
        /// IDZ, change and response names are answered from the in-memory singular objects rather
        /// than from disk, and baseline names fall through to the disk checks. Otherwise the EDMD
        /// path stored on the revision is used for responses, and for a project-owned baseline,
        /// while other cases test folderName plus the file name. Every disk check goes through
        /// CheckFileExists, which maps the name onto the archive or appended file the options call
        /// for.
        /// </summary>
        static private bool ExistsOnDisk(string folderName, string MCADfilename, clsRevision rev, bool isBaseline)
        {
            string pathToRev = "";
            //Check if revision has an EDMD file specified
            if (IsEDMDFile(rev.ECADFilePath))
            {
                pathToRev = rev.ECADFilePath;
            }
            if (AppendEDMDFiles() && !SaveAsIDZ())
            {
                //if fileName is response mcad_response.idx is the file (mcad_change.idx for one that accepts nothing)
                if (MCADfilename.ToUpper().Contains("RESPONSE"))
                {
                    // A response is found in either object because the instance Save writes a
                    // change that carries no accept item into the change file even when it was
                    // named as a response.
                    return (SingularResponsesObject != null ? SingularResponsesObject.HasChangesWithPrefix(MCADfilename) : false)
                        || (SingularChangesObject != null && SingularChangesObject.HasChangesWithPrefix(MCADfilename));
                }
                else if (!MCADfilename.ToUpper().Contains("BASELINE"))
                {
                    return SingularChangesObject != null ? SingularChangesObject.HasChangesWithPrefix(MCADfilename) : false;
                }
            }
            // A stored path naming a response file is checked directly, whoever owns the revision.
            if (pathToRev != "" && pathToRev.ToUpper().Contains("RESPONSE"))
            {
                return CheckFileExists(pathToRev, rev.ECADLibraryFilePath);
            }
            if (rev.Owner == clsRevision.RevisionOwner.Project)
            {
                if (isBaseline && pathToRev != "") //for a new board we have the mcad_baseline called changed name in MCAD
                {
                    return CheckFileExists(pathToRev, rev.ECADLibraryFilePath);
                }
                else
                {
                    return CheckFileExists(folderName + Path.DirectorySeparatorChar + MCADfilename, rev.ECADLibraryFilePath);
                }
            }
            else
            {
                if (pathToRev == "")
                {
                    return CheckFileExists(folderName + Path.DirectorySeparatorChar + MCADfilename, rev.ECADLibraryFilePath);
                }
                else //response and spefified path in datastore
                {
                    return CheckFileExists(pathToRev, rev.ECADLibraryFilePath);
                }
            }
        }

        /// <summary>
        /// Combines the two option flags. Appending with IDZ looks for fileName as an entry inside
        /// the archive. Appending without IDZ tests the shared file name from
        /// GetFilenameFromOptions (MCAD_change.idx or MCAD_response.idx). IDZ without appending
        /// tests the per-revision archive. Neither tests fileName itself.
        /// </summary>
        static public bool CheckFileExists(string fileName, string zipfileName)
        {
            // A library path that is not an EDMD file, or an empty one, is replaced by the name
            // derived from fileName and the options. An archive path recorded on the revision
            // takes priority when it has an EDMD extension.
            if (zipfileName == "" || !IsEDMDFile(zipfileName))
            {
                zipfileName = GetFilenameFromOptions(fileName);
            }
            if (AppendEDMDFiles())
            {
                if (SaveAsIDZ())
                {
                    return EDMD.Zip.FileExistsInZip(zipfileName, fileName);
                }
                else
                {
                    return System.IO.File.Exists(zipfileName);
                }
            }
            else
            {
                if (SaveAsIDZ())
                {
                    return System.IO.File.Exists(zipfileName);
                }
                else
                {
                    return System.IO.File.Exists(fileName);
                }
            }
        }

        /// <summary>
        /// Walks the revisions in order. It returns false at the first accepted revision and true
        /// at the first revision before that whose file is missing. For example, with a saved
        /// baseline and a missing change1, the result is true. Pending project revisions count as
        /// existing in RevisionExistsOnDisk, so they never make it return true.
        /// </summary>
        static public bool PendingSync(string folderName, string extName, clsECADRevisions objRevs)
        {
            string appendStr = "";
            string boardFolderName;
            string boardName;
            string msgType = "";
            if (objRevs != null)
            {
                boardName = objRevs.BoardName;
                for (int i = 0; i < objRevs.Revisions.Length; i++)
                {
                    if (objRevs.Revisions[i].GetRevisionStatus(false) == clsRevision.RevisionStatus.Accepted)
                    {
                        return false;
                    }
                    if (RevisionExistsOnDisk(folderName, extName, boardName, objRevs, i, out appendStr, out msgType, out boardFolderName) == false)
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Computes a revision's file name (appendStr), message type and folder, then asks
        /// ExistsOnDisk whether that file exists. Names follow the index: 0 gives
        /// "MCAD_baseline.idx"; a project-owned revision 2 gives "MCAD_response2.idx"; any other
        /// revision 3 gives "MCAD_change3.idx". It also sets the static HasIDXFile, which changes
        /// what SaveAsIDZ returns for all later calls.
        /// </summary>
        static public bool RevisionExistsOnDisk(string folderName, string extName, string boardName, cwUDTDEF.clsECADRevisions objRevs, int revNo, out string appendStr, out string msgType, out string boardFolderName)
        {
            string pathToRev = "";
            //Board was created in idx format folderName is not the same as previous revisions. See if the previous revisions board exists if yes folderName = that location.
            string boardFolderNameSrc = objRevs.Revisions[0].ECADFilePath;
            string fileName = "";
            if (IsEDMDFile(objRevs.Revisions[0].ECADLibraryFilePath))
            {
                fileName = objRevs.Revisions[0].ECADLibraryFilePath;
            }
            else
            {
                fileName = objRevs.Revisions[0].ECADFilePath;
            }
            // Must be set before the ExistsOnDisk call below, because that call reaches SaveAsIDZ
            // through CheckFileExists.
            HasIDXFile = (IsEDMDFile(fileName) && !IsIDZFile(fileName));
            if (boardFolderNameSrc != "")
            {
                boardFolderNameSrc = Path.GetDirectoryName(boardFolderNameSrc);
            }
            clsRevision rev = objRevs.Revisions[revNo];
            msgType = "";
            appendStr = "";
            boardFolderName = "";
            // Normalises the extension: an empty value becomes ".idx", and "idz" becomes ".idz".
            if (extName == "")
            {
                extName = ".idx";
            }
            if (!extName.StartsWith("."))
            {
                extName = "." + extName;
            }
            appendStr = "";
            if (revNo == 0)
            {
                appendStr = "MCAD_baseline";
                msgType = EDMD3X.EDMDMain.MessageTypes.Baseline;
            }
            else
            {
                if (rev.Owner == clsRevision.RevisionOwner.Project)
                {
                    //Check if response is pending if yes skip
                    if (rev.GetRevisionStatus(false) == clsRevision.RevisionStatus.Pending)
                    {
                        // A pending project revision is reported as existing so that callers skip
                        // it. Its out values stay empty.
                        return true;
                    }
                    appendStr = "MCAD_response";
                    appendStr += revNo.ToString();
                    msgType = MessageTypes.Response;
                }
                else
                {
                    appendStr = "MCAD_change";
                    appendStr += revNo.ToString();
                    msgType = MessageTypes.Change;
                }
            }
            appendStr += extName;
            // The stored path's directory replaces folderName only when that directory exists and
            // the path is an EDMD file. A malformed path throws inside the try and leaves
            // folderName unchanged, but pathToRev may still hold the directory.
            if (rev.ECADFilePath != "") //if the rev has a location AKA specified in database use that location
            {
                try
                {
                    pathToRev = System.IO.Path.GetDirectoryName(rev.ECADFilePath);
                    if (System.IO.Directory.Exists(pathToRev))
                    {
                        if (IsEDMDFile(rev.ECADFilePath))
                        {
                            folderName = pathToRev;
                        }
                    }
                }
                catch { }
            }
            else //its an attempt to save new idx for current board scenario
            {
                if (boardFolderNameSrc != "")
                {
                    folderName = boardFolderNameSrc;
                    pathToRev = boardFolderNameSrc;
                }
            }
            if (boardName == "")
            {
                boardName = rev.objECAD.Boards[0].Name;
            }
            // The board subfolder is added only when folderName is not already the revision's own
            // directory. For example, "out" with no stored paths becomes "out" + separator + board
            // name, while a folder taken from revision 0's path is used as it is.
            if (folderName != pathToRev)
            {
                folderName = EDMDMain.BuildFolder(folderName, boardName, true);
            }
            boardFolderName = folderName;
            return ExistsOnDisk(folderName, appendStr, rev, revNo == 0);
        }

        /// <summary>
        /// Gives the transactions of this revision a prefix equal to its file name, so that once
        /// several revisions share one appended file, HasChangesWithPrefix and GetSplitChanges can
        /// tell them apart. It acts only in append mode without IDZ and only when the process
        /// instruction's runtime type is exactly EDMDProcessInstructionSendChanges.
        /// </summary>
        private void SetTransactionIdPrefixes(string prefix)
        {
            if (AppendEDMDFiles() && !SaveAsIDZ())
            {
                if (this.dataset.ProcessInstruction != null)
                {
                    if (this.dataset.ProcessInstruction.GetType() == typeof(EDMDProcessInstructionSendChanges))
                    {
                        ((EDMDProcessInstructionSendChanges)dataset.ProcessInstruction).SetTransactionPrefix(prefix);
                    }
                }
            }
        }

        /// <summary>
        /// Builds an EDMDMain for each revision whose file is missing, without writing anything.
        /// The out array and the returned revisions are filled in the same order, so index i of one
        /// matches index i of the other. Each built revision's ECADFilePath, and in IDZ mode its
        /// library path, is set to the planned file.
        /// </summary>
        static public clsRevision[] GetRevisionsToBeSaved(string folderName, string extName, clsECADRevisions objRevs, EDMDBase.UnitsEnum units,
            EDMDBase.AngularUnitsEnum angUnits, Namespaces.EDMDSchemaVersion version, string decimalDelimiter, bool rotateBottomComponents, out EDMDMain []EDMDRevs)
        {
            clsRevision[] revisions = null;
            EDMDMain idx;
            string appendStr = "";
            string boardFolderName;
            string boardName;
            long lastID = 0;
            int currBoardInstances = 0;
            string msgType = "";
            EDMDRevs = null;
            boardName = objRevs.BoardName;
            // In append mode without IDZ, the existing board files are loaded first. LoadAll's
            // split step can then fill the singular change and response objects that ExistsOnDisk
            // and the instance Save read; the returned array itself is discarded.
            if (AppendEDMDFiles() && !SaveAsIDZ())
            {
                bool hasBaseline = false;
                clsImportError[] errors = null;
                if (!EDMDMain.IsEDMDFile(objRevs.Revisions[0].ECADFilePath))
                {
                    // With no EDMD path on revision 0, the baseline is looked for under
                    // folderName, then the board name, then MCAD_Baseline.idx. LoadAll then scans
                    // that directory.
                    LoadAll(folderName + Path.DirectorySeparatorChar + boardName + Path.DirectorySeparatorChar + "MCAD_Baseline.idx", null, null, decimalDelimiter, ref hasBaseline, ref errors);
                }
                else if(objRevs.nRevisions > 0)
                {
                    LoadAll(objRevs.Revisions[0].ECADFilePath, null, null, decimalDelimiter, ref hasBaseline, ref errors);
                }
            }
            if (extName == "")
            {
                extName = ".idx";
            }

            if (!extName.StartsWith("."))
            {
                extName = "." + extName;
            }
            for (int i = 0; i < objRevs.Revisions.Length; i++)
            {
                if (RevisionExistsOnDisk(folderName, extName, boardName, objRevs, i, out appendStr, out msgType, out boardFolderName) == false)
                {
                    {
                        // An unset ID (0) is derived from the previous revision built in this
                        // loop: its ID plus its instance count. For example, ID 100 with 25
                        // instances gives 125. The first revision built keeps 0, because both
                        // counters start at 0, and revisions skipped as existing do not update
                        // them.
                        if (objRevs.Revisions[i].RevisionID == 0)
                        {
                            objRevs.Revisions[i].RevisionID = (lastID + currBoardInstances);
                        }
                        // Only a change takes over ids from earlier revisions.
                        if (msgType == MessageTypes.Change) // mark ids from prev instance only for change(4.0.291)
                        {
                            objRevs.SetIdsFromPreviousRevisions(objRevs.Revisions[i]);
                        }
                        string scope = EDMDMain.MessageTypes.GetSystemScopeFromMessageType(msgType);
                        // When revision 0 is owned by the ECAD side, the scope is MCADSYSTEM even
                        // for a response.
                        if (objRevs.Revisions[0].Owner == clsRevision.RevisionOwner.ECAD)
                        {
                            scope = "MCADSYSTEM";
                        }
                        // In this mode, a project-owned board's revision takes the change system
                        // of revision 0, and FromUDT also receives the message type.
                        if (clsOptions.Instance.UseNewIDX3Project)
                        {
                            if (objRevs.Revisions[0].Owner == clsRevision.RevisionOwner.Project)
                            {
                                objRevs.Revisions[i].EDMDChangeSystem = objRevs.Revisions[0].EDMDChangeSystem;
                            }
                            idx = EDMDMain.FromUDT(boardName, objRevs, i, units, angUnits, scope, version, decimalDelimiter, rotateBottomComponents, msgType);
                        }
                        else
                        {
                            idx = EDMDMain.FromUDT(boardName, objRevs, i, units, angUnits, scope, version, decimalDelimiter, rotateBottomComponents);
                        }
                        currBoardInstances = idx.dataset.Body.GetInstanceCount();
                        lastID = objRevs.Revisions[i].RevisionID;
                        idx.MessageType = msgType;
                        // The planned path is the folder from RevisionExistsOnDisk followed by the
                        // computed name, for example "out", separator, "Board", separator,
                        // "MCAD_change2.idx".
                        idx.fileName = boardFolderName + Path.DirectorySeparatorChar + appendStr;
                        idx.SetTransactionIdPrefixes(appendStr);
                        // With IDZ, the archive is taken from revision 0 when that is already an
                        // .idz and appending is on. Otherwise it is derived from the file name by
                        // GetFilenameFromOptions. It is recorded on the revision either way, so
                        // later existence checks look in the same archive.
                        if (SaveAsIDZ())
                        {
                            if (IsIDZFile(objRevs.Revisions[0].ECADLibraryFilePath) && EDMDMain.AppendEDMDFiles())
                            {
                                idx.idzFileName = objRevs.Revisions[0].ECADLibraryFilePath;
                                objRevs.Revisions[i].ECADLibraryFilePath = objRevs.Revisions[0].ECADLibraryFilePath;
                            }
                            else
                            {
                                idx.idzFileName = GetFilenameFromOptions(idx.fileName);
                                objRevs.Revisions[i].ECADLibraryFilePath = idx.idzFileName;
                            }
                        }
                        objRevs.Revisions[i].ECADFilePath = idx.fileName;
                        EDMD.Common.AddItem<EDMDMain>(ref EDMDRevs, idx, "", false);
                        EDMD.Common.AddItem<clsRevision>(ref revisions, objRevs.Revisions[i], "", false);
                    }
                }
            }
            return revisions;
        }

        /// <summary>
        /// Case-insensitive test for the ".idz" suffix; it does not check that the file exists.
        /// </summary>
        static public bool IsIDZFile(string fileName)
        {
            if (fileName == "") return false;
            return fileName.ToUpper().EndsWith(".IDZ");
        }

        /// <summary>
        /// Writes each revision whose file does not exist yet. Unlike GetRevisionsToBeSaved, the
        /// folder is folderName plus the board subfolder, created on the first pass, and paths
        /// stored on the revisions do not change it. After the first failed write, the remaining
        /// revisions are still converted and assigned IDs but not written, and false is returned.
        /// </summary>
        static public bool Save(string folderName, string extName, clsECADRevisions objRevs, EDMDBase.UnitsEnum units,
            EDMDBase.AngularUnitsEnum angUnits, Namespaces.EDMDSchemaVersion version, string decimalDelimiter, bool rotateBottomComponents, bool ignoreOptions, out string outFolderName)
        {
            EDMDMain idx;
            bool success = true;
            string appendStr = "";
            long lastID = 0;
            int currBoardInstances = 0;
            string boardName = "";
            string msgType = "";

            if (extName == "")
            {
                extName = ".idx";
            }

            if (!extName.StartsWith("."))
            {
                extName = "." + extName;
            }
            // Same naming rule as RevisionExistsOnDisk: index 0 is the baseline, project-owned
            // revisions are responses and the rest are changes, each numbered by its index.
            for (int i = 0; i < objRevs.Revisions.Length; i++)
            {
                if (i == 0)
                {
                    appendStr = "MCAD_baseline";
                    msgType = "New";
                }
                else
                {
                    if (objRevs.Revisions[i].Owner == clsRevision.RevisionOwner.Project)
                    {
                        appendStr = "MCAD_response" + i.ToString();
                        msgType = MessageTypes.Response;
                    }
                    else
                    {
                        appendStr = "MCAD_change" + i.ToString();
                        msgType = MessageTypes.Change;
                    }
                }
                appendStr += extName;
                // The board name and folder are resolved once, on the first revision. The name
                // comes from the revisions object, or else from the first board of that revision's
                // ECAD data.
                if (boardName == "")
                {
                    boardName = objRevs.BoardName;
                    if (boardName == "")
                    {
                        boardName = objRevs.Revisions[i].objECAD.Boards[0].Name;
                    }
                    folderName = EDMDMain.BuildFolder(folderName, boardName, true);
                }
                // Revisions whose file already exists are skipped entirely, so they do not update
                // lastID or the instance count used for later IDs.
                if (ExistsOnDisk(folderName, appendStr, objRevs.Revisions[i], (i == 0)) == false)
                {
                    {
                        if (objRevs.Revisions[i].RevisionID == 0)
                        {
                            objRevs.Revisions[i].RevisionID = (lastID + currBoardInstances);
                        }
                        if (msgType == MessageTypes.Change) // mark ids from prev instance only for change(4.0.291)
                        {
                            objRevs.SetIdsFromPreviousRevisions(objRevs.Revisions[i]);
                        }
                        idx = EDMDMain.FromUDT(boardName, objRevs, i, units, angUnits, EDMDMain.MessageTypes.GetSystemScopeFromMessageType(msgType), version, decimalDelimiter, rotateBottomComponents);
                        currBoardInstances = idx.dataset.Body.GetInstanceCount();
                        lastID = objRevs.Revisions[i].RevisionID;
                        idx.MessageType = msgType;
                        // Only index 0 is written as a baseline. The database message is requested
                        // for every write.
                        if (success)
                        {
                            success = idx.Save(folderName + Path.DirectorySeparatorChar + appendStr, (i == 0), true, version, decimalDelimiter, ignoreOptions);
                        }
                    }
                }
            }
            outFolderName = folderName;
            // The source format follows the export option: 0 gives ffEDMEDMD3, 1 gives
            // ffEDMEDMD3N, 2 gives ffEDMEDMD3X, and any other value gives ffEDMEDMD3N. It is set
            // whether or not anything was written.
            switch (clsOptions.Instance.EDMDExportVersion)
            {
                case 0:
                    objRevs.SourceFormat = clsECADRevisions.eSourceFormat.ffEDMEDMD3;
                    break;
                case 1:
                    objRevs.SourceFormat = clsECADRevisions.eSourceFormat.ffEDMEDMD3N;
                    break;
                case 2:
                    objRevs.SourceFormat = clsECADRevisions.eSourceFormat.ffEDMEDMD3X;
                    break;
                default:
                    objRevs.SourceFormat = clsECADRevisions.eSourceFormat.ffEDMEDMD3N;
                    break;
            }
            return success;
        }

        static public string GetFileExtensionFromOptions()
        {
            return (SaveAsIDZ() == false) ? ".idx" : ".idz";
        }

        /// <summary>
        /// Maps a per-revision file name onto the file the options store it in. IDZ without
        /// appending gives the same name with ".idz". IDZ with appending uses one archive named
        /// after the containing folder, for example "Board" + separator + "MCAD_change2.idx"
        /// becomes "Board" + separator + "Board.idz". IDX without appending returns the name
        /// unchanged.
        /// </summary>
        static public string GetFilenameFromOptions(string fileName)
        {
            if (GetFileExtensionFromOptions() == ".idz" )
            {
                //IDZ format
                if (!AppendEDMDFiles())
                {
                    return (Path.GetDirectoryName(fileName) + Path.DirectorySeparatorChar + Path.GetFileNameWithoutExtension(fileName) + ".idz");
                }
                else
                {
                    return (Path.GetDirectoryName(fileName) + Path.DirectorySeparatorChar + Path.GetFileName(Path.GetDirectoryName(fileName)) + ".idz");
                }
            }
            else
            {
                //IDX format
                if (!AppendEDMDFiles())
                {
                    return (fileName);
                }
                // With appending, MCAD_response… names map to the folder's MCAD_response.idx and
                // MCAD_change… names to MCAD_change.idx, comparing without case. Baselines and
                // other names are returned unchanged.
                if (Path.GetFileName(fileName).ToUpper().StartsWith("MCAD_"))
                {
                    if (Path.GetFileName(fileName).ToUpper().StartsWith("MCAD_RESPONSE"))
                    {
                        return (Path.GetDirectoryName(fileName) + Path.DirectorySeparatorChar + "MCAD_response.idx");
                    }
                    else if(Path.GetFileName(fileName).ToUpper().StartsWith("MCAD_CHANGE"))
                    {
                        return (Path.GetDirectoryName(fileName) + Path.DirectorySeparatorChar + "MCAD_change.idx");
                    }
                }
                return (fileName);
            }
        }

        /// <summary>
        /// Appending needs the change-files option set to 1 and an export version other than 0.
        /// </summary>
        static public bool AppendEDMDFiles()
        {
            return (clsOptions.Instance.EDMDChangeFiles == 1 && clsOptions.Instance.EDMDExportVersion != 0);
        }

        /// <summary>
        /// IDZ output needs the file-format option set to IDZ and no board already detected as IDX
        /// through HasIDXFile.
        /// </summary>
        static public bool SaveAsIDZ()
        {
            return (clsOptions.Instance.EDMDFileFormat == (int)FileFormatOption.eIDZ && !HasIDXFile);
        }

        /// <summary>
        /// Loads an EDMD file, sets the MCAD or ECAD native file location in its body, and saves it
        /// back over the same path. It is saved as a baseline when it has no changes, with the
        /// static Version, without a database message and ignoring options. Missing or non-EDMD
        /// files are left alone, and load errors are kept only in a local list.
        /// </summary>
        static public void SetExternalLocation(string fileName, string extFilename, bool isMCAD, string decimalDelimiter)
        {
            EDMDMain edmdFile = null;
            clsImportError[] errors = null;
            if (fileName != "")
            {
                if (System.IO.File.Exists(fileName) && EDMDMain.IsEDMDFile(fileName))
                {
                    edmdFile = Load(fileName, decimalDelimiter, ref errors, null);
                    if (edmdFile != null)
                    {
                        if (edmdFile.dataset != null)
                        {
                            if (edmdFile.dataset.Body != null)
                            {
                                edmdFile.dataset.Body.SetFileLocation(extFilename, isMCAD);
                                edmdFile.Save(fileName, edmdFile.changes == null, false, EDMDMain.Version, decimalDelimiter, true);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Rewrites the file line by line through a temporary TempIDX.txt in the same folder,
        /// replacing the whole second line that contains external:Location. The first one found is
        /// kept; only the second is replaced, and only once. Empty lines are dropped from the
        /// output. A path without a separator does nothing.
        /// </summary>
        static public void SetExternalLocation2(string fileName, string extFilename, bool isMCAD, string decimalDelimiter)
        {
            int index = fileName.LastIndexOf(Path.DirectorySeparatorChar);
            if (-1 != index)
            {
                // The temporary file is created in the same folder as the target, so it replaces
                // any TempIDX.txt already there and is deleted once the text has been put back.
                string fname = fileName.Substring(0, index) + Path.DirectorySeparatorChar + "TempIDX.txt";
                // An archive (.idz) is rewritten in its first .idx entry, which keeps its time.
                string entryName; DateTime entryTime;
                System.IO.StreamReader sr = EDMD.EDMDMain.OpenIdxText(fileName, out entryName, out entryTime);
                System.IO.StreamWriter sw = File.CreateText(fname);
                string rLine = sr.ReadLine();
                if (null != rLine)
                {
                    bool bChecker = false;
                    bool bFirstSearchResult = true;
                    do
                    {
                        // Empty lines are neither checked nor written.
                        if (0 < rLine.Length)
                        {
                            if (!bChecker && rLine.Contains("external:Location"))
                            {
                                if (bFirstSearchResult)
                                {
                                    bFirstSearchResult = false;
                                }
                                else
                                {
                                    // The replacement line carries no indentation and discards
                                    // anything else the original line held besides the tag.
                                    rLine = "<external:Location>" + extFilename + "</external:Location>";
                                    bChecker = true;
                                }
                            }
                            sw.WriteLine(rLine);
                        }
                        rLine = sr.ReadLine();
                    }
                    while (null != rLine);
                }
                sr.Close();
                sw.Close();
                // The temporary text is put back into the target (or into the archive entry, with
                // its time) before it is deleted, so the delete must stay after this call.
                EDMD.EDMDMain.PutBackIdxText(fname, fileName, entryName, entryTime);
                System.IO.File.Delete(fname);
            }
        }

        /// <summary>
        /// Replaces the thread's culture with a new culture built from the current one's LCID. With
        /// a delimiter, its decimal separator becomes that delimiter and its number, currency and
        /// percent group separators become a space; for example, "," makes 1.5 format and parse as
        /// "1,5". An empty value just installs the fresh culture, which is how callers reset after
        /// parsing or writing. Number parsing and formatting everywhere on this thread follows it.
        /// </summary>
        static private void SetDecimalDelimiter(string decimalDelimiter)
        {
            CultureInfo customCulture = new CultureInfo(System.Threading.Thread.CurrentThread.CurrentCulture.LCID);
            if (!string.IsNullOrEmpty(decimalDelimiter))
            {
                customCulture.NumberFormat.NumberDecimalSeparator = decimalDelimiter;
                customCulture.NumberFormat.NumberGroupSeparator = " ";
                customCulture.NumberFormat.CurrencyGroupSeparator = " ";
                customCulture.NumberFormat.PercentGroupSeparator = " ";
            }

            System.Threading.Thread.CurrentThread.CurrentCulture = customCulture;
        }

        /// <summary>
        /// "." gives ","; anything else, including "," or an empty string, gives ".". ToUDTAll uses
        /// it to retry a file after a FormatException.
        /// </summary>
        static private string GetOtherDelimiter(string decimalDelimiter)
        {
            if (decimalDelimiter == ".")
            {
                return ",";
            }
            return ".";
        }
        /// <summary>
        /// Builds an EDMDMain for one revision: RevNo -1 takes objRevs.latest, any other value
        /// indexes Revisions. It sets the static schema number, Version and rotateBottomComponents,
        /// and applies the decimal delimiter only while converting. When the dataset conversion did
        /// not fill changes and RevNo is above 0, the changes are derived from the dataset.
        /// </summary>
        static public EDMDMain FromUDT(string boardName, clsECADRevisions objRevs, int RevNo, EDMDBase.UnitsEnum units,
            EDMDBase.AngularUnitsEnum angUnits, string scope, Namespaces.EDMDSchemaVersion version, string decimalDelimiter, bool rotateBottomComponents, string msgType = "")
        {
            EDMD3X.Namespaces.SchemaNo = version;
            EDMDMain idx = new EDMDMain();
            EDMDMain.Version = version;
            long datasetsn = 0;
            clsRevision rev = null;
            if (RevNo == -1)
            {
                rev = objRevs.latest;
            }
            else
            {
                rev = objRevs.Revisions[RevNo];
            }
            EDMDMain.rotateBottomComponents = rotateBottomComponents;
            SetDecimalDelimiter(decimalDelimiter);
            // The baseline flag is true for RevNo 0 and for -1 (latest) and false for any later
            // revision.
            idx.dataset = EDMDDataSet.FromUDT(boardName, rev, ((int)RevNo > 0) ? false : true, units, angUnits, version, scope, ref idx.id, ref idx.changes,msgType);
            if (idx.dataset.Body != null)
            {
                //Split composite curves.
                if (clsOptions.Instance.UseNewIDX3Project && idx.dataset.Body.CurveSet2d5 != null)
                {
                    for (int i = 0; i < idx.dataset.Body.CurveSet2d5.Length; i++)
                    {
                        // In the new project mode, a curve set that does not hold exactly one
                        // element, zero included, is rewritten to refer to one composite curve
                        // listing all its former elements. For example, [c1, c2, c3] becomes a
                        // composite with Curve [c1, c2, c3], and the set then holds only the
                        // composite's id.
                        if (1 != idx.dataset.Body.CurveSet2d5[i].DetailedGeometricModelElement.Length)
                        {
                            EDMDCompositeCurve cc = new EDMDCompositeCurve();
                            cc.Curve = new string[idx.dataset.Body.CurveSet2d5[i].DetailedGeometricModelElement.Length];
                            for (int j = 0; j < idx.dataset.Body.CurveSet2d5[i].DetailedGeometricModelElement.Length; j++)
                            {
                                cc.Curve[j] = idx.dataset.Body.CurveSet2d5[i].DetailedGeometricModelElement[j];
                            }
                            EDMD.Common.AddItem<EDMDCompositeCurve>(ref idx.dataset.Body.CompositeCurve5, cc, "COMPOSITECURVE", true);
                            Array.Resize<string>(ref idx.dataset.Body.CurveSet2d5[i].DetailedGeometricModelElement, 1);
                            idx.dataset.Body.CurveSet2d5[i].DetailedGeometricModelElement[0] = cc.id;
                        }
                    }
                }
                // Native file paths are written only when non-empty: the MCAD one with the MCAD
                // flag true, the ECAD one with false.
                if (objRevs.MCADNativeFilePath != "")
                {
                    idx.dataset.Body.SetFileLocation(objRevs.MCADNativeFilePath, true);
                }
                if (objRevs.ECADNativeFilePath != "")
                {
                    idx.dataset.Body.SetFileLocation(objRevs.ECADNativeFilePath, false);
                }
            }
            if (idx.changes == null && RevNo > 0)
            {
                idx.changes = idx.dataset.GetChanges(ref datasetsn);
            }

            // Resets the thread culture, so code running after this method does not keep the
            // custom separators.
            SetDecimalDelimiter("");
            return idx;
        }

        /// <summary>
        /// Sorts the baseline first, then changes and responses by ascending version
        /// </summary>
        /// <param name="revs"></param>
        /// <returns></returns>
        static private EDMDMain[] SortRevs(EDMDMain[] revs)
        {
            EDMDMain[] orderRevs = null;
            int i = 0;
            long lastVer = -1;
            ArrayList added = new ArrayList();
            EDMDMain yongestIdx = null;
            if (revs != null)
            {
                // Each of revs.Length passes picks one not-yet-added entry. A baseline (no
                // changes) is taken as soon as the scan meets it. Otherwise the entry with the
                // lowest GetVersionAsLong wins, and an entry without boardInfo clears the current
                // pick. For example, a baseline B and changes with versions 30 and 10 come out as
                // B, 10, 30.
                while (i < revs.Length)
                {
                    foreach (EDMDMain idx in revs)
                    {
                        if (!added.Contains(idx))
                        {
                            if(idx.changes == null)
                            {
                                yongestIdx = idx;
                                break;
                            }
                            else
                            {
                                if (idx.boardInfo != null)
                                {
                                    if (lastVer == -1)
                                    {
                                        lastVer = idx.boardInfo.GetVersionAsLong();
                                        yongestIdx = idx;
                                    }
                                    else
                                    {
                                        // The comparison is strict, so among entries with equal
                                        // versions the first one scanned is picked.
                                        if (lastVer > idx.boardInfo.GetVersionAsLong())
                                        {
                                            lastVer = idx.boardInfo.GetVersionAsLong();
                                            yongestIdx = idx;
                                        }
                                    }
                                }
                                else
                                {
                                    yongestIdx = null;
                                }
                            }
                        }
                    }
                    if (yongestIdx != null)
                    {
                        added.Add(yongestIdx);
                        EDMD.Common.AddItem<EDMDMain>(ref orderRevs, yongestIdx, "", false);
                    }
                    i++;
                    lastVer = -1;
                }
            }
            return orderRevs;
        }

        /// <summary>
        /// Loads every revision belonging to fileName's board, orders them with SortRevs and
        /// converts each into curRev in that order. If loading reported an Error-severity error,
        /// curRev is returned untouched before any conversion. A missing baseline, or no revisions
        /// together with a null curRev, adds an EDMDImportFailed error. The thread culture is reset
        /// before returning.
        /// </summary>
        static public clsECADRevisions ToUDTAll(string fileName, string decimalDelimiter, ref clsImportError[] errors, EDMDMain EDMDFile, bool rotateBottomComponents, ref clsECADRevisions curRevisions)
        {
            clsECADRevisions curRev = curRevisions;
            bool hasBaseline = false;
            EDMDMain[] revisions = LoadAll(fileName, EDMDFile, curRev, decimalDelimiter, ref hasBaseline, ref errors);
            revisions = SortRevs(revisions);
            int nofErrors = 0;
            EDMDMain.rotateBottomComponents = rotateBottomComponents;
            SetDecimalDelimiter(decimalDelimiter);
            if (errors != null)
            {
                foreach (clsImportError err in errors)
                {
                    if (err.ErrorSeverity == clsImportError.enumSeverity.Error)
                    {
                        return curRev;
                    }
                }
            }
            if (revisions != null)
            {
                foreach (EDMDMain idx in revisions)
                {
                    try
                    {
                        // Converting in sorted order means each change is applied on top of the
                        // revisions before it.
                        idx.ToUDT(idx.fileName, ref curRev, ref errors);
                    }
                    catch (Exception ex)
                    {
                        //Check if delim char is wrong. Restart is nasty but needed
                        if (typeof(FormatException) == ex.GetType())
                        {
                            // A FormatException is taken as a sign that the file uses the other
                            // decimal separator, so the file is converted once more with it. The
                            // finally restores the caller's delimiter whether the retry succeeds
                            // or throws, and a second failure propagates. Any other exception adds
                            // a bad-file error and moves on to the next file.
                            SetDecimalDelimiter(GetOtherDelimiter(decimalDelimiter));
                            try
                            {
                                idx.ToUDT(idx.fileName, ref curRev, ref errors);
                            }
                            finally
                            {
                                SetDecimalDelimiter(decimalDelimiter);
                            }
                        }
                        else
                            EDMD.Common.AddItem<clsImportError>(ref errors, cwUDTDEF.clsImportError.GetBadEDMDFileError(idx.fileName, false), "", false);
                    }
                }
                // LoadAll sets hasBaseline whenever a baseline file was read, even when that
                // baseline already existed in curRev and was not returned, so only folders with no
                // baseline at all get this error.
                if (hasBaseline == false)
                {
                    nofErrors = EDMDBase.GetArrayCount(errors);
                    System.Array.Resize<cwUDTDEF.clsImportError>(ref errors, nofErrors + 1);
                    errors[nofErrors] = new cwUDTDEF.clsImportError(cwUDTDEF.clsImportError.enumCodes.EDMDImportFailed, 1, "", "", cwUDTDEF.clsImportError.enumSeverity.Error);
                    nofErrors++;
                }
            }
            else if (curRev == null)
            {
                // Reached when nothing new was loaded. With existing revisions this is not an
                // error, because every file was already present.
                nofErrors = EDMDBase.GetArrayCount(errors);
                System.Array.Resize<cwUDTDEF.clsImportError>(ref errors, nofErrors + 1);
                errors[nofErrors] = new cwUDTDEF.clsImportError(cwUDTDEF.clsImportError.enumCodes.EDMDImportFailed, 1, "", "", cwUDTDEF.clsImportError.enumSeverity.Error);
                nofErrors++;
            }
            SetDecimalDelimiter("");
            return curRev;
        }

        public clsECADRevisions ToUDT(string fileName, ref clsECADRevisions curVer, ref clsImportError[] errors)
        {
            if (dataset != null)
            {
                clsECADRevisions retVal = dataset.ToUDT(fileName, this.changes, ref curVer, ref errors, this.boardInfo, this.entryTime);
                // The archive path becomes the revision set's library path; it is empty for plain
                // IDX files.
                retVal.ECADLibraryFilePath = this.idzFileName;
                return retVal;
            }
            return null;
        }

        /// <summary>
        /// Deletes from the body the item whose change number matches each given transaction.
        /// </summary>
        private void RemoveItems(EDMDTransaction[] removedChanges)
        {
            if (removedChanges != null)
            {
                foreach (EDMDTransaction t in removedChanges)
                {
                    this.dataset.Body.DeleteItem("", t.GetChangeNumber(), true, true);
                }
            }
        }
        /// <summary>
        /// Does nothing when either the new list or the current changes are null. Otherwise, the
        /// transactions Compare returns are deleted from the body, and then the change list, and
        /// the process instruction's list if there is one, are replaced by the new array. The cast
        /// requires the instruction to be an EDMDProcessInstructionSendChanges.
        /// </summary>
        public void SetChanges(EDMDTransaction[] changes)
        {
            EDMDTransaction[] rChanges = null;
            if (changes == null || this.changes == null)
            {
                return;
            }
            if (this.changes != null)
            {
                rChanges = this.changes.Compare(changes);
                RemoveItems(rChanges);
            }

            this.changes.AbstractChanges = changes;
            if (dataset.ProcessInstruction != null)
            {
                ((EDMDProcessInstructionSendChanges)dataset.ProcessInstruction).Changes = changes;
            }
        }
        /// <summary>
        /// Writes this object as a baseline or as a change message. The decimal delimiter applies
        /// for the duration of the write, and the thread culture is reset afterwards. When asked, a
        /// database message is created from this object before the file is written.
        /// </summary>
        public bool Save(string fileName, bool asBaseline, bool updateDatabase, Namespaces.EDMDSchemaVersion version, string decimalDelimiter, bool ignoreOptions)
        {
            EDMDMain idx = null;
            SendInformation edmdBaseline = null;
            SendChanges edmdChanges = null;
            bool ret = false;
            string iName = "";
            this.fileName = fileName;
            belbeLor.clsDatabase.Message message = null;
            SetDecimalDelimiter(decimalDelimiter);
            // For a baseline, boardInfo is taken from the dataset's board parameters, so the
            // database message describes the board being written.
            if (asBaseline)
            {
                edmdBaseline = new SendInformation();
                edmdBaseline.DataSet = this.dataset;
                boardInfo = edmdBaseline.DataSet.GetBoardParams();
                if (updateDatabase)
                {
                    cwEDMDUDT.Messaging.CreateMessage(this, false, 1, out message);
                }
                ret = edmdBaseline.Save(fileName, version, ignoreOptions);
            }
            else
            {
                edmdChanges = new SendChanges();
                edmdChanges.id = this.id;
                edmdChanges.DataSet = this.dataset;
                edmdChanges.Changes = this.changes;
                // With appending and no IDZ, a change goes into the shared file. It goes to the
                // response file when the body has an accept item and to the change file otherwise.
                // When that file was already loaded into a singular object, this object's changes
                // are copied into its dataset and the whole accumulated file is written to its
                // path.
                if (AppendEDMDFiles() && !SaveAsIDZ())
                {
                    if (edmdChanges.DataSet.Body.HasAcceptItem())
                    {
                        idx = EDMDMain.SingularResponsesObject;
                        iName = "MCAD_response.idx";
                    }
                    else
                    {
                        idx = EDMDMain.SingularChangesObject;
                        iName = "MCAD_change.idx";
                    }
                    if (idx != null)
                    {
                        // Copying into the singular object's dataset means the object keeps the
                        // added changes, so a later Save in the same session appends to the same
                        // contents.
                        this.dataset.CopyChangesTo(ref idx.dataset, false);
                        edmdChanges.DataSet = idx.dataset;
                        edmdChanges.Changes = idx.changes;
                        fileName = idx.fileName;
                    }
                    else
                    {
                        // No file is loaded yet, so this object alone is written to
                        // MCAD_response.idx or MCAD_change.idx in the target folder.
                        fileName = System.IO.Path.GetDirectoryName(fileName) + Path.DirectorySeparatorChar + iName;
                    }
                    this.fileName = fileName;
                }
                // boardInfo is parsed from this.id; the string constructor's layout rules decide
                // prefix, board name and version.
                boardInfo = new EDMDBoardInfo(edmdChanges.id);
                if (updateDatabase)
                {
                    cwEDMDUDT.Messaging.CreateMessage(this, false, 1, out message);
                }
                ret = edmdChanges.Save(fileName, version, ignoreOptions, idzFileName);
            }

            SetDecimalDelimiter("");
            return ret;
        }

        /// <summary>
        /// Orders the files by last write time, oldest first. The baseline file named by the
        /// caller, compared without case, is given time zero so it sorts first. For example,
        /// change2 at time 5, the baseline and change1 at time 3 become baseline, change1, change2.
        /// The array passed in is sorted in place and returned.
        /// </summary>
        static private string[] OrderFilesByDate(string[] files, string baseLineFile)
        {
            if (files != null)
            {
                DateTime[] filesDT = new DateTime[files.Length];
                for (int i = 0; i < files.Length; i++)
                {
                    if (files[i].ToUpper() != baseLineFile.ToUpper())
                    {
                        filesDT[i] = new System.IO.FileInfo(files[i]).LastWriteTime;
                    }
                    else
                    {
                        filesDT[i] = new DateTime(0);
                    }
                }
                // Array.Sort is not stable, so files with identical write times can come out in
                // either order.
                Array.Sort(filesDT, files);
            }
            return files;
        }

        /// <summary>
        /// compares fileName if any with revision filePath or ticks with current EDMDMain item
        /// returns true if there is a match
        /// </summary>
        /// <param name="revs"></param>
        /// <returns></returns>
        private bool ExistsInUDTRevs(clsECADRevisions revs)
        {
            bool match = false;
            if (revs == null)
            {
                return false;
            }
            if (revs.Revisions == null)
            {
                return false;
            }
            foreach (clsRevision rev in revs.Revisions)
            {
                // Anything other than a change is matched by comparing file paths without case,
                // skipping empty ones. A change is matched by comparing the revision ID with the
                // version number in boardInfo.
                if (this.MessageType != EDMDMain.MessageTypes.Change)
                {
                    if (this.fileName != "" && rev.ECADFilePath != "")
                    {
                        match = (this.fileName.ToUpper() == rev.ECADFilePath.ToUpper());
                        if (match)
                        {
                            break;
                        }
                    }
                }
                else
                {
                    if (boardInfo != null)
                    {
                        match = (rev.RevisionID == boardInfo.GetVersionAsLong());
                        if (match)
                        {
                            break;
                        }
                    }
                }
            }
            return match;
        }

        /// <summary>
        /// Loads every .idx entry of an archive. A name not ending in IDZ (ignoring case) is handed
        /// to LoadAll instead, and an archive yielding no streams returns null. Entries are loaded
        /// oldest first. The first one without changes becomes the baseline; later entries without
        /// changes are merged into it when their header says Customized and are dropped otherwise.
        /// Entries already in curRevs are left out, and the rest get missing items from earlier
        /// entries through MergeChanges.
        /// </summary>
        static public EDMDMain[] LoadAllFromZip(string fileName, EDMDMain edmdFile, clsECADRevisions curRevs, string decimalDelimiter, ref bool hasBaseline, ref clsImportError[] errors)
        {
            EDMDMain[] revisions = null;
            EDMDMain revision = null;
            EDMDMain pureBaseline = null;
            DateTime[] stampsIdx = null, stampsIdz = null;
            string folderName = Path.GetDirectoryName(fileName);
            string[] otherIDZFiles = null;
            string[] allFiles = null, idzFiles = null;
            Hashtable archives = new Hashtable();
            if (fileName.ToUpper().EndsWith("IDZ") == false)
            {
                return LoadAll(fileName, edmdFile, curRevs, decimalDelimiter, ref hasBaseline, ref errors);
            }
            else
            {
                System.IO.Stream[] idzStreams = EDMD.Zip.ExtractZipToStreams(fileName, "idx", true, ref stampsIdx, ref allFiles);
                int noExtractedFiles = 0;
                if (idzStreams != null)
                {
                    noExtractedFiles = idzStreams.Length;
                    // An archive holding a single entry is taken as one revision of a board whose
                    // revisions are spread over several archives. Every other .idz in the folder
                    // is then read as well.
                    if (noExtractedFiles == 1)
                    {
                        otherIDZFiles = Directory.GetFiles(folderName, "*.idz");
                        if (otherIDZFiles != null)
                        {
                            foreach (string f in otherIDZFiles)
                            {
                                if (f.ToUpper() != fileName.ToUpper())
                                {
                                    System.IO.Stream[] newIdzFiles = EDMD.Zip.ExtractZipToStreams(f, "idx", true, ref stampsIdz, ref idzFiles);
                                    if (newIdzFiles != null)
                                    {
                                        // Stamps, names and streams are grown and copied together,
                                        // so index i of the three arrays keeps referring to the
                                        // same entry after the sort below.
                                        Array.Resize<DateTime>(ref stampsIdx, noExtractedFiles + newIdzFiles.Length);
                                        Array.Copy(stampsIdz, 0, stampsIdx, noExtractedFiles, newIdzFiles.Length);
                                        Array.Resize<string>(ref allFiles, noExtractedFiles + newIdzFiles.Length);
                                        Array.Copy(idzFiles, 0, allFiles, noExtractedFiles, newIdzFiles.Length);
                                        Array.Resize<System.IO.Stream>(ref idzStreams, noExtractedFiles + newIdzFiles.Length);
                                        Array.Copy(newIdzFiles, 0, idzStreams, noExtractedFiles, newIdzFiles.Length);
                                        stampsIdz = null;
                                        noExtractedFiles += newIdzFiles.Length;
                                        // Records which archive each added stream came from.
                                        // Streams of the opened archive have no entry and fall
                                        // back to fileName at the idzFileName assignment below.
                                        foreach (System.IO.Stream s in newIdzFiles)
                                            archives[s] = f;
                                    }
                                }
                            }
                        }
                    }
                }
                else
                {
                    return null;
                }
                // Both sorts use the same timestamp keys, so streams and names end up in the same
                // order: oldest entry first. A sort puts its keys in order too, so the first sorts
                // a copy of them.
                Array.Sort((DateTime[])stampsIdx.Clone(), idzStreams);
                Array.Sort(stampsIdx, allFiles);
                clsImportError err;
                int i = 0;
                foreach (System.IO.Stream strm in idzStreams)
                {
                    // The entry name from the archive is passed as the file name, so the loaded
                    // object's fileName is that entry name rather than a path on disk.
                    revision = EDMDMain.Load(allFiles[i], decimalDelimiter, ref errors, strm);
                    if (revision == null)
                    {
                        // Any earlier errors are discarded and replaced by one bad-file error
                        // naming the archive. Its flag is true only for the first entry.
                        errors = null;
                        err = cwUDTDEF.clsImportError.GetBadEDMDFileError(fileName,
                           (i == 0) ? (true) : (false));
                        EDMD.Common.AddItem<clsImportError>(ref errors, err, "", false);
                    }
                    else
                    {
                        revision.idzFileName = (string)archives[strm] ?? fileName;
                        revision.entryTime = stampsIdx[i];
                        // hasBaseline is a ref argument, so a caller passing true makes even the
                        // first entry without changes count as an extra one.
                        if (hasBaseline && revision.changes == null)
                        {
                            if(revision.GetEDMDFileType() == EDMDHeader.EDMDFFileType.Customized)
                            {
                                if (pureBaseline != null)
                                {
                                    pureBaseline.dataset.Body.Merge(revision.dataset.Body);
                                }
                            }
                        }
                        else
                        {
                            // The first entry without changes becomes the baseline that later
                            // Customized entries are merged into.
                            if (revision.changes == null)
                            {
                                hasBaseline = true;
                                pureBaseline = revision;
                                string sBaseLine = revision.boardInfo.boardName;
                            }
                            if (!(revision.ExistsInUDTRevs(curRevs)))
                            {
                                EDMD.Common.AddItem<EDMDMain>(ref revisions, revision, "", false);
                            }
                        }
                    }
                    i++;
                }
                // Unlike LoadAll, this path does not split appended change files.
                if (revisions != null)
                {
                    MergeChanges(revisions);
                }
            }
            return revisions;
        }

        /// <summary>
        /// Loads all .idx and then .xml files in fileName's folder, oldest first with fileName
        /// itself first. A name ending in IDZ goes to LoadAllFromZip, and a missing folder returns
        /// null. When the caller passes edmdFile, it is used in place of reading fileName again.
        /// Customized files become no revision; the last one's body is merged into the baseline
        /// after the loop. Files already present in curRevs are left out of the result.
        /// </summary>
        static public EDMDMain[] LoadAll(string fileName, EDMDMain edmdFile, clsECADRevisions curRevs, string decimalDelimiter, ref bool hasBaseline, ref clsImportError[] errors)
        {
            EDMDMain[] revisions = null;
            EDMDMain revision = null;
            EDMDMain pureBaseline = null;
            EDMDDataSetBody customBoardInfo = null;
            int allFilesCount = 0;
            if (fileName.ToUpper().EndsWith("IDZ"))
            {
                return LoadAllFromZip(fileName, edmdFile, curRevs, decimalDelimiter, ref hasBaseline, ref errors);
            }
            string folderName = Path.GetDirectoryName(fileName);
            if (Directory.Exists(folderName) == false)
            {
                return null;
            }
            string[] allFiles = Directory.GetFiles(folderName, "*.idx");
            string[] allXmlFiles = Directory.GetFiles(folderName, "*.xml");
            if (allXmlFiles != null)
            {
                foreach (string x in allXmlFiles)
                {
                    EDMD.Common.AddItem<string>(ref allFiles, x, "", false);
                }
            }
            if (allFiles != null)
            {
                // The sort puts fileName first, which makes it the baseline candidate. It also
                // gives MergeChanges the oldest-first order it relies on.
                allFiles = OrderFilesByDate(allFiles, fileName);
                foreach (string f in allFiles)
                {
                    if (f.ToUpper() == fileName.ToUpper())
                    {
                        if (edmdFile != null)
                        {
                            revision = edmdFile;
                        }
                        else
                        {
                            revision = EDMDMain.Load(f, decimalDelimiter, ref errors, null);
                        }
                    }
                    else
                    {
                        revision = EDMDMain.Load(f, decimalDelimiter, ref errors, null);
                    }

                    // As in LoadAllFromZip, a failed file replaces the whole error list with one
                    // bad-file error, flagged true when it is the first file processed.
                    if (revision == null)
                    {
                        errors = null;
                        clsImportError err = cwUDTDEF.clsImportError.GetBadEDMDFileError(f,
                           (allFilesCount == 0) ? (true) : (false));
                        EDMD.Common.AddItem<clsImportError>(ref errors, err, "", false);
                    }
                    else
                    {
                        if (revision.changes == null)
                        {
                            if (revision.GetEDMDFileType() == EDMDHeader.EDMDFFileType.Customized)
                            {
                                revision.MessageType = MessageTypes.Customized;
                                customBoardInfo = revision.dataset.Body;
                                allFilesCount++;
                                continue;
                            }
                            // A later file without changes overwrites pureBaseline, so the last
                            // such file read is the one that receives the customized body.
                            hasBaseline = true;
                            pureBaseline = revision;
                            string sBaseLine = revision.boardInfo.boardName;
                        }
                        if (!(revision.ExistsInUDTRevs(curRevs)))
                        {
                            EDMD.Common.AddItem<EDMDMain>(ref revisions, revision, "", false);
                        }
                    }
                    allFilesCount++;
                }
            }
            // With both a baseline and customized data, the merged baseline is converted on its
            // own. Its first revision replaces revision 0 of curRevs, and the latest revision's
            // traces, pads, vias, filled areas and layers, with their counts, are taken from it so
            // the customized content appears there too.
            if (pureBaseline != null && customBoardInfo != null)
            {
                pureBaseline.dataset.Body.Merge(customBoardInfo);
                if (curRevs != null)
                {
                    clsECADRevisions errRevs = null;
                    errRevs = pureBaseline.ToUDT(fileName, ref errRevs, ref errors);
                    curRevs.Revisions[0] = errRevs.Revisions[0];
                    curRevs.latest.objECAD.Boards[0].Traces = errRevs.Revisions[0].objECAD.Boards[0].Traces;
                    curRevs.latest.objECAD.Boards[0].nTraces = errRevs.Revisions[0].objECAD.Boards[0].nTraces;
                    curRevs.latest.objECAD.Boards[0].Pads = errRevs.Revisions[0].objECAD.Boards[0].Pads;
                    curRevs.latest.objECAD.Boards[0].nPads = errRevs.Revisions[0].objECAD.Boards[0].nPads;
                    curRevs.latest.objECAD.Boards[0].Vias = errRevs.Revisions[0].objECAD.Boards[0].Vias;
                    curRevs.latest.objECAD.Boards[0].nVias = errRevs.Revisions[0].objECAD.Boards[0].nVias;
                    curRevs.latest.objECAD.Boards[0].FilledAreas = errRevs.Revisions[0].objECAD.Boards[0].FilledAreas;
                    curRevs.latest.objECAD.Boards[0].nFilledAreas = errRevs.Revisions[0].objECAD.Boards[0].nFilledAreas;
                    curRevs.latest.objECAD.Layers = errRevs.Revisions[0].objECAD.Layers;
                    curRevs.latest.objECAD.nLayers = errRevs.Revisions[0].objECAD.nLayers;
                    
                    // The board object was swapped above, so the shape's and board's parent links
                    // are set again. Every extrusion of the board shape gets the first dielectric
                    // layer as both its lower and upper layer.
                    if(curRevs.latest.objECAD.Boards[0].Shape != null)
					{
						curRevs.latest.objECAD.Boards[0].Shape.parentComponent = curRevs.latest.objECAD.Boards[0];
						curRevs.latest.objECAD.Boards[0].parentobjECAD = curRevs.latest.objECAD;
						int iFirstDielLayer = GetFirstDielectricLayer(curRevs.latest.objECAD.Layers);
						foreach (cwUDTDEF.clsExtrusion extr in curRevs.latest.objECAD.Boards[0].Shape.Extrusions)
                        {
							extr.zMinLayer = iFirstDielLayer; extr.zMaxLayer = iFirstDielLayer;
						}
					}
                }
            }
            // Missing items are merged before splitting, so revisions split out of an appended
            // file start from already completed bodies.
            if (revisions != null)
            {
                MergeChanges(revisions);
                revisions = GetSplitChangesFromArray(revisions);
            }
            return revisions;
        }

        /// <summary>
        /// Without appending, or with IDZ, the array is returned as it is. Otherwise the result is
        /// the first baseline, then the revisions split out of the singular change object, then
        /// those of the response object. The other change or response files in the array do not
        /// appear in it, and the result is null if none of the three exists.
        /// </summary>
        static private EDMDMain[] GetSplitChangesFromArray(EDMDMain[] revArray)
        {
            EDMDMain[] splittedRevisions = null;
            EDMDMain[] splittedRevisionsTemp = null;
            if (EDMDMain.AppendEDMDFiles() && !SaveAsIDZ())
            {
                // Also updates the static singular objects, which later saves and existence checks
                // read.
                EDMDMain.GetSingularFileObjects(revArray);
                foreach (EDMDMain rev in revArray)
                {
                    if (rev.changes == null)
                    {
                        EDMD.Common.AddItem<EDMDMain>(ref splittedRevisions, rev, "", false);
                        break;
                    }
                }
                if (EDMDMain.SingularChangesObject != null)
                {
                    splittedRevisionsTemp = EDMDMain.SingularChangesObject.GetSplitRevisions();
                    if (splittedRevisionsTemp != null)
                    {
                        foreach (EDMDMain idx in splittedRevisionsTemp)
                        {
                            EDMD.Common.AddItem<EDMDMain>(ref splittedRevisions, idx, "", false);
                        }
                    }
                }
                if (EDMDMain.SingularResponsesObject != null)
                {
                    splittedRevisionsTemp = EDMDMain.SingularResponsesObject.GetSplitRevisions();
                    if (splittedRevisionsTemp != null)
                    {
                        foreach (EDMDMain idx in splittedRevisionsTemp)
                        {
                            EDMD.Common.AddItem<EDMDMain>(ref splittedRevisions, idx, "", false);
                        }
                    }
                }
            }
            else
            {
                return revArray;
            }
            return splittedRevisions;
        }

        /// <summary>
        /// For every revision after the first, each change whose item is missing from its own body
        /// gets that item copied from the nearest earlier revision that has it. For example, in
        /// [base, c1, c2] an item of c2 held only by base is looked for in c1 first and then copied
        /// from base. Copies into earlier revisions are made first, so later ones can find them
        /// there. The array must be ordered oldest first.
        /// </summary>
        static private void MergeChanges(EDMDMain[] revisions)
        {
            int idx = 0;
            for (int i = 1; i < revisions.Length; i++)
            {
                if (revisions[i].changes != null)
                {
                    foreach (EDMDTransaction t in revisions[i].changes.AbstractChanges)
                    {
                        foreach (EDMDChange c in t.Change)
                        {
                            if (!revisions[i].dataset.Body.ChangeExistsInDataSet(c))
                            {
                                for (idx = i - 1; idx >= 0; idx--)
                                {
                                    if (revisions[idx].dataset.Body.ChangeExistsInDataSet(c))
                                    {
                                        revisions[idx].dataset.Body.CopyCompleteItemTo(c, ref revisions[i].dataset.Body, false);
                                        break;
                                    }
                                }
                            }
                         }
                      }
                   }
            }
        }

        /// <summary>
        /// Returns the index of the first layer whose type is Dielectric, for example 1 for
        /// [Signal, Dielectric]. It returns 0 when there is none or the array is null, which is the
        /// same value as a dielectric at index 0.
        /// </summary>
        static private int GetFirstDielectricLayer(cwUDTDEF.clsLayer []layers)
		{
			int iCount = 0;
			if(layers != null)
			{
				foreach (cwUDTDEF.clsLayer layer in layers)
				{
					if(layer.type == cwUDTDEF.clsLayer.layerType.Dielectric)
					{
						return iCount;
					}
					iCount ++;
				}
			}
			return 0;
		}

        /// <summary>
        /// Reads one file, or the given stream when it is not null, first as a baseline and then as
        /// a change message. It fills the dataset, changes, id, board info and message type:
        /// Baseline, Change, Response when the body holds an accept item, or Customized when the
        /// header says so. An unreadable file adds a bad-file error and returns null. An exception
        /// appends the error to the existing list instead of replacing it.
        /// </summary>
        static public EDMDMain Load(string fileName, string decimalDelimiter, ref clsImportError[] errors, System.IO.Stream inStream)
        {
            EDMDMain edmComb = new EDMDMain();
            EDMDMain ret = null;
            long datasetSN = 0;
            int nofErrors = 0;
            SetDecimalDelimiter(decimalDelimiter);
            try
            {
                edmComb.fileName = fileName;
                SendInformation idxBaseFile = null;
                SendChanges idxChangeFile = null;

                // The static Version is updated by reference to the version of the file that was
                // read.
                if (inStream != null)
                {
                    idxBaseFile = SendInformation.Load(inStream, ref Version);
                }
                else
                {
                    idxBaseFile = SendInformation.Load(fileName, ref Version);
                }
                if (idxBaseFile != null)
                {
                    // A file that parses as baseline information but whose dataset holds changes
                    // is rebuilt as a change message from the same parsed data, without reading it
                    // again.
                    if (idxBaseFile.DataSet.HasChanges())//changes to add to baseline make it change
                    {
                        idxChangeFile = new SendChanges(idxBaseFile);
                        idxBaseFile = null;
                    }
                }
                if (idxBaseFile != null)
                {
                    edmComb.MessageType = MessageTypes.Baseline;

                    edmComb.dataset = idxBaseFile.DataSet;
                    if (edmComb.dataset != null)
                    {
                        // A baseline-shaped file can still yield changes here; it is then typed
                        // Change, or Response if it also holds an accept item.
                        edmComb.changes = edmComb.dataset.GetChanges(ref datasetSN);
                        if (edmComb.dataset.Body != null)
                        {
                            edmComb.boardInfo = edmComb.dataset.GetBoardParams();
                            if (edmComb.changes != null)
                            {
                                edmComb.MessageType = MessageTypes.Change;
                                if (edmComb.dataset.Body.HasAcceptItem())
                                {
                                    edmComb.MessageType = MessageTypes.Response;
                                }
                            }
                        }
                    }
                    ret = edmComb;
                }
                else
                {
                    // The second read, as a change message, happens only when the first one
                    // produced nothing at all.
                    if (idxChangeFile == null)
                    {
                        if (inStream != null)
                        {
                            idxChangeFile = SendChanges.Load(inStream, ref Version);
                        }
                        else
                        {
                            idxChangeFile = SendChanges.Load(fileName, ref Version);
                        }
                    }
                    if (idxChangeFile != null)
                    {
                        //changes
                        edmComb.MessageType = MessageTypes.Change;

                        edmComb.dataset = idxChangeFile.DataSet;
                        edmComb.changes = idxChangeFile.Changes;
                        edmComb.id = idxChangeFile.id;
                        // Board info comes from the message id text, so its prefix, board name and
                        // version follow the string constructor's rules.
                        edmComb.boardInfo = new EDMDBoardInfo(idxChangeFile.id);
                        if (edmComb.dataset != null)
                        {
                            if (edmComb.dataset.Body != null)
                            {
                                if (edmComb.dataset.Body.HasAcceptItem())
                                {
                                    edmComb.MessageType = MessageTypes.Response;
                                }
                            }
                        }
                        ret = edmComb;
                    }
                    else
                    {
                        EDMD.Common.AddItem<clsImportError>(ref errors, cwUDTDEF.clsImportError.GetBadEDMDFileError(fileName, true), "", false);
                    }
                }
                SetDecimalDelimiter("");
            }
            catch
            {
                // Unlike the bad-file paths in LoadAll and LoadAllFromZip, this one appends to the
                // caller's error list instead of replacing it.
                nofErrors = EDMDBase.GetArrayCount(errors);
                System.Array.Resize<cwUDTDEF.clsImportError>(ref errors, nofErrors + 1);
                errors[nofErrors] = cwUDTDEF.clsImportError.GetBadEDMDFileError(fileName,true);
                nofErrors++;
                return null;
            }
            // The header's Customized type overrides the message type set above, so callers can
            // tell such files apart from baselines.
            if(ret != null)
            {
                if(ret.GetEDMDFileType() == EDMDHeader.EDMDFFileType.Customized)
                {
                    ret.MessageType = MessageTypes.Customized;
                }
            }
            return ret;
        }
	}
}
