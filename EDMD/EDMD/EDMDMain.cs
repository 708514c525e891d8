/*
 * Converts a board's revision set (clsECADRevisions) to and from EDMD files. On export, each
 * revision gets a file name (MCAD_baseline, MCAD_responseN or MCAD_changeN), and those
 * ExistsOnDisk already finds are skipped. FromUDT builds one EDMDMain for each remaining revision.
 * Save then writes a baseline through SendInformation and a change or response through
 * SendChanges, while GetRevisionsToBeSaved only builds and names them for its caller. On import,
 * LoadAll and LoadAllFromZip read a folder's .idx and .xml files or the .idx entries of archives
 * in time order, and MergeChanges copies missing items from earlier revisions; ToUDTAll then sorts
 * and converts them back. Much state is static: the options behind AppendEDMDFiles and SaveAsIDZ
 * (which HasIDXFile can switch off), the shared changes and responses objects set while loading
 * and read by ExistsOnDisk and Save in grouped idx mode, and the thread culture that
 * SetDecimalDelimiter changes and resets around loads, saves and conversions.
 */
using System;
using cwUDTDEF;
using cwEDMDUDT;
using System.Collections;

namespace EDMD
{
	/// <summary>
	/// One instance holds one revision: its dataset, its changes (null for a baseline or customized
	/// file), its message type and the files it came from or goes to; the static members drive
	/// whole revision sets.
	/// </summary>
	public class EDMDMain
	{	
		static public int RoundAccuracy = 6;
	    /// <summary>
	    /// Passed by ref to SendInformation.Load and SendChanges.Load and overwritten by FromUDT,
	    /// so it holds whatever the last load or build set; SetExternalLocation saves with it.
	    /// </summary>
	    static public Namespaces.EDMDSchemaVersion Version = Namespaces.EDMDSchemaVersion.v12;
        /// <summary>
        /// Static, so one value holds for every instance; FromUDT and ToUDTAll set it from their
        /// parameter before converting.
        /// </summary>
        static public bool rotateBottomComponents = false;
		
		/// <summary>
		/// Baseline's value is "New", the same literal RevisionExistsOnDisk hands out as msgType,
		/// so comparisons with these constants line up.
		/// </summary>
		public class MessageTypes
		{
			public const string Baseline = "New";
			public const string Change = "Change";
			public const string Response = "Response";
			public const string Customized = "Customized";

			/// <summary>
			/// Only Response maps to ECADSYSTEM; Baseline, Change, Customized, null and any unknown
			/// string fall to MCADSYSTEM.
			/// </summary>
			public static string GetSystemScopeFromMessageType(string msgType)
			{
				switch(msgType)
				{
					case Baseline:
						return "MCADSYSTEM";
					case Change:
						return "MCADSYSTEM";
					case Response:
						return "ECADSYSTEM";
				}
				return "MCADSYSTEM";
			}
		}

        #region EDMDBoardInfo

        /// <summary>
        /// Reads and writes the "prefix::boardName::version" string used as a change file's id,
        /// where the third part is either a time or a plain version string.
        /// </summary>
        public class EDMDBoardInfo
        {
            public string boardName = "";
            public string version = "0";
            public DateTime timestamp = DateTime.MinValue;
            public string prefix = "";
            public int noItems = 0;

            /// <summary>
            /// DateTime.MinValue has zero ticks, so afterwards timestamp.Ticks equals ticks (5
            /// gives 5); zero leaves MinValue, which makes the object fall back to the version
            /// string, and a negative value throws ArgumentOutOfRangeException.
            /// </summary>
            public void SetTimestampFromTicks(Int64 ticks)
            {
                this.timestamp = DateTime.MinValue.AddTicks(ticks);
            }

            /// <summary>
            /// A set timestamp wins; otherwise the version string is parsed, and TryParse leaves 0
            /// for text that is not a whole number, so "12" gives 12 and "A3" gives 0.
            /// </summary>
            public Int64 GetVersionAsLong()
            {
                if (this.timestamp != DateTime.MinValue)
                {
                    return this.timestamp.Ticks;
                }
                else
                {
                    Int64 i = 0;
                    Int64.TryParse(this.version, out i);
                    return i;
                }
            }

            /// <summary>
            /// Prefix is ignored; names compare case-sensitively and versions as numbers, so a
            /// timestamped info and one with a version string match only if the ticks equal the
            /// parsed number.
            /// </summary>
            public bool IsEqualTo(EDMDBoardInfo bi)
            {
                return (bi.boardName == this.boardName && bi.GetVersionAsLong() == this.GetVersionAsLong());
            }

            public EDMDBoardInfo()
            {

            }

            /// <summary>
            /// Null or empty input keeps the defaults. One part sets the name, two set prefix and
            /// name, and three or more also fill the time or version from the third part; parts
            /// beyond it are ignored. "P::B" gives prefix P and board name B.
            /// </summary>
            public EDMDBoardInfo(string sBoardInfo)
            {
                if (sBoardInfo != "" && sBoardInfo != null)
                {
                    string[] items = sBoardInfo.Split(new string[] { "::" }, StringSplitOptions.None);
                    if (items != null)
                    {
                        if (items.Length == 1)
                        {
                            this.boardName = items[0];
                        }
                        else if (items.Length == 2)
                        {
                            this.prefix = items[0];
                            this.boardName = items[1];
                        }
                        else
                        {
                            this.prefix = items[0];
                            this.boardName = items[1];
                            DateTime dt;

                            // en-US is tried first so that the month-first form written by
                            // ToString reads back the same under any current culture; the current
                            // culture is the second try, and the raw text is kept as version only
                            // when both fail.
                            System.Globalization.CultureInfo provider = System.Globalization.CultureInfo.CreateSpecificCulture("en-US");
                            System.Globalization.DateTimeStyles styles = System.Globalization.DateTimeStyles.None;

                            if (DateTime.TryParse(items[2], provider, styles, out dt))
                            {
                                this.timestamp = dt;
                            }
                            else
                            {
                                if (DateTime.TryParse(items[2], out dt))
                                {
                                    this.timestamp = dt;
                                }
                                else
                                {
                                    this.version = items[2];
                                }
                            }
                        }

                    }
                }
            }

            public override string ToString()
            {
                if (this.timestamp != DateTime.MinValue)
                {
                    // The format keeps whole seconds only, so reparsing this string gives a time
                    // without its sub-second ticks, and GetVersionAsLong of the reparsed info can
                    // be lower than the original's.
                    return this.prefix + "::" + this.boardName + "::" + this.timestamp.ToString("MM/dd/yy HH:mm:ss");
                }
                else
                {
                    // A default object formats as "::::0".
                    return this.prefix + "::" + this.boardName + "::" + this.version;
                }
            }
        }

        #endregion

        /// <summary>
        /// Path of the revision's IDX file, or an archive entry's name when read by LoadAllFromZip;
        /// Save overwrites it with the file actually written, which in grouped idx mode is the
        /// shared change or response file.
        /// </summary>
        public string fileName = "";
		/// <summary>
		/// Archive the revision was read from or is saved into; empty for a plain file, and ToUDT
		/// copies it into the result's ECADLibraryFilePath.
		/// </summary>
		public string idzFileName = "";
		/// <summary>The time of the archive's entry the file was read from (LoadAllFromZip), as fileName is not on disk.</summary>
		public DateTime entryTime;

		/// <summary>The file the change is saved in on disk: its archive with the IDZ format chosen, otherwise fileName.</summary>
		public string SavedFileName
		{
			get { return string.IsNullOrEmpty(idzFileName) || !SaveAsIDZ() ? fileName : idzFileName; }
		}
		/// <summary>
		/// Load decides it from the content: Change or Response when changes exist (Response when
		/// the body has an accept item), Customized from the header type, otherwise Baseline.
		/// </summary>
		public string MessageType = MessageTypes.Baseline;
		/// <summary>
		/// For change files, the transaction id string that Save and Load parse into boardInfo.
		/// </summary>
		public string id = "";

		/// <summary>
		/// Null marks a baseline or customized file; SortRevs, LoadAll, MergeChanges and
		/// GetSingularFileObjects all branch on it.
		/// </summary>
		public EDMDChanges changes;
		public EDMDDataSet dataset;

        /// <summary>
        /// Backing fields keep their value even when options change; the getters below hide them
        /// outside grouped idx mode.
        /// </summary>
        private static EDMDMain mSingularChangesObject = null;
        private static EDMDMain mSingularResponsesObject = null;

		public EDMDBoardInfo boardInfo; 

        /// <summary>
        /// Returns null unless grouped idx mode is on (AppendEDMDFiles and not SaveAsIDZ), so
        /// callers need no option check; the setter stores its value in every mode.
        /// </summary>
        public static EDMDMain SingularChangesObject
        {
            get
            {
                if (EDMDMain.AppendEDMDFiles() && !EDMDMain.SaveAsIDZ())
                {
                    return mSingularChangesObject;
                }
                else
                {
                    return null;
                }
            }
            set
            {
                mSingularChangesObject = value;
            }
        }

        /// <summary>
        /// Same gating as SingularChangesObject, for the file holding responses.
        /// </summary>
        public static EDMDMain SingularResponsesObject
        {
            get
            {
                if (EDMDMain.AppendEDMDFiles() && !EDMDMain.SaveAsIDZ())
                {
                    return mSingularResponsesObject;
                }
                else
                {
                    return null;
                }
            }
            set
            {
                mSingularResponsesObject = value;
            }
        }

		/// <summary>
		/// A grouped file holding several transaction-id prefixes is split into one revision per
		/// prefix. The file holds the whole board as its first change left it, then, for each later
		/// change, copies of the items it changed; so each new revision's body is this one's with the
		/// items up to its own change's copies, each part as last copied. With one group or none,
		/// this object is returned unchanged.
		/// </summary>
		public EDMDMain[] GetSplitRevisions()
		{
			EDMDMain[] revisions = null;
			EDMDMain newRev = null;

			// Null when there are no transactions; the loop is then skipped and this object comes
			// back alone.
			EDMDChanges[] changesArr = this.GetSplitChanges();
			if (changesArr != null)
			{
				if (changesArr.Length == 1)
				{
					// A single group returns this very object, not a copy.
					return new EDMDMain[1] {this};
				}
				// Positions in this array are what end and the lookups below measure; copies for
				// later changes sit after the items they replace.
				EDMDItem[] items = this.dataset.Body.Items();
				EDMDTransaction[] txs = this.changes.AbstractChanges;
				// Groups are put in file order by the position of their first transaction in this
				// file's list; a group whose first transaction is not found gets -1 and sorts
				// first.
				Array.Sort(changesArr, (a, b) => Array.IndexOf(txs, a.AbstractChanges[0]) - Array.IndexOf(txs, b.AbstractChanges[0]));
				// Groups are handled last to first; each lowers end to the first item of its own
				// copies, so the group before it sees only earlier items. With ten items and the
				// last group's first copy at index 7, end becomes 7 and the earlier group keeps
				// items 0 to 6.
				int end = items.Length;
				for (int k = changesArr.Length - 1; k >= 0; k--)
				{
					EDMDChanges chg = changesArr[k];
					newRev = new EDMDMain();
					// The "::0" version is replaced right after by a timestamp, so
					// GetVersionAsLong of the new revision returns ticks from the first change's
					// history.
					newRev.boardInfo = new EDMDBoardInfo(this.boardInfo.prefix + "::" + this.boardInfo.boardName + "::0");

                    newRev.boardInfo.SetTimestampFromTicks(chg.AbstractChanges[0].Change[0].GetVersionFromHistory(0));

					newRev.fileName = this.fileName;
					// The id is the board info string, with the timestamp in its month-first
					// format.
					newRev.id = newRev.boardInfo.ToString();
					newRev.MessageType = this.MessageType;
				
					newRev.changes = chg;
					newRev.dataset = new EDMDDataSet();
					newRev.dataset.Body = new EDMDDataSetBody(this.dataset.Body);
					// It shares this body's objects, its items chosen below.
					foreach (System.Reflection.FieldInfo f in typeof(EDMDDataSetBody).GetFields())
						f.SetValue(newRev.dataset.Body, f.GetValue(this.dataset.Body));
					// The new process instruction carries only this group's transactions, with the
					// first transaction's actor; the header object is shared with the source.
					newRev.dataset.ProcessInstruction = new EDMDProcessInstructionSendChanges(chg.AbstractChanges[0].Actor, chg.AbstractChanges);
					newRev.dataset.Header = this.dataset.Header;

					// The items before the next change's copies; of the copies of one placed part, the last.
					Hashtable kept = new Hashtable();
					// Walking backwards from end, an item is kept if it has no object name or its
					// name has not been seen yet, so of several copies of one named part only the
					// last before end survives. With A named x at 2, B named x at 5 and end 6, B
					// is kept and A dropped.
					Hashtable names = new Hashtable();
					for (int i = end - 1; i >= 0; i--)
					{
						EDMDItemInstance ii = items[i].ItemInstance;
						if (ii == null || ii.InstanceName == null || ii.InstanceName.ObjectName == null || !names.ContainsKey(ii.InstanceName.ObjectName))
							kept[items[i]] = true;
						if (ii != null && ii.InstanceName != null && ii.InstanceName.ObjectName != null)
							names[ii.InstanceName.ObjectName] = true;
					}
					// Item5 and Item9 get new filtered arrays in their original order, so the
					// shared body's own arrays are not changed; the table is keyed by the item
					// objects themselves.
					newRev.dataset.Body.Item5 = Array.FindAll(this.dataset.Body.Item5 ?? new EDMDItem[0], it => kept.ContainsKey(it));
					newRev.dataset.Body.Item9 = Array.FindAll(this.dataset.Body.Item9 ?? new EDMDItem[0], it => kept.ContainsKey(it));

					// This change's copies, found as the change writer finds them among the items before
					// the next change's, start where the change before it ends.
					EDMDItem[] before = new EDMDItem[end];
					// A reversed copy of the items before end, so a lookup that returns the first
					// match it meets finds the copy nearest end.
					Array.Copy(items, before, end);
					Array.Reverse(before);
					foreach(EDMDTransaction tx in chg.AbstractChanges)
					{
						foreach(EDMDChange c in tx.Change)
						{
							string refDes = c.GetRefDes();
							string itemId = c.GetItemId();
							EDMDDataSetBody b = this.dataset.Body;
							// A reference designator is looked up first; a change with no item id,
							// or one that deletes an instance, has no item; otherwise the id is
							// tried as item id, then instance name, then identifier number.
							EDMDItem item = !string.IsNullOrEmpty(refDes) ? b.GetItemByRefDes(refDes, before)
								: (string.IsNullOrEmpty(itemId) || c.DeletedInstanceName != null) ? null
								: (b.GetItemById(itemId, before) ?? b.GetItemByInstanceName(itemId, before) ?? b.GetItemByIdentifierNumber(itemId, before));
							// end drops to the lowest position of any item this group refers to;
							// when none is found end stays, and the group before shares the same
							// range.
							if (item != null)
								end = Math.Min(end, Array.IndexOf(items, item));
						}
					}

					// Revisions are added from the last group back to the first.
					Common.AddItem<EDMDMain>(ref revisions, newRev);
				}
			}
			if (revisions == null)
			{
				revisions = new EDMDMain[1] {this};
			}
			return revisions;
		}

		/// <summary>
		/// Splits up the list of transactions to multiple EDMDChanges objects
		/// based on transaction Id prefixes
		/// </summary>
		/// <returns></returns>
		public EDMDChanges[] GetSplitChanges()
		{
			// Hashtable values come out in no defined order, so the returned groups are not in
			// file order (GetSplitRevisions sorts them); transactions keep their order within a
			// group. Null when there are no transactions.
			EDMDChanges[] chgArray = null;
			EDMDChanges curChg = null;

			Hashtable chgTable = new Hashtable();
            string curPrefix = "";

			if (this.changes != null && this.changes.AbstractChanges != null)
			{
				foreach(EDMDTransaction tx in this.changes.AbstractChanges)
				{
                    // Transactions with equal prefixes go into one EDMDChanges, created the first
                    // time its prefix appears.
                    curPrefix = tx.GetIdPrefix();

                    if (chgTable.ContainsKey(curPrefix))
                    {
                        curChg = (EDMDChanges)chgTable[curPrefix];
                    }
                    else
                    {
                        curChg = new EDMDChanges();
                        chgTable.Add(curPrefix, curChg);
                    }

					Common.AddItem<EDMDTransaction>(ref curChg.AbstractChanges, tx);
				}
			}

			if (chgTable.Count > 0)
			{
				foreach(EDMDChanges chg in chgTable.Values)
				{
					Common.AddItem<EDMDChanges>(ref chgArray, chg);
				}
                chgTable.Clear();
			}

			return chgArray;
		}

		/// <summary>
		/// ExistsOnDisk passes a file name with its extension, such as MCAD_change1.idx; because
		/// the extension is included, it does not match an id starting with MCAD_change12.idx. The
		/// comparison is case-sensitive.
		/// </summary>
		public bool HasChangesWithPrefix(string prefix)
		{
			if (this.changes != null && this.changes.AbstractChanges != null)
			{
				foreach (EDMDTransaction tx in this.changes.AbstractChanges)
				{
					if (tx.id.StartsWith(prefix))
					{
						return true;
					}
				}
			}
			
			return false;
		}

        /// <summary>
        /// In grouped idx mode, the last revision containing changes is kept as the shared object.
        /// Revisions with an accept item become the shared responses object; all others become the
        /// shared changes object, where the program's own change file (MCAD_...) wins over a later
        /// change file of the ECAD side.
        /// </summary>
        public static void GetSingularFileObjects(EDMDMain[] idxFiles)
        {
            // Both are cleared first, so outside grouped idx mode, or with null input, both stay
            // null.
            SingularChangesObject = null;
            SingularResponsesObject = null;

            if (AppendEDMDFiles() && !SaveAsIDZ() && (idxFiles != null))
			{
                foreach (EDMDMain rev in idxFiles)
                {
                    // Baselines (no changes) are skipped; a later response revision replaces an
                    // earlier one.
                    if (rev.changes != null)
                    {
                        if (rev.dataset.Body.HasAcceptItem())
                        {
                            SingularResponsesObject = rev;
                        }
                        else if (SingularChangesObject == null || !System.IO.Path.GetFileName(SingularChangesObject.fileName).ToUpper().StartsWith("MCAD_"))
                        {
                            SingularChangesObject = rev;
                        }
                    }
                }
			}
		}

        /// <summary>
        /// NotSpecified when there is no dataset or header.
        /// </summary>
        public EDMDHeader.EDMDFFileType GetEDMDFileType()
        {
            if (this.dataset != null && this.dataset.Header != null)
            {
                return this.dataset.Header.GetEDMDFileType();
            }
            return EDMDHeader.EDMDFFileType.NotSpecified;
        }

		/// <summary>
		/// Returns folder plus the board name stripped of characters invalid in file names,
		/// creating it when asked; an empty board name returns folder unchanged. A folder ending in
		/// a separator and the name "A/B" give that folder plus "AB" with one separator.
		/// </summary>
		private static string BuildFolder(string folder, string boardName, bool create)
		{
			string FolderName   = boardName;
			string FullFolderName = "";
			if (FolderName =="")
			{
				FullFolderName = folder;
			}
			else 
			{
				if (FolderName.IndexOfAny(System.IO.Path.GetInvalidFileNameChars()) >=0)
				{
					foreach (char ch in System.IO.Path.GetInvalidFileNameChars())
						FolderName = FolderName.Replace(ch.ToString(),"");
				}
			}
			if (FullFolderName == "")
				FullFolderName = folder.TrimEnd(new char[]{System.IO.Path.DirectorySeparatorChar}) + System.IO.Path.DirectorySeparatorChar + FolderName;
			if( create && !System.IO.Directory.Exists( FullFolderName ) )
				System.IO.Directory.CreateDirectory( FullFolderName );
			return FullFolderName;
		}

		private static bool IsComplete(clsRevision rev)
		{
			// True only for an MCAD-owned revision whose status is anything but INPROCESS.
			if (rev.GetRevisionStatus() != clsRevision.RevisionStatus.INPROCESS && rev.Owner == clsRevision.RevisionOwner.MCAD) 
				return true;
			else
				return false;
		}

		/// <summary>
		/// Case-insensitive extension test: "board.IDZ" passes, while "board" and "" fail.
		/// </summary>
		public static bool IsEDMDFile(string fileName)
		{
			if (fileName == "" )
				return false;

			string fileExt = System.IO.Path.GetExtension(fileName);
			if (fileExt == "")
				return false;
			else
				return ( fileExt.ToUpper() == ".XML" || fileExt.ToUpper() == ".IDX" || fileExt.ToUpper() == ".IDZ");
		}

		/// <summary>
		/// In grouped idx mode, change and response revisions exist when the shared object holds
		/// transactions with that file-name prefix (a response may also be in the changes object, where
		/// Save puts one without an accept item); the baseline and a change with a file of its own
		/// (one received from the ECAD side) fall through to the file checks below.
		/// </summary>
		private static bool ExistsOnDisk(string folderName, string MCADfilename, clsRevision rev, bool isBaseline)
		{
            string revPath = "";
            // Only an EDMD file path of the revision counts as its own file; any other path is
            // treated as none.
            if (IsEDMDFile(rev.ECADFilePath))
            {
                revPath = rev.ECADFilePath;
            }

            // In grouped idx mode, responses and changes without a file of their own are answered
            // from the shared objects, so their separate MCAD_ files are never looked for on disk.
            if (AppendEDMDFiles() && !SaveAsIDZ())
            {
                if (MCADfilename.ToUpper().Contains("RESPONSE"))
                {
                    return (SingularResponsesObject != null && SingularResponsesObject.HasChangesWithPrefix(MCADfilename))
                        || (SingularChangesObject != null && SingularChangesObject.HasChangesWithPrefix(MCADfilename));
                } 
                else if (!MCADfilename.ToUpper().Contains("BASELINE") && revPath == "")
                {
                    return (SingularChangesObject != null && SingularChangesObject.HasChangesWithPrefix(MCADfilename));
                }
            }

			// A response file is the revision's own only under its name: a new change carries the path of the one before.
			if (revPath != "" && revPath.ToUpper().Contains("RESPONSE") && System.IO.Path.GetFileNameWithoutExtension(revPath).Equals(System.IO.Path.GetFileNameWithoutExtension(MCADfilename), StringComparison.OrdinalIgnoreCase))
			{
				return CheckFileExists(revPath, rev.ECADLibraryFilePath);
			}
			// An MCAD baseline with its own file checks that file; other MCAD revisions check the
			// generated name in folderName. Revisions of the ECAD side check their own file when
			// they have one, otherwise the generated name, such as folder\MCAD_change3.idx.
			if (rev.Owner == clsRevision.RevisionOwner.MCAD)
			{
				if (isBaseline && revPath != "")
				{
                    return CheckFileExists(revPath, rev.ECADLibraryFilePath);
				}
				else
				{
                    return CheckFileExists(folderName + System.IO.Path.DirectorySeparatorChar + MCADfilename, rev.ECADLibraryFilePath);
				}
			}
			else
			{
				if (revPath == "")
				{
                    return CheckFileExists(folderName + System.IO.Path.DirectorySeparatorChar + MCADfilename, rev.ECADLibraryFilePath);
				}
                else
                {
                    return CheckFileExists(revPath, rev.ECADLibraryFilePath);
                }
			}
		}

        /// <summary>
        /// Which file counts depends on the options. With zips, the entry is searched for inside
        /// the zip (an archive's own name stands for its .idx entry: board.idz holds board.idx),
        /// as a revision may carry the zip of the one before, or the file is on disk as it is (a
        /// plain .idx received). Otherwise the grouped idx file or the plain file is checked on disk.
        /// </summary>
        public static bool CheckFileExists(string fileName, string zipfileName)
        {
            // A missing or non-EDMD archive name is derived from fileName through the options; one
            // passed in is used as given.
            if ((zipfileName == "" || !EDMDMain.IsEDMDFile(zipfileName)))
            {
                zipfileName = EDMDMain.GetFilenameFromOptions(fileName);
            }
            
            if (AppendEDMDFiles())
            {
                if (SaveAsIDZ())
                {
                    // The .idx entry named after fileName is looked for in the archive, or the
                    // file itself on disk.
                    return Zip.FileExistsInZip(zipfileName, System.IO.Path.ChangeExtension(fileName, ".idx")) || System.IO.File.Exists(fileName);
                }
                else
                {
                    // Grouped idx mode checks the shared file: with a derived name,
                    // MCAD_change.idx or MCAD_response.idx in the file's folder.
                    return System.IO.File.Exists(zipfileName);
                }
            }
            else
            {
                if (SaveAsIDZ())
                {
                    return Zip.FileExistsInZip(zipfileName, System.IO.Path.ChangeExtension(fileName, ".idx")) || System.IO.File.Exists(fileName);
                }
                else
                {
                    return System.IO.File.Exists(fileName);
                }
            }
        }
	
		/// <summary>
		/// Revisions are checked in order: the first with WORKFLOW status answers false and the
		/// first missing from disk answers true, whichever comes first. So [on disk, missing,
		/// WORKFLOW] gives true; all present, or null objRevs, gives false.
		/// </summary>
		public static bool PendingSync(string folderName, string extName, clsECADRevisions objRevs)
		{
			string BoardName   = "";
			string appendStr    = "";		//postfix to be appended to the filenames upon their existence
			string msgType      = "";
			string boardFolderName = "";

			if (objRevs != null)
			{
				BoardName = objRevs.BoardName;

				for (int i=0; i < objRevs.Revisions.Length; i++)
				{
					if (objRevs.Revisions[i].GetRevisionStatus() == clsRevision.RevisionStatus.WORKFLOW)
					{
						return false;
					}
					if (!EDMDMain.RevisionExistsOnDisk(folderName, extName, BoardName, objRevs, i, out appendStr, out msgType, out boardFolderName))
					{
						return true;
					}
				}
			}
			return false;
		}

		public static bool RevisionExistsOnDisk(string folderName, string extName, string boardName, clsECADRevisions objRevs, int revNo, out string appendStr, out string msgType, out string boardFolderName) 
		{
            // The baseline revision (index 0) supplies the fallback folder and decides HasIDXFile.
            string addlECADFolderName = objRevs.Revisions[0].ECADFilePath;
            string addlECADFileName = "";
            if (EDMDMain.IsEDMDFile(objRevs.Revisions[0].ECADLibraryFilePath))
            {
                addlECADFileName = objRevs.Revisions[0].ECADLibraryFilePath;
            }
            else
            {
                addlECADFileName = objRevs.Revisions[0].ECADFilePath;
            }

            // A baseline received as .idx or .xml sets HasIDXFile, which makes SaveAsIDZ false for
            // the whole class until the next call, so that board is checked and saved as plain idx
            // even when the options choose IDZ.
            if (EDMDMain.IsEDMDFile(addlECADFileName) && !EDMDMain.IsIDZFile(addlECADFileName))
            {
                EDMDMain.HasIDXFile = true;
            }
            else
            {
                EDMDMain.HasIDXFile = false;
            }

            if (addlECADFolderName != "")
            {
                addlECADFolderName = System.IO.Path.GetDirectoryName(addlECADFolderName);
            }

            string revisionFilePath = "";
			clsRevision rev = objRevs.Revisions[revNo];

			msgType = "";
			appendStr = "";
			boardFolderName = "";

			// "" becomes ".idx" and "idz" becomes ".idz".
			if (extName == "")
				extName = ".idx";
			if (!extName.StartsWith(".")) extName = "." + extName;

			appendStr = "";
			// Index 3 owned by the ECAD side with ".idx" gives "MCAD_change3.idx" and msgType
			// "Change"; index 0 is always the baseline with msgType "New".
			if (revNo == 0)
			{
				appendStr = "MCAD_baseline";
				msgType = "New";
			}
			else
			{
				if (rev.Owner == clsRevision.RevisionOwner.MCAD)
				{
					// An MCAD revision still in process counts as present, so it is neither
					// pending nor saved; appendStr and msgType stay empty.
					if (rev.GetRevisionStatus() == clsRevision.RevisionStatus.INPROCESS)
						return true;

					appendStr = "MCAD_response";
					appendStr += revNo.ToString();
					msgType = "Response";
				}
				else
				{
					appendStr = "MCAD_change";
					appendStr += revNo.ToString();
					msgType = "Change";
				}
			}
			appendStr += extName;

            // A revision's own file's folder is used only if that folder exists and the file is an
            // EDMD file; an exception from a malformed path is ignored and folderName is kept.
            if (rev.ECADFilePath != "")
            {
                try
                {
                    revisionFilePath = System.IO.Path.GetDirectoryName(rev.ECADFilePath);
                    if (System.IO.Directory.Exists(revisionFilePath) && IsEDMDFile(rev.ECADFilePath))
                    {
                        folderName = revisionFilePath;
                    }
	    		}
				catch{}
			}
			else if(addlECADFolderName != "") 
            {
                folderName = addlECADFolderName;
                revisionFilePath = addlECADFolderName;
            }

			// With no board name given, the first board of the revision's ECAD data names the
			// folder.
			if (boardName == "")
				boardName = rev.objECAD.Boards[0].Name;

			// A folder taken from a file keeps folderName equal to revisionFilePath and gets no
			// board subfolder; otherwise, including when the revision's own folder does not exist,
			// the board subfolder is built and created, such as C:\x plus board B giving C:\x\B.
			if( folderName != revisionFilePath )
				folderName = EDMDMain.BuildFolder( folderName, boardName, true );

			boardFolderName = folderName;

			return ExistsOnDisk(folderName, appendStr, rev, (revNo==0));
		}

        /// <summary>
        /// Applies only in grouped idx mode and only when the process instruction's exact type is
        /// EDMDProcessInstructionSendChanges; the prefix is the revision's file name, which
        /// HasChangesWithPrefix later matches.
        /// </summary>
        private void SetTransactionIdPrefixes(string prefix)
        {
            if (EDMDMain.AppendEDMDFiles() && !EDMDMain.SaveAsIDZ())
            {
                if (this.dataset.ProcessInstruction != null)
                {
                    if (this.dataset.ProcessInstruction.GetType() == typeof(EDMDProcessInstructionSendChanges))
                    {
                        ((EDMDProcessInstructionSendChanges)this.dataset.ProcessInstruction).SetTransactionPrefix(prefix);
                    }
                }
            }
        }

        /// <summary>
        /// Builds, but does not write, every revision not yet present; the returned revisions and
        /// EDMDRevs pair up by index. In grouped idx mode the board's files are loaded first, which
        /// sets the shared objects that ExistsOnDisk then consults.
        /// </summary>
        public static clsRevision[] GetRevisionsToBeSaved(string folderName, string extName, clsECADRevisions objRevs, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits, Namespaces.EDMDSchemaVersion version, string decimalDelimiter, bool rotateBottomComponents, out EDMDMain[] EDMDRevs)
        {
            clsRevision[] revisions = null;
            EDMDMain newRev = null;
            string appendStr    = "";		//postfix to be appended to the filenames upon their existence
            string BoardName    = "";
            string boardFolderName = "";
            long prevVersion = 0;
            int newInstances = 0;
            string msgType      = null;

            EDMDRevs = null;
            BoardName = objRevs.BoardName;

            if (EDMDMain.AppendEDMDFiles() && !EDMDMain.SaveAsIDZ())
            {
                bool hasBaseline = false;
                cwUDTDEF.clsImportError[] errors2 = null;

                if (!EDMDMain.IsEDMDFile(objRevs.Revisions[0].ECADFilePath))
                {
                    // Without an EDMD baseline file the board folder is read; LoadAll scans the
                    // whole folder, so the MCAD_Baseline.idx name matters only for its folder.
                    EDMDMain.LoadAll(folderName + System.IO.Path.DirectorySeparatorChar + BoardName + System.IO.Path.DirectorySeparatorChar + "MCAD_Baseline.idx", null, null, decimalDelimiter, ref hasBaseline, ref errors2);
                }
                else
                {
                    if (objRevs.nRevisions > 0)
                    {
                        EDMDMain.LoadAll(objRevs.Revisions[0].ECADFilePath, null, null, decimalDelimiter, ref hasBaseline, ref errors2);
                    }
                }
            }

            if (extName == "")
                extName = ".idx";

            if (!extName.StartsWith(".")) extName = "." + extName;

            for (int i=0; i <objRevs.Revisions.Length; i++)
            {
                if (!RevisionExistsOnDisk(folderName, extName, BoardName, objRevs, i, out appendStr, out msgType, out boardFolderName))
                {
                    // A zero id becomes the previous built revision's id plus its instance count:
                    // id 100 with 12 instances gives 112. Only revisions built in this call feed
                    // these values, so the first one with id 0 gets 0.
                    if (objRevs.Revisions[i].RevisionID == 0)
                    {
                        objRevs.Revisions[i].RevisionID = prevVersion + newInstances;
                    }

                    // Change revisions take ids from earlier revisions before conversion.
                    if (msgType == EDMDMain.MessageTypes.Change)
                    {
                        objRevs.SetIdsFromPreviousRevisions(objRevs.Revisions[i]);
                    }
                    
                    newRev =  EDMDMain.FromUDT(BoardName, objRevs, i, units, angUnits, EDMDMain.MessageTypes.GetSystemScopeFromMessageType(msgType), version, decimalDelimiter, rotateBottomComponents);
                    newInstances  = newRev.dataset.Body.GetInstanceCount();

                    prevVersion = objRevs.Revisions[i].RevisionID;

                    newRev.MessageType = msgType;
                    // The name is boardFolderName joined with appendStr, such as
                    // ...\Board\MCAD_change2.idx.
                    newRev.fileName    = boardFolderName + System.IO.Path.DirectorySeparatorChar + appendStr;

					newRev.SetTransactionIdPrefixes(appendStr);

					// SaveAsIDZ here reflects HasIDXFile as the last RevisionExistsOnDisk call
					// left it. The baseline's archive is reused in grouped mode; otherwise each
					// revision gets the archive named by the options. The revision's library path
					// is set to match.
					if (EDMDMain.SaveAsIDZ())
					{
						if (EDMDMain.IsIDZFile(objRevs.Revisions[0].ECADLibraryFilePath) && AppendEDMDFiles())
						{
							newRev.idzFileName = objRevs.Revisions[0].ECADLibraryFilePath;
							objRevs.Revisions[i].ECADLibraryFilePath = objRevs.Revisions[0].ECADLibraryFilePath;
						}
						else
						{
							newRev.idzFileName = EDMDMain.GetFilenameFromOptions(newRev.fileName);
							objRevs.Revisions[i].ECADLibraryFilePath = newRev.idzFileName;
						}
					}

                    // The revision set is changed in place to point at the new file.
                    objRevs.Revisions[i].ECADFilePath = newRev.fileName;

                    Common.AddItem<EDMDMain>(ref EDMDRevs, newRev);
                    Common.AddItem<clsRevision>(ref revisions, objRevs.Revisions[i]);
                }
            }

            return revisions;
        }

		public static bool IsIDZFile(string fileName)
		{
			if (fileName == "" )
				return false;
			// Case-insensitive suffix test: "x.IdZ" passes.
			return (fileName.ToUpper().EndsWith(".IDZ"));
		}

		/// <summary>The time of a read file: its time on disk, or else entryTime, of the archive's entry it was read from.</summary>
		public static DateTime FileTime(string fileName, DateTime entryTime)
		{
			return System.IO.File.Exists(fileName) ? new System.IO.FileInfo(fileName).LastWriteTime : entryTime;
		}

		/// <summary>
		/// Opens an IDX file as text; of an archive (.idz), its first .idx entry, whose name and time come
		/// back for PutBackIdxText (entryName null for a plain file, or an .idz that holds no .idx entry).
		/// </summary>
		public static System.IO.StreamReader OpenIdxText(string fileName, out string entryName, out DateTime entryTime)
		{
			entryName = null; entryTime = DateTime.MinValue;
			DateTime[] dates = null; string[] names = null;
			// Plain files, and archives with no .idx entry (null streams), are opened directly
			// from disk.
			System.IO.Stream[] entries = IsIDZFile(fileName) ? Zip.ExtractZipToStreams(fileName, "idx", true, ref dates, ref names) : null;
			if (entries == null)
				return System.IO.File.OpenText(fileName);
			// The first entry's name and time belong to the first stream and are returned so
			// PutBackIdxText can rewrite that same entry.
			entryName = names[0]; entryTime = dates[0];
			return new System.IO.StreamReader(entries[0]);
		}

		/// <summary>
		/// Puts the text of textFile back where OpenIdxText read it: into the archive's entry, which keeps
		/// its time, or over the plain file.
		/// </summary>
		public static void PutBackIdxText(string textFile, string fileName, string entryName, DateTime entryTime)
		{
			// A null entry name means the text came from a plain file, which is overwritten by
			// copying.
			if (entryName == null)
			{
				System.IO.File.Copy(textFile, fileName, true);
				return;
			}
			using (System.IO.Stream s = System.IO.File.OpenRead(textFile))
				Zip.CreateZipFromStream(entryName, fileName, true, s, entryTime);
		}

		/// <summary>
		/// Unlike GetRevisionsToBeSaved, this builds the board folder once from folderName and
		/// writes each missing revision itself; HasIDXFile is not touched here. After the first
		/// failed write, later revisions are still converted and their ids set, but not written,
		/// and false is returned.
		/// </summary>
		public static bool Save(string folderName, string extName, clsECADRevisions objRevs, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits
								, Namespaces.EDMDSchemaVersion version, string decimalDelimiter, bool rotateBottomComponents
                                , bool ignoreOptions, out string outFolderName)
		{
			EDMDMain newRev = null;
			string appendStr    = "";		//postfix to be appended to the filenames upon their existence
			string BoardName    = "";
			bool bAllSucceeded  = true;
			long prevVersion = 0;
			int newInstances = 0;
			string msgType      = null;

            if (extName == "")
                extName = ".idx";

            if (!extName.StartsWith(".")) extName = "." + extName;

            for (int i=0; i <objRevs.Revisions.Length; i++)
            {
                if (i==0)
                {
                    appendStr = "MCAD_baseline";
                    msgType = EDMDMain.MessageTypes.Baseline;
                }
                else
                {
                    if (objRevs.Revisions[i].Owner == clsRevision.RevisionOwner.MCAD)
                    {
                        appendStr = "MCAD_response" + i.ToString();
						msgType = EDMDMain.MessageTypes.Response;
                    }
                    else
                    {
                        appendStr = "MCAD_change" + i.ToString();
						msgType = EDMDMain.MessageTypes.Change;
                    }
                }
                appendStr += extName;

                // Runs on the first revision only: objRevs' board name, or else the first board of
                // that revision, names the one folder used for all.
                if (BoardName =="")
                {
                    BoardName = objRevs.BoardName;
                    if (BoardName == "")
                    {
                        BoardName = objRevs.Revisions[i].objECAD.Boards[0].Name;
                    }
                    folderName = EDMDMain.BuildFolder( folderName, BoardName, true );
                }

                if (!EDMDMain.ExistsOnDisk(folderName, appendStr, objRevs.Revisions[i], i==0))
                {
                    if (objRevs.Revisions[i].RevisionID == 0)
                    {
                        objRevs.Revisions[i].RevisionID = prevVersion + newInstances;
                    }

                    if (msgType == EDMDMain.MessageTypes.Change)
                    {
                        objRevs.SetIdsFromPreviousRevisions(objRevs.Revisions[i]);
                    }

                    newRev = EDMDMain.FromUDT(BoardName, objRevs, i, units, angUnits, EDMDMain.MessageTypes.GetSystemScopeFromMessageType(msgType), version, decimalDelimiter, rotateBottomComponents);
                    newInstances  = newRev.dataset.Body.GetInstanceCount();
                    prevVersion = objRevs.Revisions[i].RevisionID;

                    newRev.MessageType = msgType;
                    if (bAllSucceeded)
                        bAllSucceeded = newRev.Save(folderName + System.IO.Path.DirectorySeparatorChar + appendStr, (i==0), true, version, decimalDelimiter, ignoreOptions);
                }
            }
            outFolderName = folderName;

			// The source format is set from the export option whatever was written: 0 gives V11, 1
			// V12, 2 V21 and anything else V12.
			switch (cwOPTDEF.clsOptions.Instance.EDMDExportVersion)
			{
				case 0:
					objRevs.SourceFormat = clsECADRevisions.eSourceFormat.EDMD_V11;
					break;
				case 1:
					objRevs.SourceFormat = clsECADRevisions.eSourceFormat.EDMD_V12;
					break;
				case 2:
					objRevs.SourceFormat = clsECADRevisions.eSourceFormat.EDMD_V21;
					break;
				default:
					objRevs.SourceFormat = clsECADRevisions.eSourceFormat.EDMD_V12;
					break;
			}
            return bAllSucceeded;
        }

		public static string GetFileExtensionFromOptions()
		{
			if (!EDMDMain.SaveAsIDZ())
			{
				return ".idx";
			}
			return ".idz";
		}

		/// <summary>
		/// From C:\x\B\MCAD_change2.idx: IDZ alone gives C:\x\B\MCAD_change2.idz; IDZ grouped gives
		/// the folder's archive C:\x\B\B.idz; idx grouped gives C:\x\B\MCAD_change.idx (responses
		/// go to MCAD_response.idx); idx alone, and baseline or non-MCAD_ names in grouped mode,
		/// come back unchanged.
		/// </summary>
		public static string GetFilenameFromOptions(string fileName)
		{
			if ( EDMDMain.GetFileExtensionFromOptions() == ".idz" )
			{
				if (!EDMDMain.AppendEDMDFiles())
				{
					return System.IO.Path.GetDirectoryName(fileName) + System.IO.Path.DirectorySeparatorChar + System.IO.Path.GetFileNameWithoutExtension(fileName) + ".idz";
				}

				return System.IO.Path.GetDirectoryName(fileName) + System.IO.Path.DirectorySeparatorChar + System.IO.Path.GetFileName(System.IO.Path.GetDirectoryName(fileName)) + ".idz";
			}
			else
			{
				if (!EDMDMain.AppendEDMDFiles())
				{
					return fileName;
				}

				if (System.IO.Path.GetFileName(fileName).ToUpper().StartsWith("MCAD_"))
				{
					if (System.IO.Path.GetFileName(fileName).ToUpper().StartsWith("MCAD_RESPONSE"))
					{
						return System.IO.Path.GetDirectoryName(fileName) + System.IO.Path.DirectorySeparatorChar + "MCAD_response.idx";
					}
					else if (System.IO.Path.GetFileName(fileName).ToUpper().StartsWith("MCAD_CHANGE"))
					{
						return System.IO.Path.GetDirectoryName(fileName) + System.IO.Path.DirectorySeparatorChar + "MCAD_change.idx";
					}
					else
					{
						return fileName;
					}
				}
				else
				{
					return fileName;
				}
			}

		}

		/// <summary>
		/// Grouped files need EDMDChangeFiles set to 1 and an export version other than 0, the
		/// value Save maps to V11.
		/// </summary>
		public static bool AppendEDMDFiles()
		{
			return (cwOPTDEF.clsOptions.Instance.EDMDChangeFiles == 1 && cwOPTDEF.clsOptions.Instance.EDMDExportVersion != 0);
		}

		public static bool SaveAsIDZ()
		{
			// HasIDXFile overrides the IDZ option, so a board received as plain idx stays plain
			// idx.
			return (cwOPTDEF.clsOptions.Instance.EDMDFileFormat == (int)cwOPTDEF.FileFormatOption.eIDZ && !EDMDMain.HasIDXFile);
		}

		/// <summary>
		/// The file is read, its body's file location set, and it is written back over itself: as a
		/// baseline when it holds no changes, otherwise as a change through the same Save path as
		/// any change.
		/// </summary>
		public static void SetExternalLocation(string fileName, string extFilename, bool isMCAD, string decimalDelimiter)
		{
			EDMDMain rev = null;
            cwUDTDEF.clsImportError[] errors = null;
			if (fileName != "" && System.IO.File.Exists(fileName) && IsEDMDFile(fileName))
			{
				rev = Load(fileName, decimalDelimiter, ref errors, null);
				if (rev != null && rev.dataset != null && rev.dataset.Body != null)
				{
					rev.dataset.Body.SetFileLocation(extFilename, isMCAD);
					rev.Save(fileName, (rev.changes == null), false, EDMDMain.Version, decimalDelimiter, true);
				}
			}
		}

        private static void SetDecimalDelimiter(string decimalDelimiter)
        {
            // A fresh culture of the thread's LCID replaces the current one; called with "" it
            // restores that fresh culture, which is how callers undo a delimiter.
            System.Globalization.CultureInfo cInfo = new System.Globalization.CultureInfo(System.Threading.Thread.CurrentThread.CurrentCulture.LCID);
            if (!string.IsNullOrEmpty(decimalDelimiter))
            {
              cInfo.NumberFormat.NumberDecimalSeparator = decimalDelimiter;
              // Group separators become spaces so the chosen decimal character is not also read as
              // a group separator; with "," set, "1,5" parses as 1.5.
              cInfo.NumberFormat.NumberGroupSeparator = " ";
              cInfo.NumberFormat.CurrencyGroupSeparator = " ";
              cInfo.NumberFormat.PercentGroupSeparator = " ";
            }
            System.Threading.Thread.CurrentThread.CurrentCulture = cInfo;
        }

        private static string GetOtherDelimiter(string decimalDelimiter)
        {
            //'.' should always come out as ','
            //',' should come always as '.'
            if (decimalDelimiter != ".")
                return ".";
            else
                return ",";
        }

		public static EDMDMain FromUDT(string boardName, clsECADRevisions objRevs, int RevNo, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits, string scope
			, Namespaces.EDMDSchemaVersion version, string decimalDelimiter, bool rotateBottomComponents)
		{
            // Sets the static schema version for the whole process before building.
            Namespaces.SchemaNo = version;
			EDMDMain main = new EDMDMain();		//EDMD object
            EDMDMain.Version = version;

			long nChanges =0;
			clsRevision rev = null;

			// RevNo -1 takes the latest revision; RevNo 0 or -1 builds a baseline dataset.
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
			// The dataset builder may fill id and changes through the refs.
			main.dataset = EDMDDataSet.FromUDT(boardName, rev, (RevNo<=0), units, angUnits, version, scope, ref main.id, ref main.changes);
			
            if (main.dataset.Body != null)
			{
				if (objRevs.MCADNativeFilePath != "")
				{
					main.dataset.Body.SetFileLocation(objRevs.MCADNativeFilePath, true);
				}
				if (objRevs.ECADNativeFilePath != "")
				{
					main.dataset.Body.SetFileLocation(objRevs.ECADNativeFilePath, false);
				}
			}

			// A later revision that came back without changes gets them derived from its dataset.
			if (main.changes == null && RevNo > 0)
			{
				main.changes = main.dataset.GetChanges(ref nChanges);
			}

            SetDecimalDelimiter("");
			return main;
		}

		/// <summary>
		/// Makes as many passes as there are revisions; each pass adds one revision not yet taken:
		/// any remaining baseline the scan meets, otherwise the one with the smallest version, the
		/// earliest on a tie. Versions 300, 100, 200 plus a baseline come out baseline, 100, 200,
		/// 300.
		/// </summary>
		private static EDMDMain[] SortRevs(EDMDMain[] revs)
		{
			EDMDMain[] sortedRevs = null;
			int i = 0;
			Int64 curVersion = -1;
			ArrayList outListItems = new ArrayList();
			EDMDMain foundItem = null;

			if (revs != null)
			{
				while( i < revs.Length)
				{
					foreach(EDMDMain r in revs)
					{
						if (!outListItems.Contains(r))
						{
							if (r.changes == null)
							{
								foundItem = r;
								break;
							}

							if (r.boardInfo != null)
							{
								if (curVersion == -1)
								{
									curVersion = r.boardInfo.GetVersionAsLong();
									foundItem = r;
								}
								else
								{
									if ( curVersion > r.boardInfo.GetVersionAsLong())
									{
										curVersion = r.boardInfo.GetVersionAsLong();
										foundItem = r;
									}
								}
							}
							else
							{
								foundItem = null;
							}
						}
					}
					if (foundItem != null)
					{
						outListItems.Add(foundItem);
						Common.AddItem<EDMDMain>(ref sortedRevs, foundItem);
					}
					i++;
					curVersion = -1;
				}
			}
			return sortedRevs;
		}
		   
		public static clsECADRevisions ToUDTAll(string fileName, string decimalDelimiter, ref clsImportError[] errors, EDMDMain EDMDFile, bool rotateBottomComponents, ref clsECADRevisions curRevisions)
		{
			clsECADRevisions udts = curRevisions;
			bool hasBaseline = false;
			// Loading may already add errors; any fatal one among them stops the conversion below,
			// returning curRevisions as passed.
			EDMDMain[] revisions = LoadAll(fileName, EDMDFile, udts, decimalDelimiter, ref hasBaseline, ref errors);
			revisions = SortRevs(revisions);

			int errCnt = 0;

			EDMDMain.rotateBottomComponents = rotateBottomComponents;
            SetDecimalDelimiter(decimalDelimiter);

			if (errors != null)
			{	
				foreach (clsImportError ie in errors)
				{
					if (ie.ErrorSeverity == clsImportError.enumSeverity.FATAL)
					{
						return udts;
					}
				}
			}            

			if (revisions != null)
			{	
				// Each revision is added to udts in sorted order, so udts accumulates the whole
				// board.
				foreach (EDMDMain rev in revisions)
				{
                    try
                    {
                        rev.ToUDT(rev.fileName, ref udts, ref errors);
                    }
                    catch(Exception ex)
                    {
                        if ( ex.GetType() == typeof(FormatException) )
                        {
                            // Only a FormatException triggers a retry, with the current culture
                            // switched to the opposite decimal separator and back before the next
                            // file; for example, a file written with ',' that fails under '.' is
                            // parsed again with ','. Any other exception reports this revision as
                            // a bad file and the loop continues with the next one.
                            SetDecimalDelimiter(GetOtherDelimiter(decimalDelimiter));
                            try
                            {
                                rev.ToUDT(rev.fileName, ref udts, ref errors);
                            }
                            finally
                            {
                                SetDecimalDelimiter(decimalDelimiter);
                            }
                        }
                        else
                            Common.AddItem<clsImportError>(ref errors, clsImportError.GetBadEDMDFileError(rev.fileName, false));
                    }
				}
                
                // Revisions added to an open board have its baseline (which may sit in an archive
                // the folder's files omit); others need one of their own.
                if (!hasBaseline && curRevisions == null)
				{	
					// Only a fresh import that found no baseline gets this fatal error.
					clsImportError[] tempErrors = errors;
					errCnt = EDMDBase.GetArrayCount(tempErrors);
					Array.Resize(ref errors, errCnt + 1);
					errors[errCnt] = new clsImportError(clsImportError.enumCodes.NOBASELINE_ORIGINAL_NOT_FOUND, 1, "", "", clsImportError.enumSeverity.FATAL);
					errCnt += 1;
				}
			}
			else if (udts == null)
			{	
				// No revisions loaded and no open board also means no baseline.
				clsImportError[] tempErrors = errors;
				errCnt = EDMDBase.GetArrayCount(tempErrors);
				Array.Resize(ref errors, errCnt + 1);
				errors[errCnt] = new clsImportError(clsImportError.enumCodes.NOBASELINE_ORIGINAL_NOT_FOUND, 1, "", "", clsImportError.enumSeverity.FATAL);
				errCnt += 1;
			}

            SetDecimalDelimiter("");
            return udts;
		}

		public clsECADRevisions ToUDT(string fileName, ref clsECADRevisions curVer, ref clsImportError[] errors)
		{
			if (this.dataset != null)
			{
				// The result's library path is set to the archive this revision came from, empty
				// for a plain file.
				clsECADRevisions rev = this.dataset.ToUDT(fileName, this.changes, ref curVer, ref errors, this.boardInfo, this.entryTime);
				rev.ECADLibraryFilePath = this.idzFileName;
				return rev;
			}
			return null;
		}

		private void RemoveItems(EDMDTransaction[] removedChanges)
		{
			if (removedChanges != null)
			{
				foreach(EDMDTransaction chg in removedChanges)
				{
					// Removed transactions' items are deleted by their change numbers.
					this.dataset.Body.DeleteItem("", chg.GetChangeNumber(), true, true);
				}
			}
		}

		public void SetChanges(EDMDTransaction[] changes)
		{
			EDMDTransaction[] removedChanges = null;
			// Does nothing when either list is null.
			if (changes == null || this.changes == null)
				return;

			if (this.changes != null)
			{
				// Items of transactions dropped from the list are deleted before the list is
				// replaced.
				removedChanges = this.changes.Compare(changes);
				this.RemoveItems(removedChanges);
			}
			this.changes.AbstractChanges = changes;

			// A non-null process instruction must be a SendChanges one here; any other type throws
			// InvalidCastException.
			if (this.dataset.ProcessInstruction != null)
			{
				((EDMDProcessInstructionSendChanges)this.dataset.ProcessInstruction).Changes = changes;
			}
		}

		public bool Save(string fileName, bool asBaseline, bool updateDatabase, Namespaces.EDMDSchemaVersion version, string decimalDelimiter, bool ignoreOptions)
		{
			SendInformation si = null;
			SendChanges sc = null;
			bool bSaved = false;
			EDMDMain changesObj = null;
            string appendStr = "";
			// Set first, then changed again in grouped idx mode to the shared file actually
			// written.
			this.fileName = fileName;
            belbeLor.clsDatabase.Message msg = null;
            SetDecimalDelimiter(decimalDelimiter);
			
			if (asBaseline)
			{
				si = new SendInformation();
				si.DataSet = this.dataset;
				// A baseline's board info comes from its own dataset.
				this.boardInfo = si.DataSet.GetBoardParams();
                if (updateDatabase)
                {
                    cwEDMDUDT.Messaging.CreateMessage( this, false, 1, out msg );
                }
				bSaved = si.Save(fileName, version, ignoreOptions);
			}
			else
			{
				sc = new SendChanges();
				sc.id = this.id;
				sc.DataSet = this.dataset;
				sc.Changes = this.changes;

				if (EDMDMain.AppendEDMDFiles() && !EDMDMain.SaveAsIDZ())
				{
                    // The body's accept item sends the revision into the responses file, otherwise
                    // into the changes file.
                    if (this.dataset.Body.HasAcceptItem())
                    {
                        changesObj = SingularResponsesObject;
                        appendStr = "MCAD_response.idx";
                    }
                    else
                    {
                        changesObj = SingularChangesObject;
                        appendStr = "MCAD_change.idx";
                    }
                    
                    if (changesObj != null)
					{
						// The revision's data is copied into the shared object, and that object's
						// full dataset and changes are written over its own file.
						this.dataset.CopyChangesTo(ref changesObj.dataset, false);
						sc.DataSet    = changesObj.dataset;
						sc.Changes    = changesObj.changes;
						fileName = changesObj.fileName;
					}
					else
					{
						// With no shared object yet, a new MCAD_change.idx or MCAD_response.idx is
						// started in the same folder.
						fileName = System.IO.Path.GetDirectoryName(fileName) + System.IO.Path.DirectorySeparatorChar + appendStr;
					}
					this.fileName = fileName;
				}

				// Board info is parsed from this revision's id even when the shared object is
				// written.
				this.boardInfo = new EDMDBoardInfo(sc.id);
                if (updateDatabase)
                {
                    cwEDMDUDT.Messaging.CreateMessage( this, false, 1, out msg );
                }
				bSaved = sc.Save(fileName, version, ignoreOptions, this.idzFileName);
			}
            // Entered again once written, so that its row bears the time of this write, not of the file it replaces.
            if (updateDatabase)
            {
                cwEDMDUDT.Messaging.CreateMessage( this, false, 1, out msg );
            }

            SetDecimalDelimiter("");
			return bSaved;
		}

		/// <summary>
		/// Sorts in place by last write time, oldest first, with baseLineFile (matched
		/// case-insensitively) given time zero so it leads even if written last.
		/// </summary>
		private static string[] OrderFilesByDate( string[] files, string baseLineFile)
		{
			if (files != null)
			{
				DateTime[] dateField = new DateTime[files.Length];
				for (int i=0;i<files.Length;i++)
				{
					if (files[i].ToUpper() != baseLineFile.ToUpper())
					{
						System.IO.FileInfo info = new System.IO.FileInfo(files[i]);
						dateField[i] = info.LastWriteTime;
					}
					else
					{
						dateField[i] = new DateTime(0);
					}
				}

				//Sort the Files
				Array.Sort(dateField, files);
			}
			return files;
		}

		private bool ExistsInUDTRevs(clsECADRevisions revs)
		{
			bool bFound = false;

			// Null revisions or a null list mean not found; a change without board info never
			// matches.
			if (revs == null)
				return false;
			if (revs.Revisions == null)
				return false;

			foreach (clsRevision rev in revs.Revisions)
			{
				// Change revisions match by id against the version; all other revisions match by
				// file path, ignoring case, and by version, so a file saved again over one read is new.
				if (this.MessageType == MessageTypes.Change)
				{
					if (this.boardInfo != null)
					{
						bFound = (rev.RevisionID == this.boardInfo.GetVersionAsLong());
						if (bFound)
							break;
					}
				}
				else
				{
					if (this.fileName != "" && rev.ECADFilePath != "")
					{
						bFound = (this.fileName.ToUpper() == rev.ECADFilePath.ToUpper()) && (this.boardInfo == null || rev.RevisionID == this.boardInfo.GetVersionAsLong());
						if (bFound)
							break;
					}
				}
			}

			return bFound;
		}

		public static EDMDMain[] LoadAllFromZip(string fileName, EDMDMain edmdFile, clsECADRevisions curRevs, string decimalDelimiter, ref bool hasBaseline, ref clsImportError[] errors)
		{
			EDMDMain[] revList = null;
			EDMDMain curRev = null;
			EDMDMain baseline = null;
			string[] files = null;

			DateTime[] tempDates = null;	
			DateTime[] zipDates = null;	
			int i = 0;

			string folderName = System.IO.Path.GetDirectoryName(fileName);
			string[] extFiles = null;
			string[] zipFiles = null;
			Hashtable archives = new Hashtable();

			// Non-archives go to LoadAll, which hands archives back here; both test the same
			// case-insensitive suffix, so neither loops.
			if (!fileName.ToUpper().EndsWith("IDZ"))
			{
				return LoadAll(fileName, edmdFile, curRevs, decimalDelimiter, ref hasBaseline, ref errors);
			}

			// Null when the archive holds no .idx entry; errors are left untouched then.
			System.IO.Stream[] streams = Zip.ExtractZipToStreams(fileName, "idx", true, ref zipDates, ref zipFiles);

            int streamCount = 0;
            if (streams == null)
            {
                return null;
            }
            else
            {
                streamCount = streams.Length;
            }

            // When the archive holds a single idx entry, the idx entries of every other .idz in
            // the same folder are appended as well. This lets the baseline and change archives
            // saved as separate zips be read back together; each entry keeps the archive it is read from.
            if (streamCount == 1)
			{
                // Every other .idz in the folder, compared case-insensitively with fileName, is
                // added.
                files = System.IO.Directory.GetFiles(folderName, "*.idz");
                if (files != null)
                {
                    foreach(string f in files)
                    {
                        if (f.ToUpper() != fileName.ToUpper())
                        {
                            System.IO.Stream[] newStreams = Zip.ExtractZipToStreams(f, "idx", true, ref tempDates, ref extFiles);
                            if (newStreams != null)
                            {
                                Array.Resize(ref zipDates, streamCount + newStreams.Length);
                                Array.Copy(tempDates, 0, zipDates, streamCount, newStreams.Length);

                                Array.Resize(ref zipFiles, streamCount + newStreams.Length);
                                Array.Copy(extFiles, 0, zipFiles, streamCount, newStreams.Length);

                                Array.Resize(ref streams, streamCount + newStreams.Length);
                                Array.Copy(newStreams, 0, streams, streamCount, newStreams.Length);

                                tempDates = null;
                                streamCount = streamCount + newStreams.Length;
                                foreach (System.IO.Stream s in newStreams)
                                    archives[s] = f;
                            }
                        }
                    }
                }
            }

			// Both sorts use the same date keys, so the streams and their entry names stay paired
			// by index. A sort puts its keys in order too, so the first sorts a copy of them.
			Array.Sort((DateTime[])zipDates.Clone(), streams);
			// After both sorts, entries are oldest first and index i addresses the same entry in
			// streams, zipFiles and zipDates.
			Array.Sort(zipDates, zipFiles);

			foreach(System.IO.Stream stream in streams)
			{
				// Each entry loads under its entry name, so the revision's fileName is not a path
				// on disk and FileTime falls back to entryTime.
				curRev = Load(zipFiles[i], decimalDelimiter, ref errors, stream);
				if (curRev == null)
				{
					// A failed entry replaces all errors gathered so far with this one, flagged
					// when it is the first entry.
					errors = null;
					clsImportError ie = clsImportError.GetBadEDMDFileError(fileName, (i == 0));
					Common.AddItem<clsImportError>(ref errors, ie);
				}
				else 
				{
					// An entry appended from another archive records that archive; all others
					// record the one opened.
					curRev.idzFileName = (string)archives[stream] ?? fileName;
					curRev.entryTime = zipDates[i];
					// Once a baseline is known, later entries without changes are merged into it
					// if customized and dropped otherwise. If the caller passes hasBaseline true,
					// baseline stays null and nothing is merged.
					if (hasBaseline && (curRev.changes == null))
					{
						if (curRev.GetEDMDFileType() == EDMDHeader.EDMDFFileType.Customized)
						{
							if (baseline != null)
							{
								baseline.dataset.Body.Merge(curRev.dataset.Body);
							}
						}
					}
					else 
					{
						// Before any baseline, the first entry without changes becomes it,
						// whatever its file type.
						if (curRev.changes == null)
						{
							hasBaseline = true;
							baseline = curRev;
							string tempNm = curRev.boardInfo.boardName;
						}
						// Revisions already in the open board are not listed again.
						if (!curRev.ExistsInUDTRevs(curRevs))
							Common.AddItem<EDMDMain>(ref revList, curRev);
					}
				}
				i++;
			}
			if (revList != null)
				MergeChanges(revList);
			return revList;
		}

		public static EDMDMain[] LoadAll(string fileName, EDMDMain edmdFile, clsECADRevisions curRevs, string decimalDelimiter, ref bool hasBaseline, ref clsImportError[] errors)
		{
			EDMDMain[] revList = null;
			EDMDMain curRev = null;
			EDMDMain baseline = null;
			EDMDDataSetBody customBody = null;
			int i = 0;

			// Archives are read by LoadAllFromZip instead.
			if (fileName.ToUpper().EndsWith("IDZ"))
			{
				return LoadAllFromZip(fileName, edmdFile, curRevs, decimalDelimiter, ref hasBaseline, ref errors);
			}

			string folderName = System.IO.Path.GetDirectoryName(fileName);

			// A folder that does not exist returns null without adding errors.
			if(!System.IO.Directory.Exists(folderName))
			{
				return null;
			}

			string[] files = System.IO.Directory.GetFiles(folderName, "*.idx");
			string[] altFiles = System.IO.Directory.GetFiles(folderName, "*.xml");

			if (altFiles != null)
			{
				foreach(string f in altFiles)
				{
					Common.AddItem<string>(ref files, f);
				}
			}

			if (files != null)
			{
				// fileName's own file comes first; edmdFile, when given, replaces what reading
				// that file would give.
				files = EDMDMain.OrderFilesByDate(files, fileName);
				foreach(string fn in files)
				{

					if (fn.ToUpper() == fileName.ToUpper())
					{
						if (edmdFile != null)
						{
							curRev = edmdFile;
						}
						else
						{
							curRev = Load(fn, decimalDelimiter, ref errors, null);
						}
					}
					else
					{
						curRev = Load(fn, decimalDelimiter, ref errors, null);
					}
					if (curRev == null)
					{
						// As in LoadAllFromZip, a failed file replaces all earlier errors with its
						// own.
						errors = null;
						clsImportError ie = clsImportError.GetBadEDMDFileError(fn, (i == 0));
						Common.AddItem<clsImportError>(ref errors, ie);
					} 
					else 
					{
						if (curRev.changes == null)
						{
							if (curRev.GetEDMDFileType() == EDMDHeader.EDMDFFileType.Customized)
							{
								// A customized file is kept apart and never listed; of several,
								// the last in date order is merged.
								curRev.MessageType = EDMDMain.MessageTypes.Customized;
								customBody = curRev.dataset.Body; 
								i++;
								continue;
							}
							else
							{
								// Each non-customized baseline replaces the one before, so the
								// newest is merged into.
								hasBaseline = true;
								baseline = curRev;
								string tempNm = curRev.boardInfo.boardName;
							}
						}
						if (!curRev.ExistsInUDTRevs(curRevs))
							Common.AddItem<EDMDMain>(ref revList, curRev);
					}
					i++;
				}
			}
            
			//If a customized idx was found, merge in info from other files
			if (baseline != null && customBody != null)
			{
				// The baseline body absorbs the customized data; an open board is then updated
				// from it.
				baseline.dataset.Body.Merge(customBody);

                if (curRevs != null)
                {
                    clsECADRevisions tempRevision = null;
                    tempRevision = baseline.ToUDT(fileName, ref tempRevision, ref errors);

                    // Revision 0 is replaced, and the latest revision's traces, pads, vias, filled
                    // areas and layers are taken from the merged baseline.
                    curRevs.Revisions[0] = tempRevision.Revisions[0];
                    curRevs.latest.objECAD.Boards[0].Traces = tempRevision.Revisions[0].objECAD.Boards[0].Traces;
                    curRevs.latest.objECAD.Boards[0].nTraces = tempRevision.Revisions[0].objECAD.Boards[0].nTraces;
                    curRevs.latest.objECAD.Boards[0].Pads = tempRevision.Revisions[0].objECAD.Boards[0].Pads;
                    curRevs.latest.objECAD.Boards[0].nPads = tempRevision.Revisions[0].objECAD.Boards[0].nPads;
                    curRevs.latest.objECAD.Boards[0].Vias = tempRevision.Revisions[0].objECAD.Boards[0].Vias;
                    curRevs.latest.objECAD.Boards[0].nVias = tempRevision.Revisions[0].objECAD.Boards[0].nVias;
                    curRevs.latest.objECAD.Boards[0].FilledAreas = tempRevision.Revisions[0].objECAD.Boards[0].FilledAreas;
                    curRevs.latest.objECAD.Boards[0].nFilledAreas = tempRevision.Revisions[0].objECAD.Boards[0].nFilledAreas;

                    curRevs.latest.objECAD.Layers = tempRevision.Revisions[0].objECAD.Layers;
                    curRevs.latest.objECAD.nLayers = tempRevision.Revisions[0].objECAD.nLayers;
                    if (curRevs.latest.objECAD.Boards[0].Shape != null)
                    {
                        curRevs.latest.objECAD.Boards[0].Shape.parentComponent = curRevs.latest.objECAD.Boards[0];
                        curRevs.latest.objECAD.Boards[0].parentobjECAD = curRevs.latest.objECAD;
                        // The board shape's extrusions are placed on the first SD layer, or layer
                        // 0 when there is none.
                        int zmin = GetFirstDielectricLayer(curRevs.latest.objECAD.Layers);
                        foreach(clsExtrusion ex in curRevs.latest.objECAD.Boards[0].Shape.Extrusions)
                        {
                            ex.zMinLayer = zmin;
                            ex.zMaxLayer = zmin;
                        }
                    }
                }
            }

			if (revList != null)
			{
				// Missing items are filled in before splitting, so split revisions see complete
				// bodies.
				MergeChanges(revList);
				revList = GetSplitChangesFromArray(revList);
			}

			return revList;
		}

        private static EDMDMain[] GetSplitChangesFromArray(EDMDMain[] revArray)
        {
            EDMDMain[] newRevisions = null;
            EDMDMain[] splitRevisions = null;
            // In grouped idx mode the result holds the first baseline, then the split changes
            // file, then the split responses file; other files read from the folder are left out.
            // Outside it the array comes back unchanged.
            if (EDMDMain.AppendEDMDFiles() && !EDMDMain.SaveAsIDZ())
            {
                GetSingularFileObjects(revArray);
                foreach (EDMDMain rev in revArray)
                {
                    if (rev.changes == null)
                    {
                        Common.AddItem<EDMDMain>(ref newRevisions, rev);
                        break;
                    }
                }
                if (SingularChangesObject != null)
                {
                    splitRevisions = SingularChangesObject.GetSplitRevisions();
                    if (splitRevisions != null)
                    {
                        foreach (EDMDMain rev in splitRevisions)
                        {
                            Common.AddItem<EDMDMain>(ref newRevisions, rev);
                        }
                    }
                }
                if (SingularResponsesObject != null)
                {
                    splitRevisions = SingularResponsesObject.GetSplitRevisions();
                    if (splitRevisions != null)
                    {
                        foreach (EDMDMain rev in splitRevisions)
                        {
                            Common.AddItem<EDMDMain>(ref newRevisions, rev);
                        }
                    }
                }
            
            }
            else
            {
                return revArray;
            }

            return newRevisions;
        }

		private static void MergeChanges(EDMDMain[] revisions)
		{
			int i2 = 0;
			// Each change whose item is missing from its revision's body is copied from the
			// nearest earlier revision holding it. A change in revision 3 whose item only revision
			// 1 has is copied from 1, and copies made in earlier passes count for later revisions.
			for (int i1 = 1; i1 < revisions.Length; i1++)
			{
				if (revisions[i1].changes != null)
				{	
					foreach(EDMDTransaction tx in revisions[i1].changes.AbstractChanges)
					{
						foreach (EDMDChange c in tx.Change)
						{
							if (!revisions[i1].dataset.Body.ChangeExistsInDataSet(c))
							{	
								i2 = i1 - 1;
								while (i2 >= 0)
								{
									if (revisions[i2].dataset.Body.ChangeExistsInDataSet(c))
									{
										revisions[i2].dataset.Body.CopyCompleteItemTo(c, ref revisions[i1].dataset.Body, false);
										break;
									}
									i2--;
								}
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Index of the first SD layer, or 0 when there is none or the array is null, so 0 also
		/// means the first layer.
		/// </summary>
		private static int GetFirstDielectricLayer(clsLayer[] layers)
		{
			int i = 0;
			if (layers != null)
			{
				foreach(clsLayer layer in layers)
				{
					if (layer.type == clsLayer.layerType.SD)
					{
						return i;
					}
					i += 1;
				}
			}
			return 0;
		}

		/// <summary>
		/// Load a single idx file
		/// </summary>
		/// <param name="fileName">The full path of the IDX file</param>
		/// <returns></returns>
		public static EDMDMain Load(string fileName, string decimalDelimiter, ref clsImportError[] errors, System.IO.Stream inStream)
		{
			// A file is read as SendInformation first; one whose dataset has changes is rewrapped
			// as SendChanges, and only a null SendInformation read leads to a separate SendChanges
			// read. Any exception adds a bad-file error and returns null.
			EDMDMain rev	= new EDMDMain();
			EDMDMain newRev = null;
			long nChanges = 0;
			int err_cnt = 0;
            SetDecimalDelimiter(decimalDelimiter);

            try
            {
				rev.fileName = fileName;
                SendInformation tempSI = null;
                SendChanges tempSC = null;

				if (inStream != null)
				{
					tempSI = SendInformation.Load(inStream, ref EDMDMain.Version);
				}
				else
				{
					tempSI = SendInformation.Load(fileName, ref EDMDMain.Version);
				}

                if (tempSI != null && tempSI.DataSet.HasChanges())
                {
                    tempSC = new SendChanges(tempSI);
					tempSI = null;
                }

				if (tempSI != null)
				{
					rev.MessageType = EDMDMain.MessageTypes.Baseline;
					rev.dataset = tempSI.DataSet;
					if (rev.dataset != null)
					{
						// A file that reached this branch may still yield changes from its
						// dataset, which makes it a Change, or a Response when the body has an
						// accept item.
						rev.changes = rev.dataset.GetChanges(ref nChanges);
						if (rev.dataset.Body != null)
						{
							rev.boardInfo = rev.dataset.GetBoardParams();
							if (rev.changes != null)
							{
								if (rev.dataset.Body.HasAcceptItem())
								{
									rev.MessageType = EDMDMain.MessageTypes.Response;
								}
								else
								{
									rev.MessageType = EDMDMain.MessageTypes.Change;
								}
							}
						}
					}
					newRev = rev;
				}
                else
                {
                    if (tempSC == null)
                    {
					    if (inStream != null)
					    {
						    tempSC = SendChanges.Load(inStream, ref EDMDMain.Version);
					    }
					    else
					    {
						    tempSC = SendChanges.Load(fileName, ref EDMDMain.Version);
					    }
                    }

                    if (tempSC != null)
				    {
					    rev.MessageType = EDMDMain.MessageTypes.Change;
					    rev.dataset = tempSC.DataSet;
					    rev.changes = tempSC.Changes;
					    rev.id		= tempSC.id;

                        rev.boardInfo = new EDMDBoardInfo(tempSC.id);

					    if (rev.dataset != null && rev.dataset.Body != null && rev.dataset.Body.HasAcceptItem()) 
					    {
						    rev.MessageType = EDMDMain.MessageTypes.Response;
					    }

					    newRev = rev;
				    }
				    else
				    {
					    // When neither read succeeds, a bad-file error is added and null returned
					    // without an exception.
					    Common.AddItem<clsImportError>(ref errors, clsImportError.GetBadEDMDFileError(fileName, true));
				    }
                }
                SetDecimalDelimiter("");
			}
			catch
			{
				clsImportError[] tempErrors = errors;
				err_cnt = EDMDBase.GetArrayCount(tempErrors);
				Array.Resize(ref errors, err_cnt + 1);
				errors[err_cnt] = clsImportError.GetBadEDMDFileError(fileName, true);
				err_cnt += 1;
				return null;
			}

			// A customized header overrides any type chosen above.
			if (newRev != null && newRev.GetEDMDFileType() == EDMDHeader.EDMDFFileType.Customized)
			{
				newRev.MessageType = EDMDMain.MessageTypes.Customized;
			}
			return newRev;
		}

        /// <summary>
        /// Set by RevisionExistsOnDisk from the baseline's file type; while true, SaveAsIDZ is
        /// false and every archive path in the class is skipped.
        /// </summary>
        public static bool HasIDXFile = false;
	}
}
