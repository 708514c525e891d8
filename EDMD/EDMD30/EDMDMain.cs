/*
 * Converts between a board's revision set (clsECADRevisions) and EDMD message files, either plain
 * .idx/.xml files or .idz archives, and decides which revisions still have to be written. Saving
 * walks the revisions in order, names each one as a baseline, change or response file, checks
 * whether it already exists on disk or inside an archive, builds a message with FromUDT and writes
 * it with the instance Save. Loading collects the other EDMD files in the same folder or archive,
 * orders them, copies change items that are missing from later messages out of earlier ones,
 * optionally splits merged change files, and converts each one with ToUDT. Static state links
 * these calls: the option switches, HasIDXFile (set by RevisionExistsOnDisk and read by
 * SaveAsIDZ), the singular change and response objects, Version, rotateBottomComponents, and the
 * thread culture that SetDecimalDelimiter replaces.
 */
using System;
using System.Collections;
using System.IO;
using System.Windows.Forms;
using belbeLor;
using cwUDTDEF;
using cwOPTDEF;
using cwLANG;

namespace EDMD30
{
	/// <summary>
	/// One EDMD message held in memory: its parsed dataset, its change transactions, the board
	/// identity and the paths it was read from or will be written to. Instances come from Load,
	/// FromUDT or GetSplitRevisions.
	/// </summary>
	public class EDMDMain
	{
		/// <summary>
		/// Change transactions of this message. Null marks a baseline or customized message;
		/// SortRevs, LoadAll, LoadAllFromZip, GetSingularFileObjects and GetSplitChangesFromArray
		/// all branch on that null.
		/// </summary>
		public EDMDChanges changes;
		public EDMDDataSet dataset;
		public EDMDBoardInfo boardInfo;
		/// <summary>
		/// Path of the message file. The instance Save sets it to the name it is given before any
		/// append-mode redirection, so it keeps the per-revision name.
		/// </summary>
		public string fileName = "";
		/// <summary>
		/// Path of the .idz archive the message came from or goes into. It stays empty for plain
		/// files, and ToUDT copies it into the result's ECADLibraryFilePath.
		/// </summary>
		public string idzFileName = "";
        public static int RoundAccuracy = 6;  // Decimal precision in digits
        /// <summary>
        /// Schema version shared by every message. FromUDT overwrites it, and Load passes it by
        /// reference to the readers, so the most recent build or load decides the value that
        /// SetExternalLocation writes with.
        /// </summary>
        public static Namespaces.EDMDSchemaVersion Version = Namespaces.EDMDSchemaVersion.v12;
		/// <summary>
		/// Holds one of the MessageTypes constants; Load sets it from the file's contents and the
		/// static Save sets it from the revision's position and owner.
		/// </summary>
		public string MessageType = EDMDMain.MessageTypes.Baseline;
		/// <summary>
		/// Message id text in the "prefix::name::stamp" form; the instance Save and Load parse it
		/// into boardInfo for change messages.
		/// </summary>
		public string id = "";
        /// <summary>
        /// Static flag shared by every conversion; FromUDT and ToUDTAll overwrite it from their
        /// parameter, so the most recent call decides it.
        /// </summary>
        public static bool rotateBottomComponents = false;
        /// <summary>
        /// Backing field for SingularChangesObject. A value stored here is returned only while
        /// append mode is on and IDZ output is off.
        /// </summary>
        private static EDMDMain mSingularChangesObject = null;
        private static EDMDMain mSingularResponsesObject = null;
        /// <summary>
        /// Merged change message used in append mode. The getter returns null when appending is off
        /// or IDZ output is on, even if a value was stored earlier, so callers in those modes never
        /// reach a merged file.
        /// </summary>
        public static EDMDMain SingularChangesObject
        {
            get
            {
                if (AppendEDMDFiles() && !SaveAsIDZ())
                    return mSingularChangesObject;
                else
                    return null;
            }
            set
            {
                mSingularChangesObject = value;
            }
        }

        /// <summary>
        /// Merged response message, the one whose body holds an accept item. It is gated by the
        /// same option check as SingularChangesObject.
        /// </summary>
        public static EDMDMain SingularResponsesObject
        {
            get
            {
                if (AppendEDMDFiles() && !SaveAsIDZ())
                    return mSingularResponsesObject;
                else
                    return null;
            }
            set
            {
                mSingularResponsesObject = value;
            }
        }

        /// <summary>
        /// Set by RevisionExistsOnDisk when the first revision came from a plain .idx or .xml file.
        /// While it is true SaveAsIDZ returns false, so a set that started as plain files stays
        /// plain even when the options ask for .idz output.
        /// </summary>
        public static bool HasIDXFile = false;
		#region Revision Array access functions
		/// <summary>
		/// String values stored in MessageType. The literals "New", "Change" and "Response" that
		/// RevisionExistsOnDisk and the static Save produce compare equal to these constants.
		/// </summary>
		public class MessageTypes
		{
			public const string Baseline = "New";
            public const string Change = "Change";
            public const string Response = "Response";
            public const string Customized = "Customized";
			/// <summary>
			/// Chooses the scope passed to FromUDT. Only Response gives ECADSYSTEM; Baseline,
			/// Change, Customized and any unknown string give MCADSYSTEM.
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
		/// Board identity parsed from and printed as "prefix::name::stamp". The third part is kept
		/// as a timestamp when it parses as a date and as a version string when it does not.
		/// </summary>
		public class EDMDBoardInfo
		{
			public string boardName = "";
			/// <summary>
			/// Version text used when the third id part is not a date; GetVersionAsLong reads it as
			/// a number.
			/// </summary>
			public string version = "0";
			/// <summary>
			/// DateTime.MinValue stands for "no timestamp" and makes GetVersionAsLong and ToString
			/// fall back to the version string.
			/// </summary>
			public DateTime timestamp = DateTime.MinValue;
			public int noItems = 0;
            public string prefix = "";

            /// <summary>
            /// Adding ticks to MinValue, which is tick 0, gives the same result as new
            /// DateTime(ticks). Passing 0 leaves MinValue, which switches the identity back to the
            /// version string. AddTicks throws ArgumentOutOfRangeException for negative ticks or
            /// ticks beyond DateTime.MaxValue.
            /// </summary>
            public void SetTimestampFromTicks(long ticks)
            {
                timestamp = DateTime.MinValue;
                timestamp = timestamp.AddTicks(ticks);
            }

            /// <summary>
            /// Returns the timestamp's ticks when a timestamp is set, otherwise the version parsed
            /// as Int64. A version such as "42" gives 42; a non-numeric version gives 0 because
            /// TryParse sets the out value to 0 on failure.
            /// </summary>
            public long GetVersionAsLong()
            {
                if (timestamp != DateTime.MinValue)
                    return timestamp.Ticks;

                long loOut = 0;
                Int64.TryParse(version, out loOut);
                return loOut;
            }

            /// <summary>
            /// Board names are compared case-sensitively and the prefix is ignored. bi must not be
            /// null.
            /// </summary>
            public bool IsEqualTo(EDMDBoardInfo bi)
            {
                if (bi.boardName != this.boardName)
                    return false;
                if (bi.GetVersionAsLong() != this.GetVersionAsLong())
                    return false;

                return true;
            }

			public EDMDBoardInfo()				{ 
            }
			
			/// <summary>
			/// Null or empty input leaves every default. One part sets only the name, two parts set
			/// prefix and name, and three or more parts also read the third part; any parts after
			/// the third are ignored.
			/// </summary>
			public EDMDBoardInfo(string sBoardInfo) 
			{
				System.Globalization.CultureInfo culture =
					System.Globalization.CultureInfo.CreateSpecificCulture("en-US");
				System.Globalization.DateTimeStyles styles =
					System.Globalization.DateTimeStyles.None;

				//"::" is used as separator instead of "/"
                if (sBoardInfo != "" && sBoardInfo != null)
                {
                    string[] s = sBoardInfo.Split(new string[] { "::" }, StringSplitOptions.None);

                    DateTime dateValue = new DateTime();

                    //Watch for split arrays with != 3 entries.
                    if (s != null)
                    {
                        if (s.Length == 1)
                            boardName = s[0];
                        else if (s.Length == 2) {
                            prefix = s[0];
                            
                            boardName = s[1];
                        }
                        else
                        {
                            prefix = s[0];
                            boardName = s[1];
                            // The en-US parse comes first so that the MM/dd/yy text written by
                            // ToString is read with month before day whatever the user's culture
                            // is. The culture-default parse then accepts other date forms, and
                            // text that is not a date is kept as the version.
                            if (DateTime.TryParse(s[2], culture, styles, out dateValue))
                                timestamp = dateValue;
                            else if (DateTime.TryParse(s[2], out dateValue))
                                timestamp = dateValue;
                            else version = s[2];
                        }
                    }
                }
			}

			/// <summary>
			/// Reverses the constructor. Only whole seconds and a two-digit year survive in the
			/// text, so a timestamp parsed back from it can have different ticks from the original
			/// and GetVersionAsLong can change.
			/// </summary>
			public override string ToString()
			{
				//"::" is used as separator instead of "/"
                if (timestamp != DateTime.MinValue)
                    return prefix + "::" + boardName + "::" + timestamp.ToString("MM/dd/yy HH:mm:ss");
				else return prefix + "::" + boardName + "::" + version;
			}
		}

        /// <summary>
        /// Splits this message into one message per transaction-id prefix group found by
        /// GetSplitChanges. With one group, or with no changes at all, the result is an array
        /// holding only this instance.
        /// </summary>
        public EDMDMain[] GetSplitRevisions()
        {
            EDMDMain[] outRevs = null;
            EDMDMain editRev = null;
            EDMDChanges[] splitChanges = this.GetSplitChanges();
            if (splitChanges != null)
            {
                if (splitChanges.Length == 1)
                    return new EDMDMain[] { this };
                foreach (EDMDChanges aChange in splitChanges)
                {
                    editRev = new EDMDMain();
                    // The id is built with a "0" version only to obtain prefix and name; the next
                    // line replaces it with a timestamp, so ToString and GetVersionAsLong of the
                    // split message use that timestamp.
                    editRev.boardInfo = new EDMDBoardInfo(this.boardInfo.prefix + "::" + this.boardInfo.boardName + "::0");
                    // The ticks are the value returned by GetVersionFromHistory(0) on the first
                    // change of the group's first transaction.
                    editRev.boardInfo.SetTimestampFromTicks(aChange.AbstractChanges[0].Change[0].GetVersionFromHistory(0));
                    editRev.fileName = this.fileName;
                    editRev.id = editRev.boardInfo.ToString();
                    editRev.MessageType = this.MessageType;
                    editRev.changes = aChange;
                    editRev.dataset = new EDMDDataSet();
                    // Each split message starts from a copy of this body, and the loop below
                    // copies the complete item of every change in the group from this message's
                    // body into it.
                    editRev.dataset.Body = new EDMDDataSetBody(this.dataset.Body);
                    // The process instruction lists only this group's transactions and takes the
                    // actor of the group's first transaction.
                    editRev.dataset.ProcessInstruction = new EDMDProcessInstructionSendChanges(aChange.AbstractChanges[0].Actor, aChange.AbstractChanges);
                    editRev.dataset.Header = this.dataset.Header;
                    foreach (EDMDTransaction tr in aChange.AbstractChanges)
                        foreach (EDMDChange cd in tr.Change)
                            dataset.Body.CopyCompleteItemTo(cd, ref editRev.dataset.Body, true);
                    EDMD.Common.AddItem(ref outRevs, editRev);
                }
            }
            if (outRevs == null)
                outRevs = new EDMDMain[] { this };
            return outRevs;
        }

        /// <summary>
        /// Groups the transactions by GetIdPrefix with a Hashtable. Within a group the transactions
        /// keep their input order, but the groups come out in Hashtable enumeration order, not
        /// input order. The result is null when there are no transactions.
        /// </summary>
        public EDMDChanges[] GetSplitChanges()
        {
            EDMDChanges[] retVal = null;
            EDMDChanges AChange = null;
            Hashtable htChanges = new Hashtable();
            string sPrefix = "";
            if (changes != null && changes.AbstractChanges != null)
            {
                foreach (EDMDTransaction tr in changes.AbstractChanges)
                {
                    sPrefix = tr.GetIdPrefix();
                    if (htChanges.ContainsKey(sPrefix))
                        AChange = (EDMDChanges)htChanges[sPrefix];
                    else
                    {
                        AChange = new EDMDChanges();
                        htChanges.Add(sPrefix, AChange);
                    }
                    EDMD.Common.AddItem(ref AChange.AbstractChanges, tr);
                }
            }
            if (htChanges.Count > 0)
            {
                foreach (EDMDChanges cg in htChanges.Values)
                    EDMD.Common.AddItem(ref retVal, cg);

                htChanges.Clear();
            }
            return retVal;
        }

        /// <summary>
        /// Matching uses String.StartsWith, which is case-sensitive. ExistsOnDisk passes a revision
        /// file name such as MCAD_change2.idx, the same string that GetRevisionsToBeSaved hands to
        /// SetTransactionIdPrefixes.
        /// </summary>
        public bool HasChangesWithPrefix(string prefix)
        {
            if (changes != null && changes.AbstractChanges != null)
                foreach (EDMDTransaction tr in changes.AbstractChanges)
                    if (tr.id.StartsWith(prefix))
                        return true;
            return false;
        }

        /// <summary>
        /// Both properties are cleared first. In append mode with IDZ off, every loaded message
        /// with changes is stored as the response object when its body has an accept item and as
        /// the change object otherwise, so the last message of each kind wins. Baselines are
        /// skipped.
        /// </summary>
        public static void GetSingularFileObjects(EDMDMain[] idxFiles)
        {
            SingularChangesObject = null;
            SingularResponsesObject = null;
            if (AppendEDMDFiles() && !SaveAsIDZ() && idxFiles != null)
            {
                foreach (EDMDMain idx in idxFiles)
                {
                    if (idx.changes != null)
                    {
                        if (idx.dataset.Body.HasAcceptItem())
                            SingularResponsesObject = idx;
                        else
                            SingularChangesObject = idx;
                    }
                }
            }
        }
		#endregion

		/// <summary>
		/// NotSpecified is returned when the dataset or its header is missing.
		/// </summary>
		public EDMDHeader.EDMDFFileType GetEDMDFileType()
		{
			if (dataset != null)
				if (dataset.Header != null)
					return dataset.Header.GetEDMDFileType();

			return EDMDHeader.EDMDFFileType.NotSpecified;
		}

		/// <summary>
		/// Returns folder\boardName after removing characters that are invalid in file names; an
		/// empty board name returns folder unchanged. For example, "Board:1" under C:\out gives
		/// C:\out\Board1. TrimEnd avoids a doubled backslash. A name made only of invalid
		/// characters leaves a trailing backslash. With create set, the directory is created when
		/// missing.
		/// </summary>
		private static string BuildFolder(string folder, string boardName, bool create)
		{
			string newBoardName = boardName;
			string retVal = "";
			if (newBoardName == "")
				retVal = folder;
			else if (newBoardName.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0)
			{
				foreach (char c in Path.GetInvalidFileNameChars())
					newBoardName = newBoardName.Replace(c.ToString(), "");
			}
			if (retVal == "")
				retVal = folder.TrimEnd(new char[]{'\\'}) + "\\" + newBoardName;
			if (create)
			{
				if (Directory.Exists(retVal) == false)
				{
					Directory.CreateDirectory(retVal);
				}
			}
			return retVal;
		}

        /// <summary>
        /// True when the revision's status is anything other than NotSent and its owner is SentTo.
        /// </summary>
        private static bool IsComplete(cwUDTDEF.clsRevision rev)
        {
            if (rev.GetRevisionStatus(false) != cwUDTDEF.clsRevision.RevisionStatus.NotSent)
                if (rev.Owner == cwUDTDEF.clsRevision.RevisionOwner.SentTo)
                    return true;
            return false;
        }

        /// <summary>
        /// The extension check ignores case and accepts .xml, .idx and .idz; an empty name or a
        /// name without an extension gives false.
        /// </summary>
        public static bool IsEDMDFile(string fileName)
        {
            if (fileName == "")
                return false;
            string ext = Path.GetExtension(fileName);
            if (ext == "")
                return false;
            return ext.ToUpper() == ".XML" || ext.ToUpper() == ".IDX" || ext.ToUpper() == ".IDZ";
        }

        //.ldf didn't come out in the right unit
		private static bool ExistsOnDisk(string folderName, string MCADfilename, cwUDTDEF.clsRevision rev, bool isBaseline)
		{
            // The file is taken from the revision's ECAD path only when that path has an EDMD
            // extension; otherwise later checks build it from folderName and MCADfilename.
            string rev1FileName = "";

            if (IsEDMDFile(rev.ECADFilePath))
                rev1FileName = rev.ECADFilePath;

            // In append mode with plain files, changes and responses live inside the single merged
            // files, so their existence is checked by transaction prefix in the singular objects
            // instead of on disk. Baseline names fall through to the file checks below.
            if (AppendEDMDFiles() && !SaveAsIDZ()) {
                //For idx/xml File
                if (MCADfilename.ToUpper().Contains("RESPONSE"))
                    return (SingularResponsesObject != null) && (SingularResponsesObject.HasChangesWithPrefix(MCADfilename));
                else if (!MCADfilename.ToUpper().Contains("BASELINE"))
                    return (SingularChangesObject != null) && (SingularChangesObject.HasChangesWithPrefix(MCADfilename));                
            }

            // A recorded response path is checked directly. For revisions sent to the other side,
            // the recorded path is used only for the baseline and the computed folder path is used
            // otherwise. For revisions started on the MCAD side, the recorded path is used
            // whenever there is one.
            if (rev1FileName != "" && rev1FileName.ToUpper().Contains("RESPONSE"))
				return (CheckFileExists(rev1FileName, rev.ECADLibraryFilePath));
			else
			{
                if (rev.Owner == cwUDTDEF.clsRevision.RevisionOwner.SentTo)
                {
                    if ((isBaseline) && (rev1FileName != ""))
                        return (CheckFileExists(rev1FileName, rev.ECADLibraryFilePath));
                    return (CheckFileExists(folderName + "\\" + MCADfilename, rev.ECADLibraryFilePath));
                }
                else //MCAD initiated
                    if (rev1FileName == "")
                        return (CheckFileExists(folderName + "\\" + MCADfilename, rev.ECADLibraryFilePath));
                    else
                        return (CheckFileExists(rev1FileName, rev.ECADLibraryFilePath));
			}
		}

        /// <summary>
        /// When the archive name is empty or not an EDMD file, it is derived with
        /// GetFilenameFromOptions. For fileName C:\b\MCAD_change2.idx this gives: append and IDZ
        /// on, entry MCAD_change2.idx looked up inside C:\b\b.idz; append only,
        /// C:\b\MCAD_change.idx; IDZ only, C:\b\MCAD_change2.idz; neither, fileName itself.
        /// </summary>
        public static bool CheckFileExists(string fileName, string zipfileName)
        {
            if ((zipfileName == "") || (!EDMD30.EDMDMain.IsEDMDFile(zipfileName)))
                zipfileName = GetFilenameFromOptions(fileName);
            if (AppendEDMDFiles())
                if (SaveAsIDZ())
                    return EDMD.Zip.FileExistsInZip(zipfileName, fileName);
                else
                    return System.IO.File.Exists(zipfileName);
            else
                if (SaveAsIDZ())
                    return System.IO.File.Exists(zipfileName);
                else
                    return System.IO.File.Exists(fileName);
        }

		/// <summary>
		/// Revisions are checked in order. The first revision with PendingSync status makes the
		/// result false, a revision missing on disk before that makes it true, and a null set or a
		/// set where every revision exists gives false. The out values are not used here, but each
		/// call updates HasIDXFile.
		/// </summary>
		public static bool PendingSync(string folderName, string extName, cwUDTDEF.clsECADRevisions objRevs) 
		{
			string boardName = "";
			string outFileName = "";
			string msgType = "";
            string brdPath = "";

            if (objRevs != null)
            {
                boardName = objRevs.BoardName;
                for (int i = 0; i < objRevs.Revisions.Length; i++)
                {
                    // EDMD 3.0- crash in idfMain.cs when saving
                    if (objRevs.Revisions[i].GetRevisionStatus(false) == cwUDTDEF.clsRevision.RevisionStatus.PendingSync)
                        return false;
                    if (!RevisionExistsOnDisk(folderName, extName, boardName, objRevs, i, out outFileName, out brdPath, out msgType))
                        return true;
                }
            }
            
            return false;
		}

        /// <summary>
        /// Works out the file name, message type and board folder of revision revNo and checks
        /// whether it exists. With extName "idx", revision 2 started on the MCAD side becomes
        /// MCAD_change2.idx with type Change. A revision sent to the other side but still NotSent
        /// returns true early, so it counts as existing and is never written.
        /// </summary>
        public static bool RevisionExistsOnDisk(string folderName, string extName,string boardName, cwUDTDEF.clsECADRevisions objRevs, int revNo, out string appendStr, out string msgType, out string boardFolderName)
        {
            string assumedFolderName = "";
            string origECADFilePath = objRevs.Revisions[0].ECADFilePath;
            string rev1FileName = "";
            // The library path is preferred when it names an EDMD file, such as an archive; this
            // path is used only to set HasIDXFile.
            if (IsEDMDFile(objRevs.Revisions[0].ECADLibraryFilePath))
                rev1FileName = objRevs.Revisions[0].ECADLibraryFilePath;
            else
                rev1FileName = objRevs.Revisions[0].ECADFilePath;

            // True for a first revision read from .idx or .xml; false for .idz or a path without
            // an EDMD extension.
            HasIDXFile = IsEDMDFile(rev1FileName) && !IsIDZFile(rev1FileName);

            if (origECADFilePath != "")
                origECADFilePath = Path.GetDirectoryName(origECADFilePath);

            cwUDTDEF.clsRevision rev = objRevs.Revisions[revNo];

            msgType = "";
            appendStr = "";
            boardFolderName = "";

            // An empty extension defaults to .idx and a missing leading dot is added, so "idx" and
            // ".idx" give the same name.
            if (extName == "")
                extName = ".idx";

            if (!extName.StartsWith("."))
                extName = "." + extName;

            appendStr = "";
                // first item is ALWAYS the MCAD_baseline
            if (revNo == 0)
            {
                appendStr = "MCAD_baseline";
                msgType = "New";
            }
            else
            {
                // all others will be changes or responses
                if (rev.Owner == cwUDTDEF.clsRevision.RevisionOwner.SentTo)
                {
                    if (rev.GetRevisionStatus(false) == cwUDTDEF.clsRevision.RevisionStatus.NotSent)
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
            // The folder is the revision's own directory when that directory exists and the path
            // has an EDMD extension; exceptions from malformed paths are swallowed and leave
            // folderName unchanged. A revision without a path falls back to the first revision's
            // directory. In every other case the board subfolder is built and created below
            // folderName further down.
            if (rev.ECADFilePath != "")
            {
                try
                {
                    assumedFolderName = Path.GetDirectoryName(rev.ECADFilePath);
                    if (Directory.Exists(assumedFolderName))
                    {
                        if (IsEDMDFile(rev.ECADFilePath))
                            folderName = assumedFolderName;
                    }
                }
                catch
                {
                }
            }
            else
                if (origECADFilePath != "")
                {
                    folderName = origECADFilePath;
                    assumedFolderName = origECADFilePath;
                }
            // The board name falls back to the first board of the revision's ECAD object, which
            // must exist.
            if (boardName == "")
                boardName = rev.objECAD.Boards[0].Name;

            // When folderName was taken from a recorded path it equals assumedFolderName and is
            // used as is; otherwise a board subfolder is added.
            if (folderName != assumedFolderName)
                folderName = EDMDMain.BuildFolder(folderName, boardName, true);

            boardFolderName = folderName;
            // Only revision 0 is treated as the baseline.
            return ExistsOnDisk(folderName, appendStr, rev, revNo == 0);
        }

        /// <summary>
        /// The prefix is applied only in append mode with plain files and only when the process
        /// instruction's exact runtime type is EDMDProcessInstructionSendChanges; subclasses are
        /// skipped by the GetType comparison.
        /// </summary>
        private void SetTransactionIdPrefixes(string prefix)
        {
            if (AppendEDMDFiles() && !SaveAsIDZ())
                if (this.dataset.ProcessInstruction != null)
                    if (this.dataset.ProcessInstruction.GetType() == typeof(EDMDProcessInstructionSendChanges))
                        ((EDMDProcessInstructionSendChanges)this.dataset.ProcessInstruction).SetTransactionPrefix(prefix);
        }

        //Added to handle OwnershipTransfer to and from external User
        public static cwUDTDEF.clsRevision[] GetRevisionsToBeSaved(string folderName, string extName, cwUDTDEF.clsECADRevisions objRevs, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits, Namespaces.EDMDSchemaVersion version, string decimalDelimiter, bool rotateBottomComponents, out EDMDMain[] EDMDRevs)
        {
            // Builds a message for every revision that is not yet on disk, without writing
            // anything, and returns those revisions together with the messages in EDMDRevs at
            // matching indexes. File names and paths are written back into the revisions so that
            // later existence checks find them.
            cwUDTDEF.clsRevision[] retVal = null;
            EDMDMain revSet = null;
            string outFileName = "";
            string boardName = "";
            long previousId = 0;
            int nPrevItems = 0;
            string msgType = "";
            string brdPath = "";
            EDMDRevs = null;

            boardName = objRevs.BoardName;
            // In append mode with plain files, the existing files are loaded first only for their
            // side effect: LoadAll ends in GetSingularFileObjects, which fills the singular
            // objects that ExistsOnDisk searches. The returned array is discarded.
            if (AppendEDMDFiles() && !SaveAsIDZ())
            {
                bool boo = false;
                cwUDTDEF.clsImportError[] ers = null;
                // LoadAll uses this path for its directory, to list the files, and for its name,
                // to order the baseline first.
                if (!IsEDMDFile(objRevs.Revisions[0].ECADFilePath))
                    LoadAll(folderName + "\\" + boardName + "\\MCAD_Baseline.idx", null, null, decimalDelimiter, ref boo, ref ers);
                else if (objRevs.nRevisions>0) 
                    LoadAll(objRevs.Revisions[0].ECADFilePath, null, null, decimalDelimiter, ref boo, ref ers);
            }

            if (extName == "")
                extName = ".idx";

            if (!extName.StartsWith("."))
                extName = "." + extName;
           
            for (int i = 0; i < objRevs.Revisions.Length; i++)
            {
                // save all revisions on disk that are not already
                // if they don't have an ECAD file name, assume
                // they are to be saved in same folder as original one
                if (!RevisionExistsOnDisk(folderName, extName, boardName, objRevs, i, out outFileName, out msgType, out brdPath))
                {
                    // check if the RevisionID is set, if not - make sure there will be no
                    // conflict when revision is synced
                    if (objRevs.Revisions[i].RevisionID == 0)
                        objRevs.Revisions[i].RevisionID = previousId + nPrevItems;

                    // Change revisions take their ids from earlier revisions before they are
                    // converted.
                    if (msgType == EDMDMain.MessageTypes.Change)
                        objRevs.SetIdsFromPreviousRevisions(objRevs.Revisions[i]);

					revSet = EDMDMain.FromUDT(boardName, objRevs, i, units, angUnits, EDMDMain.MessageTypes.GetSystemScopeFromMessageType(msgType), version, decimalDelimiter, rotateBottomComponents);
                    nPrevItems = revSet.dataset.Body.GetInstanceCount();
                    previousId = objRevs.Revisions[i].RevisionID;
                    revSet.MessageType = msgType;
                    // The out values arrive in the order file name, message type, board folder,
                    // matching RevisionExistsOnDisk's parameter order.
                    revSet.fileName = brdPath + "\\" + outFileName;
                    revSet.SetTransactionIdPrefixes(outFileName);  //To Avoid duplicate Id
                    //Software Crash
                    if (SaveAsIDZ())
                    {
                        if (IsIDZFile(objRevs.Revisions[0].ECADLibraryFilePath) && AppendEDMDFiles())
                        {
                            revSet.idzFileName = objRevs.Revisions[0].ECADLibraryFilePath;
                            objRevs.Revisions[i].ECADLibraryFilePath = objRevs.Revisions[0].ECADLibraryFilePath;
                        }
                        else
                        {
                            revSet.idzFileName = GetFilenameFromOptions(revSet.fileName);
                            objRevs.Revisions[i].ECADLibraryFilePath = revSet.idzFileName;
                        }
                    }
                    // Storing the path on the revision lets later ExistsOnDisk and CheckFileExists
                    // calls find the file.
                    objRevs.Revisions[i].ECADFilePath = revSet.fileName;

					EDMD.Common.AddItem(ref EDMDRevs, revSet);
					EDMD.Common.AddItem(ref retVal, objRevs.Revisions[i]);
                }

            }
            return retVal;
        }

        /// <summary>
        /// Case-insensitive suffix check on the whole string; an empty name gives false.
        /// </summary>
        public static bool IsIDZFile(string fileName)
        {
            if (fileName == "")
                return false;
            return fileName.ToUpper().EndsWith(".IDZ");
        }
        /// <summary>
        /// Writes every revision that is not yet on disk into the board folder as MCAD_baseline,
        /// MCAD_changeN or MCAD_responseN with the given extension, assigning ids the same way
        /// GetRevisionsToBeSaved does. It returns the combined save result and reports the board
        /// folder through outFolderName.
        /// </summary>
        public static bool Save(string folderName, string extName, cwUDTDEF.clsECADRevisions objRevs, EDMDBase.UnitsEnum units, 
            EDMDBase.AngularUnitsEnum angUnits, Namespaces.EDMDSchemaVersion version, string decimalDelimiter, 
            bool rotateBottomComponents, bool ignoreOptions, out string outFolderName)
        {
            EDMDMain revSet = null;
            string outFileName = "";
            bool boo = true;
            string boardName = "";
            long previousId = 0;
            int nPrevItems = 0;
            string msgType = "";


            if (extName == "")
                extName = ".idx";

            if (!extName.StartsWith("."))
                extName = "." + extName;
            for (int i = 0; i < objRevs.Revisions.Length; i++)
            {
                // Revision 0 is the baseline; a later revision is a response when it is owned as
                // SentTo and a change otherwise, numbered by its index, so revision 3 becomes
                // MCAD_change3 or MCAD_response3.
                if (i == 0)
                {
                    outFileName = "MCAD_baseline";
                    msgType = "New";
                }
                else
                {
                    if (objRevs.Revisions[i].Owner == cwUDTDEF.clsRevision.RevisionOwner.SentTo)
                    {
                        outFileName = "MCAD_response" + (i.ToString());
                        msgType = "Response";
                    }
                    else
                    {
                        outFileName = "MCAD_change" + (i.ToString());
                        msgType = "Change";
                    }
                }
                outFileName += extName;
                //BuildFolder() is called outside ExistsOnDisk()
                if (boardName == "")
                {
                    boardName = objRevs.BoardName; //crash with long board name
                    if (boardName == "")
                        boardName = objRevs.Revisions[i].objECAD.Boards[0].Name;
                    folderName = BuildFolder(folderName, boardName, true);
                }
                // Unlike RevisionExistsOnDisk, there is no per-revision folder choice here; every
                // revision is checked in the same board folder.
                if (!ExistsOnDisk(folderName, outFileName, objRevs.Revisions[i], i == 0))
                {
                    // check if the RevisionID is set, if not - make sure there will be no
                    // conflict when revision is synced
                    if (objRevs.Revisions[i].RevisionID == 0)
                        objRevs.Revisions[i].RevisionID = previousId + nPrevItems;

                    if (msgType == EDMDMain.MessageTypes.Change)
                        objRevs.SetIdsFromPreviousRevisions(objRevs.Revisions[i]);

                    revSet = EDMDMain.FromUDT(boardName, objRevs, i, units, angUnits, EDMDMain.MessageTypes.GetSystemScopeFromMessageType(msgType), version, decimalDelimiter, rotateBottomComponents);
                    nPrevItems = revSet.dataset.Body.GetInstanceCount();
                    previousId = objRevs.Revisions[i].RevisionID;
                    revSet.MessageType = msgType;
                    // Once a save fails, boo stays false and no later revision is written,
                    // although ids are still assigned and messages are still built for them.
                    if (boo)
                        //Odd Behavior importing the .LDF file created from Layout through EDM-D option
                        boo = revSet.Save(folderName + "\\" + outFileName, i == 0, true, version, decimalDelimiter, ignoreOptions);
                }
            }
            outFolderName = folderName;
            // The source format follows the export-version option: 0 gives IDX, 1 gives IDX11, 2
            // gives EDMD40 and any other value gives IDX11. It is set even when nothing was
            // written.
            switch (clsOptions.Instance.EDMDExportVersion)
            {
                case 0:
                    objRevs.SourceFormat = cwUDTDEF.clsECADRevisions.eSourceFormat.IDX;
                    break;
                case 1:
                    objRevs.SourceFormat = cwUDTDEF.clsECADRevisions.eSourceFormat.IDX11;
                    break;
                case 2:
                    objRevs.SourceFormat = cwUDTDEF.clsECADRevisions.eSourceFormat.EDMD40;
                    break;
                default:
                    objRevs.SourceFormat = cwUDTDEF.clsECADRevisions.eSourceFormat.IDX11;
                    break;
            }

            return boo;
        }

        /// <summary>
        /// The extension is .idz only while SaveAsIDZ holds, which also needs HasIDXFile to be
        /// false.
        /// </summary>
        public static string GetFileExtensionFromOptions()
        {
            if (!SaveAsIDZ())
                return ".idx";
            else return ".idz";
        }
        /// <summary>
        /// For C:\b\MCAD_change2.idx: IDZ without appending gives C:\b\MCAD_change2.idz; IDZ with
        /// appending gives C:\b\b.idz, named after the folder; plain without appending returns the
        /// name unchanged; plain with appending maps MCAD_change and MCAD_response names to
        /// C:\b\MCAD_change.idx or C:\b\MCAD_response.idx and leaves other names, such as the
        /// baseline, unchanged.
        /// </summary>
        public static string GetFilenameFromOptions(string fileName)
        {
            if (GetFileExtensionFromOptions() == ".idz")
            {
                if (!AppendEDMDFiles())
                    return Path.GetDirectoryName(fileName) + "\\" + Path.GetFileNameWithoutExtension(fileName) + ".idz";
                else
                    return Path.GetDirectoryName(fileName) + "\\" + Path.GetFileName(Path.GetDirectoryName(fileName)) + ".idz";
            }
            else
            {
                if (!AppendEDMDFiles())
                    return fileName;
                else
                {
                    if (Path.GetFileName(fileName).ToUpper().StartsWith("MCAD_"))
                    {
                        if (Path.GetFileName(fileName).ToUpper().StartsWith("MCAD_RESPONSE"))
                            return Path.GetDirectoryName(fileName) + "\\MCAD_response.idx";
                        else if (Path.GetFileName(fileName).ToUpper().StartsWith("MCAD_CHANGE"))
                            return Path.GetDirectoryName(fileName) + "\\MCAD_change.idx";
                        return fileName;
                    }
                    else
                        return fileName;
                }
            }
        }

        /// <summary>
        /// Appending needs the change-files option set to 1 and an export version other than 0, so
        /// export version 0 never appends.
        /// </summary>
        public static bool AppendEDMDFiles()
        {
            return ((clsOptions.Instance.EDMDChangeFiles == 1) &&  (clsOptions.Instance.EDMDExportVersion != 0));
        }

        /// <summary>
        /// IDZ output needs the file-format option set to 1 and no plain first file recorded in
        /// HasIDXFile.
        /// </summary>
        public static bool SaveAsIDZ()
        {
            return ((clsOptions.Instance.EDMDFileFormat == 1) && (!HasIDXFile));
        }

        /// <summary>
        /// Loads an existing EDMD file, records the external location on its body and rewrites the
        /// same file: as a baseline when it has no changes and as a change message otherwise,
        /// without a database update and with options ignored. A missing file, a non-EDMD name or a
        /// failed load does nothing.
        /// </summary>
        public static void SetExternalLocation(string fileName, string extFilename, bool isMCAD, string decimalDelimiter)
        {
            EDMDMain aRev = null;
            cwUDTDEF.clsImportError[] dudRetProblems = null;
            if (fileName != "")
                if (File.Exists(fileName))
                    if (IsEDMDFile(fileName))
                    {
                        aRev = EDMDMain.Load(fileName, decimalDelimiter, ref dudRetProblems, null);
                        if (aRev != null)
                            if (aRev.dataset != null)
                                if (aRev.dataset.Body != null)
                                {
                                    aRev.dataset.Body.SetFileLocation(extFilename, isMCAD);
                                    aRev.Save(fileName, (aRev.changes != null) ? false : true, false, Version, decimalDelimiter, true);                                
                                }
                    }
        }

        /// <summary>
        /// Replaces the thread culture with a new culture object built from the current culture's
        /// id. With a delimiter, that culture uses it as the decimal separator and spaces for
        /// grouping, so with "," the number 1234.5 formats as "1 234,5" under N1. An empty or null
        /// delimiter drops separators set by an earlier call.
        /// </summary>
        private static void SetDecimalDelimiter(string decimalDelimiter)
        {
            //Need to make ToUpper the same as ECAD side.
            System.Globalization.CultureInfo nfi = new System.Globalization.CultureInfo(System.Threading.Thread.CurrentThread.CurrentCulture.LCID);
            
            if (!string.IsNullOrEmpty(decimalDelimiter))
            {
                nfi.NumberFormat.NumberDecimalSeparator = decimalDelimiter;
                nfi.NumberFormat.NumberGroupSeparator = " ";
                nfi.NumberFormat.CurrencyGroupSeparator = " ";
                nfi.NumberFormat.PercentGroupSeparator = " ";
            }
            if (System.Threading.Thread.CurrentThread.CurrentCulture != nfi)
                System.Threading.Thread.CurrentThread.CurrentCulture = nfi;
        }

        /// <summary>
        /// "." gives ","; any other input, including "," and an empty string, gives ".".
        /// </summary>
        private static string GetOtherDelimiter(string decimalDelimiter)
        {
            if (decimalDelimiter == ".")
                return ",";
            return ".";
        }

		/// <summary>
		/// Builds a message from revision RevNo, with -1 meaning the latest revision. It sets the
		/// shared schema version and rotation flag, converts under the requested decimal delimiter
		/// and resets the culture afterwards. RevNo 0 and -1 are converted as baselines.
		/// </summary>
		public static EDMDMain FromUDT(string boardName, cwUDTDEF.clsECADRevisions objRevs, int RevNo, 
			EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits, 
			string scope, Namespaces.EDMDSchemaVersion version, string decimalDelimiter, bool rotateBottomComponents)
		{
			Namespaces.SchemaNo = version; // Make sure the outputted IDF file is in EDMD chosen version!
			EDMDMain retVal = new EDMDMain();
            // Set module variable for ExportToXML()
            EDMDMain.Version = version;
			long previousId = 0;

            clsRevision rev = null;
            if (RevNo == -1)
                rev = objRevs.latest;
            else 
                rev = objRevs.Revisions[RevNo];
            EDMDMain.rotateBottomComponents = rotateBottomComponents;
            
            SetDecimalDelimiter(decimalDelimiter);
            
            // The dataset conversion can fill the message id and the changes through the ref
            // arguments.
            retVal.dataset = EDMDDataSet.FromUDT(boardName, rev, RevNo <= 0, units, angUnits, version, scope, ref retVal.id, ref retVal.changes);
			if (retVal.dataset.Body != null)
			{
                // Native MCAD and ECAD file locations are recorded on the body when the revision
                // set has them.
                if (objRevs.MCADNativeFilePath != "")
                    retVal.dataset.Body.SetFileLocation(objRevs.MCADNativeFilePath, true);
                if (objRevs.ECADNativeFilePath != "")
                    retVal.dataset.Body.SetFileLocation(objRevs.ECADNativeFilePath, false);
			}

            // For a non-baseline revision whose conversion produced no changes, the changes are
            // derived from the dataset.
            if (retVal.changes == null && RevNo > 0)
                retVal.changes = retVal.dataset.GetChanges(ref previousId);

            SetDecimalDelimiter("");
			
			return retVal;
		}

        /// <summary>
        /// Orders messages by repeated selection: each pass takes the first not-yet-added message
        /// without changes, or else the not-yet-added message with the lowest board version. For
        /// example, a baseline and changes with versions 300, 100 and 200 come out as baseline,
        /// 100, 200, 300. With equal versions the earlier input wins because the comparison is
        /// strict. Null input gives null.
        /// </summary>
        private static EDMDMain[] SortRevs(EDMDMain[] revs)
        {
            EDMDMain[] outRevs = null;
            int lnCount = 0;
            long earliestRev = -1;
            ArrayList added = new ArrayList();
            EDMDMain nextRev = null;

            //First Sort the items
            if (revs != null)
                while (lnCount < revs.Length)
                {
                    foreach (EDMDMain rev in revs)
                            if (added.Contains(rev) == false)
                            {
                                if (rev.changes == null)
                                {
                                    nextRev = rev;
                                    break;
                                }
                                else if (rev.boardInfo != null)
                                {
                                    if (earliestRev == -1)
                                    {
                                        earliestRev = rev.boardInfo.GetVersionAsLong();
                                        nextRev = rev;
                                    }
                                    else if (earliestRev > rev.boardInfo.GetVersionAsLong())
                                    {
                                        earliestRev = rev.boardInfo.GetVersionAsLong();
                                        nextRev = rev;
                                    }
                                }
                                else nextRev = null;
                            }
                    if (nextRev != null)
                    {
                        added.Add(nextRev);
                        EDMD.Common.AddItem(ref outRevs, nextRev);
                    }
                    lnCount++;
                    earliestRev = -1;
                }
            return outRevs;
        }

		/// <summary>
		/// Loads every message related to fileName, sorts it, and converts each one into
		/// curRevisions, which is also returned. A FATAL error from loading returns at once without
		/// converting anything. A missing baseline appends a FATAL NO_BASELINE error.
		/// </summary>
		public static cwUDTDEF.clsECADRevisions ToUDTAll(string fileName, string decimalDelimiter, ref cwUDTDEF.clsImportError[] errors, EDMDMain EDMDFile, bool rotateBottomComponents, ref cwUDTDEF.clsECADRevisions curRevisions) 
		{
            cwUDTDEF.clsECADRevisions retVal = curRevisions;
			bool hasBaseline = false;
			EDMDMain[] EDMDFiles = LoadAll(fileName, EDMDFile, retVal, decimalDelimiter, ref hasBaseline, ref errors);

            //Sort EDMDFiles revisions according to timeStamp.
            EDMDFiles = SortRevs(EDMDFiles);
            int lnErrors = 0;
            EDMDMain.rotateBottomComponents = rotateBottomComponents;

            SetDecimalDelimiter(decimalDelimiter);
			
			if(errors != null)
			{
				foreach(cwUDTDEF.clsImportError error in errors)
				{
					if(error.ErrorSeverity == cwUDTDEF.clsImportError.enumSeverity.FATAL)
					{
						return retVal;
					}
				}
			}
            if (EDMDFiles != null)
            {
                foreach (EDMDMain aFile in EDMDFiles)
                {
                    try
                    {
                        // Each file is converted into the same revision set, so the sort order
                        // decides the order in which revisions are appended.
                        aFile.ToUDT(aFile.fileName, ref retVal, ref errors);
                    }
                    catch (Exception ex)
                    {
                        // A format error triggers one retry with the other decimal separator. The
                        // delimiter is switched back before the next file, and any other
                        // exception is reported as a bad file.
                        if (typeof(System.FormatException) == ex.GetType())  //Wrong Data display in on Part in importing IDX from HyperLynx
                        {
                            // If the retry also throws, the finally block restores the delimiter
                            // and the exception leaves ToUDTAll.
                            SetDecimalDelimiter(GetOtherDelimiter(decimalDelimiter));
                            try
                            {
                                aFile.ToUDT(aFile.fileName, ref retVal, ref errors);
                            }
                            finally
                            {
                                SetDecimalDelimiter(decimalDelimiter);
                            }
                        }
                        else
                            EDMD.Common.AddItem(ref errors, cwUDTDEF.clsImportError.GetBadEDMDFileError(aFile.fileName, false));
                    }
                }
                // hasBaseline comes from loading and stays true even when the baseline was left
                // out of the list because it already exists in curRevisions.
                if (hasBaseline == false)
                {
                    lnErrors = EDMDBase.GetArrayCount(errors);
                    Array.Resize(ref errors, lnErrors + 1);
                    errors[lnErrors] = new cwUDTDEF.clsImportError(cwUDTDEF.clsImportError.enumCodes.NO_BASELINE, 1, "", "", cwUDTDEF.clsImportError.enumSeverity.FATAL);
                    lnErrors++;
                }
            }
            else if (retVal == null)
            {
                lnErrors = EDMDBase.GetArrayCount(errors);
                Array.Resize(ref errors, lnErrors + 1);
                errors[lnErrors] = new cwUDTDEF.clsImportError(cwUDTDEF.clsImportError.enumCodes.NO_BASELINE, 1, "", "", cwUDTDEF.clsImportError.enumSeverity.FATAL);
                lnErrors++;
            }

            SetDecimalDelimiter("");
            return retVal;
		}

		/// <summary>
		/// Delegates to the dataset with this message's changes and board identity, then tags the
		/// result with the archive path. Null is returned when there is no dataset.
		/// </summary>
		public cwUDTDEF.clsECADRevisions ToUDT(string fileName, ref cwUDTDEF.clsECADRevisions curVer, ref cwUDTDEF.clsImportError[] errors)
		{
            if (this.dataset != null)
            {
                cwUDTDEF.clsECADRevisions retVal = dataset.ToUDT(fileName, changes, ref curVer, ref errors, boardInfo);
                retVal.ECADLibraryFilePath = idzFileName;
                return retVal;
            }
            return null;
		}

        /// <summary>
        /// For each transaction that SetChanges dropped, the body item numbered by its change
        /// number is deleted.
        /// </summary>
        private void RemoveItems(EDMDTransaction[] removedChanges)
        {
            if (removedChanges != null)
            {
				//Root ID is empty not 'idf'
                foreach (EDMDTransaction change in removedChanges)
                    dataset.Body.DeleteItem("", change.GetChangeNumber(), true, true);

            }
        }

        /// <summary>
        /// Nothing happens unless both the new list and the current changes exist. Body items of
        /// transactions missing from the new list, as reported by Compare, are deleted, and then
        /// the change list and the process instruction's copy are replaced. A non-null process
        /// instruction of another type makes the cast throw InvalidCastException.
        /// </summary>
        public void SetChanges(EDMDTransaction[] changes)
        {
            EDMDTransaction[] removedChanges = null;
            if ((changes != null) && (this.changes != null))
            {
                if (this.changes != null)
                {
                    removedChanges = this.changes.Compare(changes);
                    RemoveItems(removedChanges);
                }
                this.changes.AbstractChanges = changes;
                if (this.dataset.ProcessInstruction != null)
                    ((EDMDProcessInstructionSendChanges)this.dataset.ProcessInstruction).Changes = changes;
            }
        }

		/// <summary>
		/// Writes this message as a baseline through SendInformation or as a change through
		/// SendChanges, under the given decimal delimiter, which is reset afterwards. The database
		/// message is created before the file is written, so it exists even if writing fails.
		/// </summary>
		public bool Save(string fileName, bool asBaseline, bool updateDatabase, Namespaces.EDMDSchemaVersion version, string decimalDelimiter, bool ignoreOptions)
		{
            EDMDMain fileSet = null;
			SendInformation sendItem = null;
			SendChanges sendChangeItem = null;
			bool retVal = false;
            string EDMDFileName = "";
            this.fileName = fileName;
            belbeLor.clsDatabase.Message msg = null;
            SetDecimalDelimiter(decimalDelimiter);
            if (asBaseline)
            {
                sendItem = new SendInformation();
                sendItem.DataSet = dataset;
                boardInfo = sendItem.DataSet.GetBoardParams();
                if (updateDatabase)
                    cwEDMDUDT.Messaging.CreateMessage(this, false, 1, out msg);
                retVal = sendItem.Save(fileName, version, ignoreOptions);
            }
            else
            {
                sendChangeItem = new SendChanges();
                sendChangeItem.id = this.id;
                sendChangeItem.DataSet = dataset;
                sendChangeItem.Changes = changes;
                // In append mode with plain files, a change or response is merged into the loaded
                // singular object and that object's file is rewritten; without one, the message
                // goes to MCAD_change.idx or MCAD_response.idx beside fileName.
                if (AppendEDMDFiles() && !SaveAsIDZ())
                {
                    if (dataset.Body.HasAcceptItem())
                    {
                        fileSet = SingularResponsesObject;
                        EDMDFileName = "MCAD_response.idx";
                    }
                    else
                    {
                        fileSet = SingularChangesObject;
                        EDMDFileName = "MCAD_change.idx";
                    }
                    if (fileSet != null)
                    {
                        // After the copy, the saved dataset and change list are the merged
                        // object's, so the file holds the earlier entries plus this one.
                        this.dataset.CopyChangesTo(ref fileSet.dataset, false);
                        sendChangeItem.DataSet = fileSet.dataset;
                        sendChangeItem.Changes = fileSet.changes;
                        fileName = fileSet.fileName;
                    }
                    else
                        fileName = Path.GetDirectoryName(fileName) + "\\" + EDMDFileName;
                }
                // The board identity is parsed again from the message id for change messages.
                boardInfo = new EDMDBoardInfo(sendChangeItem.id);
                if (updateDatabase)
                    cwEDMDUDT.Messaging.CreateMessage(this, false, 1, out msg);
                retVal = sendChangeItem.Save(fileName, version, ignoreOptions, idzFileName);
            }
            SetDecimalDelimiter("");
			return retVal;
		}

		/// <summary>
		/// Sorts the files by last write time, oldest first. The baseline, matched
		/// case-insensitively, is given tick 0 so it comes first even when it was written after the
		/// change files. Array.Sort is not stable, so files with equal times can come in any order.
		/// </summary>
		private static string[] OrderFilesByDate(string[] files, string baseLineFile)
		{
			if (files != null)
			{
				DateTime[] times = new DateTime[files.Length];
				for (int i = 0; i < files.Length;i++ )
				{
					if (files[i].ToUpper() != baseLineFile.ToUpper())
						times[i] = (new FileInfo(files[i])).LastWriteTime;
					else
                        times[i] = new DateTime(0); //baseline has to be read first.
				}
				Array.Sort(times, files);
			}
			return files;
		}

        /// <summary>
        /// Change messages are matched to a revision by RevisionID equal to the board version, such
        /// as timestamp ticks; other messages are matched by file path, ignoring case. A null set
        /// or null revision list gives false.
        /// </summary>
        private bool ExistsInUDTRevs(cwUDTDEF.clsECADRevisions revs)
        {
            bool retVal = false;

            if (revs == null)
                return false;
            //Reading from exported LDFs multiple times, causes crash
            // to fix this issue, need to check RevisionID instead of filenames.
            if (revs.Revisions == null)
                return false;
 
            foreach (cwUDTDEF.clsRevision rev in revs.Revisions)
            {
                if (MessageType == MessageTypes.Change)
                {
                    if (boardInfo != null)
                    {
						retVal = (rev.RevisionID == boardInfo.GetVersionAsLong());
                        if (retVal)
                            break;
                    }
                    
                }
                else
                {
                    if ((this.fileName != "") && (rev.ECADFilePath != ""))
                    {
                        retVal = (this.fileName.ToUpper()==rev.ECADFilePath.ToUpper());
                        if (retVal)
                            break;
                    }
                }
            }
            
            return retVal;
        }

		/// <summary>
		/// Non-.idz names are passed to LoadAll. Otherwise the .idx streams of the archive are
		/// extracted with their times and names; an archive with exactly one stream also pulls the
		/// streams of every other .idz in the same folder. The streams are loaded oldest first, and
		/// missing change items are filled by MergeChanges.
		/// </summary>
		public static EDMDMain[] LoadAllFromZip(string fileName, EDMDMain edmdFile, cwUDTDEF.clsECADRevisions curRevs, string decimalDelimiter, ref bool hasBaseline, ref cwUDTDEF.clsImportError[] errors)
		{
            EDMDMain[] retVal = null;
            EDMDMain newSet = null;
            EDMDMain baseline = null;
            DateTime[] times = null;
            DateTime[] infoFileTimes = null;
            int num = 0;
            string sFolder = Path.GetDirectoryName(fileName);
            string[] retFolders = null;
            string[] extrInfoNames = null;
            string[] newExtrInfoNames = null;

            if (!fileName.ToUpper().EndsWith("IDZ"))
            {
                return LoadAll(fileName, edmdFile, curRevs, decimalDelimiter, ref hasBaseline, ref errors);
            }

            Stream[] streams = EDMD.Zip.ExtractZipToStreams(fileName, "idx", true, ref times, ref extrInfoNames);
            int countOfNames = 0;
            if (streams != null)
            {
                countOfNames = streams.Length;
                // The times, names and streams arrays are grown by the same count and copied at
                // the same offset, so index i refers to the same entry in all three; countOfNames
                // tracks the combined length.
                if (countOfNames == 1)
                {
                    retFolders = Directory.GetFiles(sFolder, "*.idz");  //Get all files in source folder
                    if (retFolders != null)
                        foreach (string folder in retFolders)
                            if (folder.ToUpper() != fileName.ToUpper())
                            {
                                Stream[] newStreams = EDMD.Zip.ExtractZipToStreams(folder, "idx", true, ref infoFileTimes, ref newExtrInfoNames);
                                if (newStreams != null)
                                {
                                    Array.Resize(ref times, countOfNames + newStreams.Length);
                                    Array.Copy(infoFileTimes, 0, times, countOfNames, newStreams.Length);

                                    Array.Resize(ref extrInfoNames, countOfNames + newStreams.Length);
                                    Array.Copy(newExtrInfoNames, 0, extrInfoNames, countOfNames, newStreams.Length);

                                    Array.Resize(ref streams, countOfNames + newStreams.Length);
                                    Array.Copy(newStreams, 0, streams, countOfNames, newStreams.Length);

                                    //Bugfix: Call Leak
                                    infoFileTimes = null;
                                    countOfNames += newStreams.Length;
                                }
                            }

                }
            }
            else return null;

            // The names are sorted with an unsorted copy of the same times, so both sorts apply
            // the same reordering and the names stay paired with the streams.
            DateTime[] nameTimes = (DateTime[])times.Clone();
            Array.Sort(times, streams);
            Array.Sort(nameTimes, extrInfoNames);
            foreach (Stream stream in streams)
            {
                newSet = Load(extrInfoNames[num], decimalDelimiter, ref errors, stream);
                if (newSet == null)
                {
                    // Earlier entries are discarded so that errors holds only the bad-file error
                    // of this stream.
                    errors = null;
                    cwUDTDEF.clsImportError anError = cwUDTDEF.clsImportError.GetBadEDMDFileError(fileName, num == 0);
                    EDMD.Common.AddItem(ref errors, anError);
                }
                else
                {
                    // The archive path is kept so that ToUDT records it as the revision's library
                    // path.
                    newSet.idzFileName = fileName;

                    if (hasBaseline && newSet.changes == null)  //Append Customized IDF to Baseline
                    {
                        // After a baseline, only customized messages without changes are merged
                        // into it; other messages without changes are dropped.
                        if (newSet.GetEDMDFileType() == EDMDHeader.EDMDFFileType.Customized)
                            if (baseline != null)
                                baseline.dataset.Body.Merge(newSet.dataset.Body);
                    }
                    else
                    {
                        //No revision available but MD product set to "AccessDesigner".
                        if (newSet.changes == null)
                        {
                            hasBaseline = true;
                            baseline = newSet;
                            string boardName = newSet.boardInfo.boardName;
                        }
                        // Messages already present in the current revisions are skipped, so
                        // loading the same set again adds nothing.
                        if (!newSet.ExistsInUDTRevs(curRevs))
                            EDMD.Common.AddItem(ref retVal, newSet);
                    }
                }
                num += 1;
            }
            if (retVal != null)
                MergeChanges(retVal);
            return retVal;
		}
		
		/// <summary>
		/// Loads every .idx and .xml file in fileName's folder, baseline first and then by write
		/// time; .idz names go to LoadAllFromZip and a missing folder gives null. An already parsed
		/// edmdFile is used for fileName itself. A customized file is merged into the baseline,
		/// change items are filled from earlier messages, and merged change files are split in
		/// append mode.
		/// </summary>
		public static EDMDMain[] LoadAll(string fileName, EDMDMain edmdFile, cwUDTDEF.clsECADRevisions curRevs, string decimalDelimiter, ref bool hasBaseline, ref cwUDTDEF.clsImportError[] errors)
		{
            EDMDMain[] retVal = null;
			EDMDMain newSet = null;
			EDMDMain baseline = null;
			EDMDDataSetBody customized = null;
            int num = 0;

            if (fileName.ToUpper().EndsWith("IDZ"))
                return LoadAllFromZip(fileName, edmdFile, curRevs, decimalDelimiter, ref hasBaseline, ref errors);

			string sFolder = Path.GetDirectoryName(fileName);
			if (Directory.Exists(sFolder) == false)
				return null;
			string[] retFolders = Directory.GetFiles(sFolder, "*.idx");
			string[] xmlFolders = Directory.GetFiles(sFolder, "*.xml");
			if (xmlFolders != null)
				foreach (string file in xmlFolders)
					EDMD.Common.AddItem(ref retFolders, file);
			if (retFolders != null)
			{
				// fileName is passed as the baseline so that it sorts first whatever its write
				// time is.
				retFolders = OrderFilesByDate(retFolders, fileName);
				foreach (string aFile in retFolders)
				{
					if (aFile.ToUpper() == fileName.ToUpper())
					{
                        if (edmdFile != null)
                        {
                            newSet = edmdFile;
                        }
						else newSet = Load(aFile, decimalDelimiter, ref errors, null);
					}
					else 
						newSet = Load(aFile, decimalDelimiter, ref errors, null);
						//Fix EDMD3.0 Synchronize crash
					if (newSet == null) //if there is bad idx, DF doesn't show any problem report
					{
						// Earlier entries are discarded so that errors holds only the bad-file
						// error of this file.
						errors = null;
						cwUDTDEF.clsImportError anError = cwUDTDEF.clsImportError.GetBadEDMDFileError(aFile, num == 0);
						EDMD.Common.AddItem(ref errors, anError);
					}
					else if ((newSet.changes == null) && (newSet.GetEDMDFileType() == EDMDHeader.EDMDFFileType.Customized))
					{	
						newSet.MessageType = MessageTypes.Customized;
						customized = newSet.dataset.Body;
					}
					else
					{
						// A non-customized file without changes becomes the baseline; if several
						// exist, the last one read wins.
						if (newSet.changes == null)
						{
							hasBaseline = true;
							baseline = newSet;
							string boardName = newSet.boardInfo.boardName;
						}
						if (!newSet.ExistsInUDTRevs(curRevs)) //Bugfix: call to Synch again doesn't work
							EDMD.Common.AddItem(ref retVal, newSet);
					}
					num += 1;
				}
				// With an existing revision set, the merged baseline is converted again and
				// replaces revision 0, and its traces, pads, vias, filled areas and layers are
				// copied into the latest revision together with their counts, so each array and
				// its count stay consistent.
				if ((baseline != null) && (customized != null))
				{
                    baseline.dataset.Body.Merge(customized);
					if (curRevs != null)
					{
						cwUDTDEF.clsECADRevisions tempRevs = null;
                        tempRevs = baseline.ToUDT(fileName, ref tempRevs, ref errors);
                        //Doesn't Work for Migrate
                        curRevs.Revisions[0] = tempRevs.Revisions[0];
                        curRevs.latest.objECAD.Boards[0].Traces = tempRevs.Revisions[0].objECAD.Boards[0].Traces;
                        curRevs.latest.objECAD.Boards[0].nTraces = tempRevs.Revisions[0].objECAD.Boards[0].nTraces;
                        curRevs.latest.objECAD.Boards[0].Pads = tempRevs.Revisions[0].objECAD.Boards[0].Pads;
                        curRevs.latest.objECAD.Boards[0].nPads = tempRevs.Revisions[0].objECAD.Boards[0].nPads;
                        curRevs.latest.objECAD.Boards[0].Vias = tempRevs.Revisions[0].objECAD.Boards[0].Vias;
                        curRevs.latest.objECAD.Boards[0].nVias = tempRevs.Revisions[0].objECAD.Boards[0].nVias;
                        curRevs.latest.objECAD.Boards[0].FilledAreas = tempRevs.Revisions[0].objECAD.Boards[0].FilledAreas;
                        curRevs.latest.objECAD.Boards[0].nFilledAreas = tempRevs.Revisions[0].objECAD.Boards[0].nFilledAreas;

                        //Board and Layer references are passed by value, setting a BOARDs component.
                        curRevs.latest.objECAD.Layers = tempRevs.Revisions[0].objECAD.Layers;
                        curRevs.latest.objECAD.nLayers = tempRevs.Revisions[0].objECAD.nLayers;

                        //Setting BOARD to the component (for forward reference of layers) if shape exists
                        if (curRevs.latest.objECAD.Boards[0].Shape != null)
                        {
                            // The back-references let the shape reach its board and the board
                            // reach its ECAD object, and every extrusion is set to start and end
                            // on the first dielectric layer's index.
                            curRevs.latest.objECAD.Boards[0].Shape.parentComponent = curRevs.latest.objECAD.Boards[0];
                            curRevs.latest.objECAD.Boards[0].parentobjECAD = curRevs.latest.objECAD;
                            int firstDielectricIndex = EDMDMain.GetFirstDielectricLayer(curRevs.latest.objECAD.Layers);

                            foreach (cwUDTDEF.clsExtrusion extrusion in curRevs.latest.objECAD.Boards[0].Shape.Extrusions)
                            {
                                extrusion.zMinLayer = firstDielectricIndex;
                                extrusion.zMaxLayer = firstDielectricIndex;
                            }
                        }
					}
				}
			}

            //Appending Changes Data Exported From Synthesize Layout Netlist DataBase Missing
            if (retVal != null)
            {
                // MergeChanges runs before the split, so each split piece is copied from a body
                // whose change items are already filled.
                MergeChanges(retVal);
                retVal = GetSplitChangesFromArray(retVal);
            }

			return retVal;
		}


        /// <summary>
        /// In append mode with plain files, returns the first message without changes followed by
        /// the split pieces of the singular change object and then those of the singular response
        /// object. Other messages with changes are not in the result. In every other mode the input
        /// array is returned unchanged.
        /// </summary>
        private static EDMDMain[] GetSplitChangesFromArray(EDMDMain[] revArray)
        {
            EDMDMain[] outValues = null;
            EDMDMain[] splitValues = null;
            if (AppendEDMDFiles() && !SaveAsIDZ())
            {
                GetSingularFileObjects(revArray);
                foreach (EDMDMain item in revArray)
                {
                    if (item.changes == null)
                    {
                        EDMD.Common.AddItem(ref outValues, item);
                        break;
                    }
                }
                if (SingularChangesObject != null)
                {
                    splitValues = SingularChangesObject.GetSplitRevisions();
                    if (splitValues != null)
                        foreach (EDMDMain rev in splitValues)
                            EDMD.Common.AddItem(ref outValues, rev);
                }
                if (SingularResponsesObject != null)
                {
                    splitValues = SingularResponsesObject.GetSplitRevisions();
                    if (splitValues !=  null)
                        foreach (EDMDMain rev in splitValues)
                            EDMD.Common.AddItem(ref outValues, rev);
                }
            }
            else return revArray;
            return outValues;
        }

        /// <summary>
        /// Index 0 is skipped because it holds the baseline after sorting. For each later message,
        /// every change item missing from its own body is copied from the nearest earlier message
        /// that has it. For example, an item missing in message 3 but present in messages 1 and 2
        /// is copied from message 2. Messages are filled in order, so items carry forward from one
        /// message to the next.
        /// </summary>
        private static void MergeChanges(EDMDMain[] revisions)
        {
            int num2;
            int num = 1;
            while (num < revisions.Length)
            {
                if (revisions[num].changes != null)
                    foreach (EDMDTransaction trchanges in revisions[num].changes.AbstractChanges)
                        foreach (EDMDChange chg in trchanges.Change)
                        {
                            if (revisions[num].dataset.Body.ChangeExistsInDataSet(chg) == false)
                            {
                                for (num2 = num - 1; num2 >= 0; num2--)
                                {
                                    if (revisions[num2].dataset.Body.ChangeExistsInDataSet(chg) == true)
                                    {
                                        revisions[num2].dataset.Body.CopyCompleteItemTo(chg, ref revisions[num].dataset.Body, false);
                                        break;
                                    }
                                }
                            }
                        }
                num += 1;
            }
        }
        
        //Find LAYER_TYPE where the index of the first substrate in stackup occurs.
        private static int GetFirstDielectricLayer(cwUDTDEF.clsLayer[] layers)
        {
            // Returns the array index of the first DIELECTRIC layer; for copper, dielectric,
            // copper this is 1. A null array or a stack without a dielectric layer also gives 0,
            // the same value as a dielectric first layer.
            int index = 0;
            if (layers != null)
            {
                foreach (cwUDTDEF.clsLayer lyr in layers)
                {
                    if (lyr.type == cwUDTDEF.clsLayer.layerType.DIELECTRIC)
                        return index;
                    ++index;
                }

            }
            return 0;
        }

		/// <summary>
		/// Reads one file, or inStream when given, first as SendInformation. A dataset with changes
		/// is rewrapped as SendChanges and takes the change path; when the SendInformation read
		/// gives null, SendChanges is read instead. Any exception appends a bad-file error and
		/// returns null, and null is also returned when neither reader gives data.
		/// </summary>
		public static EDMDMain Load(string fileName, string decimalDelimiter, ref cwUDTDEF.clsImportError[] errors, Stream inStream)
		{
			EDMDMain retVal = new EDMDMain();
            EDMDMain outVal = null;
            long previousId = 0;

            SetDecimalDelimiter(decimalDelimiter);
			try
			{
                retVal.fileName = fileName;
				SendInformation information = null;
				SendChanges changes = null;

                // A supplied stream, such as an archive entry, is read instead of the named file,
                // and fileName is then only recorded on the result.
                if (inStream != null)
                    information = SendInformation.Load(inStream, ref Version);
                else 
                    information = SendInformation.Load(fileName, ref Version);

                if ((information != null) && (information.DataSet.HasChanges()))
				{
					changes = new SendChanges(information);
					information = null;
				}
				
                if (information != null)
				{
					retVal.MessageType = EDMDMain.MessageTypes.Baseline;
					retVal.dataset = information.DataSet;
					
					if (retVal.dataset != null)
					{
						// Even a file read as SendInformation can yield changes from its dataset;
						// it is then labelled Response when its body has an accept item and Change
						// otherwise.
						retVal.changes = retVal.dataset.GetChanges(ref previousId);

						if (retVal.dataset.Body != null)
						{
							retVal.boardInfo = retVal.dataset.GetBoardParams();

							if (retVal.changes != null)
							{
                                if (retVal.dataset.Body.HasAcceptItem())
                                    retVal.MessageType = EDMDMain.MessageTypes.Response;
                                else retVal.MessageType = EDMDMain.MessageTypes.Change;
							}
						}
					}
                    outVal = retVal;
				}
				else 
				{
                    if (changes == null)
                    {
                        if (inStream != null)
                            changes = SendChanges.Load(inStream, ref Version);
                        else
                            changes = SendChanges.Load(fileName, ref Version);
                    }
					if (changes != null)
					{
						retVal.MessageType = EDMDMain.MessageTypes.Change;
						retVal.dataset = changes.DataSet;
						retVal.changes = changes.Changes;
                        retVal.id = changes.id;
                        // The board identity of a change message is parsed from its id.
                        retVal.boardInfo = new EDMDBoardInfo(changes.id);

                        if ((retVal.dataset != null) && (retVal.dataset.Body != null))
                            if (retVal.dataset.Body.HasAcceptItem())
                                retVal.MessageType = EDMDMain.MessageTypes.Response;
                        outVal = retVal;
					}
				}
                SetDecimalDelimiter("");
			}
			catch
			{
				// The bad-file error is appended after any earlier entries, unlike the reset done
				// by LoadAll and LoadAllFromZip.
				int num = EDMDBase.GetArrayCount(errors);
				Array.Resize(ref errors, num + 1);
				errors[num] = cwUDTDEF.clsImportError.GetBadEDMDFileError(fileName, true);
				num++;
				return null;
			}
            // A customized header overrides the Baseline, Change or Response label set above.
            if ((outVal != null) && (outVal.GetEDMDFileType() == EDMDHeader.EDMDFFileType.Customized))
            {
                outVal.MessageType = EDMDMain.MessageTypes.Customized;
            }
			return outVal;
		}

        
	}
}
