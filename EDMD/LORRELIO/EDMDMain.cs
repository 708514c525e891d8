using System;
using System.IO;
using System.Xml.Serialization;
using System.Collections;
using System.Windows.Forms;
using System.Collections.Generic;
using cwUDTDEF;
using belbeLor;
using cwOPTDEF;
using cwLanguage;

namespace LORRELIO
{
    /// <summary>
    /// Class describing the main EDMD object containing changes and an EDMD dataset.
    /// </summary>
    public class EDMDMain
    {
        public string fileName = ""; //Transient the location of the EDMD file on disk
        public string idzFileName = "";
        /// <summary>The time of the archive's entry the file was read from (LoadAllFromZip), as fileName is not on disk.</summary>
        public DateTime entryTime;
        public EDMDChanges changes;
        public EDMDDataSet dataset;
        public EDMDMain.EDMDBoardInfo boardInfo;
        public string MessageType = "New";
        public string id = "";
        public static EDMDMain SingularChangesObject
        {
            get
            {
                if (AppendEDMDFiles() && !SaveAsIDZ())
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
        public static EDMDMain SingularResponsesObject
        {
            get
            {
                if (AppendEDMDFiles() && !SaveAsIDZ())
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
        public static int RoundAccuracy = 6;
        public static Namespaces.EDMDSchemaVersion Version = Namespaces.EDMDSchemaVersion.v30; //Always save the Namespace we are using
        public static bool rotateBottomComponents = false; //Reverses the direction of components mounted on the bottom in the 2D5 output
        private static EDMDMain mSingularChangesObject = null;
        private static EDMDMain mSingularResponsesObject = null;
        public static bool HasIDXFile = false;
        public static bool ReloadIDX = false;
        public static Dictionary<int, Double[]> IDXLayerVsLowerAndUpperBoundMap = null;


        /// <summary>
        /// Breaks up Changes into Revisions
        /// </summary>
        /// <returns>EDMDMain[]</returns>
        public EDMDMain[] GetSplitRevisions()
        {
            EDMDMain[] idxFiles = null;
            EDMDMain tmp = null;

            // A single group means the file holds one revision, so this object is returned
            // unchanged.
            EDMDChanges[] cgs = GetSplitChanges();
            if (cgs != null)
            {
                if (cgs.Length == 1)
                {
                    return new EDMDMain[] { this };
                }
                foreach (EDMDChanges cg in cgs)
                {
                    tmp = new EDMDMain();
                    tmp.boardInfo = new EDMDBoardInfo(boardInfo.prefix + "::" + boardInfo.boardName + "::0");
                    // The timestamp of the split revision comes from the first change of its first
                    // transaction; this assumes every group has at least one transaction holding
                    // at least one change.
                    tmp.boardInfo.SetTimestampFromTicks(cg.AbstractChanges[0].Change[0].GetVersionFromHistory(0));
                    tmp.fileName = fileName;
                    tmp.id = tmp.boardInfo.ToString();
                    tmp.MessageType = MessageType;
                    tmp.changes = cg;
                    tmp.dataset = new EDMDDataSet();
                    tmp.dataset.Body = new EDMDDataSetBody(dataset.Body);
                    tmp.dataset.ProcessInstruction = new EDMDProcessInstructionSendChanges(cg.AbstractChanges[0].Actor, cg.AbstractChanges);
                    tmp.dataset.Header = dataset.Header;
                    foreach (EDMDTransaction tran in cg.AbstractChanges)
                    {
                        foreach (EDMDChange change in tran.Change)
                        {
                            // Each split revision gets a copy of the source body plus every item
                            // its own changes refer to.
                            dataset.Body.CopyCompleteItemTo(change, ref tmp.dataset.Body, true);
                        }
                    }
                    EDMD.Common.AddItem(ref idxFiles, tmp);

                }
            }
            if (idxFiles == null)
            {
                idxFiles = new EDMDMain[] { this };
            }

            return idxFiles;
        }

        /// <summary>
        /// Breaks up the Changes into objects based on the id
        /// </summary>
        /// <returns></returns>
        public EDMDChanges[] GetSplitChanges()
        {
            EDMDChanges[] splitChanges = null;
            EDMDChanges tmp = null;
            Hashtable ht = new Hashtable();

            string prefix = "";

            if (changes != null && changes.AbstractChanges != null)
            {
                foreach (EDMDTransaction tran in changes.AbstractChanges)
                {
                    // Transactions are grouped by id prefix; prefixes are set from the file name
                    // by SetTransactionIdPrefixes, so each group matches one saved revision file.
                    prefix = tran.GetIdPrefix();
                    if (ht.ContainsKey(prefix))
                    {
                        tmp = (EDMDChanges)ht[prefix];
                    }
                    else
                    {
                        tmp = new EDMDChanges();
                        ht.Add(prefix, tmp);
                    }

                    EDMD.Common.AddItem(ref tmp.AbstractChanges, tran);
                }
            }

            if (ht != null && ht.Count > 0)
            {
                foreach (object obj in ht.Values)
                {
                    EDMD.Common.AddItem(ref splitChanges, (EDMDChanges)obj);
                }
                // The order of the groups follows the Hashtable's enumeration, which need not
                // match the order of the transactions.
                ht.Clear();
            }

            return splitChanges;
        }

        /// <summary>
        /// Checks to see if changes exist with a certain prefix
        /// </summary>
        /// <param name="prefix"></param>
        /// <returns></returns>
        public bool HasChangesWithPrefix(string prefix)
        {
            bool val = false;

            if (changes != null && changes.AbstractChanges != null)
            {
                foreach (EDMDTransaction tran in changes.AbstractChanges)
                {
                    if (tran.id.StartsWith(prefix))
                    {
                        val = true;
                        break;
                    }
                }
            }

            return val;
        }

        /// <summary>
        /// Gets the singular objects from a list of edmd objects
        /// </summary>
        /// <param name="idxFiles"></param>
        public static void GetSingularFileObjects(EDMDMain[] idxFiles)
        {
            SingularChangesObject = null;
            SingularResponsesObject = null;
            if (AppendEDMDFiles() && !SaveAsIDZ() && idxFiles != null)
            {
                foreach (EDMDMain edmdmain in idxFiles)
                {
                    if (edmdmain.changes != null)
                    {
                        if (edmdmain.dataset.Body.HasAcceptItem())
                        {
                            SingularResponsesObject = edmdmain;
                        }
                        else
                        {
                            SingularChangesObject = edmdmain;
                        }
                    }
                }
            }
        }
        public EDMDHeader.EDMDFFileType GetEDMDFileType()
        {
            if (dataset != null && dataset.Header != null)
                return dataset.Header.GetEDMDFileType();
            else return EDMDHeader.EDMDFFileType.NotSpecified;
        }
        private static string BuildFolder(string folder, string boardName, bool create)
        {
            string newBoardName = boardName;
            string newfolder = "";
            // This is a list of all cheracters that not allowed in file names on a windows system
            if (newBoardName == "")
            {
                newfolder = folder;
            }
            else
            {
                if (newBoardName.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0)
                {
                    char[] invalidCharacters = Path.GetInvalidFileNameChars();
                    foreach (char character in invalidCharacters)
                    {
                        newBoardName = newBoardName.Replace(character.ToString(), "");
                    }
                }
            }

            if (newfolder == "")
                newfolder = folder.TrimEnd(Path.DirectorySeparatorChar) + Path.DirectorySeparatorChar + newBoardName;

            if (create && !Directory.Exists(newfolder))
            {
                Directory.CreateDirectory(newfolder);
            }
            return newfolder;
        }

        private static bool IsComplete(cwUDTDEF.clsRevision rev)
        {
            if (rev.GetRevisionStatus(false) != cwUDTDEF.clsRevision.RevisionStatus.Pending)
            {
                if (rev.Owner == cwUDTDEF.clsRevision.RevisionOwner.MCAD)
                    return true;
            }

            return false;
        }

        public static bool IsEDMDFile(string fileName)
        {
            if (fileName == "")
                return false;

            string ext = Path.GetExtension(fileName);
            if (ext == "")
                return false;

            return (ext.ToUpper() == ".XML" || ext.ToUpper() == ".IDX" || ext.ToUpper() == ".IDZ");
        }
        private static bool ExistsOnDisk(string folderName, string MCADfilename, cwUDTDEF.clsRevision rev, bool isBaseline)
        {
            string crevFile = "";

            if (IsEDMDFile(rev.ECADFilePath))
            {
                crevFile = rev.ECADFilePath;
            }

            if (AppendEDMDFiles() && !SaveAsIDZ())
            {
                if (MCADfilename.ToUpper().Contains("RESPONSE"))
                {
                    // In append mode the shared files always exist, so a revision counts as
                    // present only if a transaction with its file-name prefix is found in the
                    // loaded shared object (for a response without an accept item, which Save
                    // writes to the change file, the changes object).
                    return (SingularResponsesObject != null && SingularResponsesObject.HasChangesWithPrefix(MCADfilename))
                        || (SingularChangesObject != null && SingularChangesObject.HasChangesWithPrefix(MCADfilename));
                }
                else if (!MCADfilename.ToUpper().Contains("BASELINE"))
                {
                    return SingularChangesObject != null && SingularChangesObject.HasChangesWithPrefix(MCADfilename);
                }
            }
            if (crevFile != "" && crevFile.ToUpper().Contains("RESPONSE"))
            {
                return CheckFileExists(crevFile, rev.ECADLibraryFilePath);
            }
            else
            {
                if (rev.Owner == cwUDTDEF.clsRevision.RevisionOwner.MCAD)
                {
                    if (isBaseline && crevFile != "")
                    {
                        return CheckFileExists(crevFile, rev.ECADLibraryFilePath);
                    }
                    else
                    {
                        return CheckFileExists(folderName + Path.DirectorySeparatorChar + MCADfilename, rev.ECADLibraryFilePath);
                    }
                }
                else
                {
                    if (crevFile == "")
                    {
                        return CheckFileExists(folderName + Path.DirectorySeparatorChar + MCADfilename, rev.ECADLibraryFilePath);
                    }

                    else
                    {
                        return CheckFileExists(crevFile, rev.ECADLibraryFilePath);
                    }
                }
            }
        }
        public static bool CheckFileExists(string fileName, string zipfileName)
        {
            if (zipfileName == "" || IsEDMDFile(zipfileName) == false)
            {
                // When no archive path is given, it is derived from the current options, which may
                // also change the file name.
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
                    return File.Exists(zipfileName);
                }
            }
            else
            {
                if (SaveAsIDZ())
                {
                    return File.Exists(zipfileName);
                }
                else
                {
                    return File.Exists(fileName);
                }
            }
        }
        /// <summary>
        /// This section determines whether any revision sets in our Structure are Pending
        /// </summary>
        /// <param name="folderName"></param>
        /// <param name="objRevs"></param>

        public static bool PendingSync(string folderName, string extName, cwUDTDEF.clsECADRevisions objRevs)
        {
            //
            // This function iterates through all revisions in objRevs to see if a Conversion via UDT-EDMD.dll
            // is required. The conversion in Protel DXP AddIn is needed when new tracking
            // revisions are added. This is determined by comparing revisions (except most current), base on letter of
            // alphabet against the number of xml objects in the specified folder(s).  The folder(s) in this case could reside on both the
            // Sender and Receiver Computers.
            //
            string boardName = "";
            string resultFolderName = "";
            string msgType = "";
            string appendStr = "";

            if (objRevs != null)
            {
                boardName = objRevs.BoardName;
                for (int revisionStatusCounter = 0; revisionStatusCounter < objRevs.Revisions.Length; revisionStatusCounter++)
                {
                    // A synchronised revision ends the scan, so revisions after it are never
                    // checked.
                    if (objRevs.Revisions[revisionStatusCounter].GetRevisionStatus(false) == cwUDTDEF.clsRevision.RevisionStatus.Synchronised)
                    {
                        return false;
                    }

                    if (RevisionExistsOnDisk(folderName, extName, boardName, objRevs, revisionStatusCounter, out appendStr, out msgType, out resultFolderName) == false)
                    {
                        return true;
                    }
                }
            }
            return false;
        }
        public static bool RevisionExistsOnDisk(string folderName, string extName, string boardName, cwUDTDEF.clsECADRevisions objRevs, int revNo, out string appendStr, out string msgType, out string boardFolderName)
        {
            string crevFileFolder = "";
            string crevFile = objRevs.Revisions[0].ECADFilePath;
            string specifiedFileName = "";
            if (IsEDMDFile(objRevs.Revisions[0].ECADLibraryFilePath))
            {
                specifiedFileName = objRevs.Revisions[0].ECADLibraryFilePath;
            }
            else
            {
                specifiedFileName = objRevs.Revisions[0].ECADFilePath;
            }
            // Having a plain idx file turns off archive saving for this session, as seen in
            // SaveAsIDZ.
            HasIDXFile = IsEDMDFile(specifiedFileName) && !IsIDZFile(specifiedFileName);

            if (crevFile != "")
                crevFile = Path.GetDirectoryName(crevFile);

            cwUDTDEF.clsRevision rev = objRevs.Revisions[revNo];

            msgType = "";
            appendStr = "";
            boardFolderName = "";

            if (extName == "")
                extName = ".idx";
            if (!extName.StartsWith("."))
                extName = "." + extName;

            // determine file membership based on Utd scheme
            appendStr = "";
            if (revNo == 0)
            {
                //
                // If revNo is 0, we always put the data in the MCAD_baseline file
                //
                appendStr = "MCAD_baseline";
                msgType = "New";
            }
            else if (rev.Owner == cwUDTDEF.clsRevision.RevisionOwner.MCAD)
            {
                //If this is an ECAD response and it was already converted to a ECADResponse.idx file, do not convert it again
                if (rev.GetRevisionStatus(false) == cwUDTDEF.clsRevision.RevisionStatus.Pending)
                {
                    return true;
                }

                //
                // If Revisions.Owner is 0 (MCAD) we can assign the data to an MCAD_response file
                // The time of the conversion will be the timestamp
                //
                if (objRevs.SourceFormat == cwUDTDEF.clsECADRevisions.eSourceFormat.EDMD_v4idx)
                {
                    string crevName = System.IO.Path.GetFileNameWithoutExtension(objRevs.ECADFilePath);
                    int idx = crevName.LastIndexOf("_BASELINE_");
                    if (idx != -1)
                        crevName = crevName.Substring(0, idx);
                    // The timestamp gives each response file a unique name, for example
                    // BOARD_RESPONSE_20240101T120000.
                    appendStr = crevName + "_RESPONSE_" + System.DateTime.Now.ToString("yyyyMMddTHHmmss");
                }
                else
                {
                    appendStr = "MCAD_response";
                    appendStr = appendStr + revNo.ToString();
                }

                msgType = "Response";
            }
            else
            {
                //
                // If Revisions.Owner is 1 (ECAD) we must assign the changes to an MCAD_change file
                // The time of the conversion will be the timestamp
                //
                if (objRevs.SourceFormat == cwUDTDEF.clsECADRevisions.eSourceFormat.EDMD_v4idx)
                {
                    string crevName = System.IO.Path.GetFileNameWithoutExtension(objRevs.ECADFilePath);
                    int idx = crevName.LastIndexOf("_BASELINE_");
                    if (idx != -1)
                        crevName = crevName.Substring(0, idx);
                    appendStr = crevName + "_INCREMENT_" + System.DateTime.Now.ToString("yyyyMMddTHHmmss");
                }
                else
                {
                    appendStr = "MCAD_change";
                    appendStr = appendStr + revNo.ToString();
                }
                msgType = "Change";
            }

            appendStr = appendStr + extName;

            // use the existing folder if that is given
            if (rev.ECADFilePath != "")
            {
                try
                {
                    crevFileFolder = System.IO.Path.GetDirectoryName(rev.ECADFilePath);
                    if (System.IO.Directory.Exists(crevFileFolder) && IsEDMDFile(rev.ECADFilePath))
                        folderName = crevFileFolder;
                }
                catch { };
            }
            else if (crevFile != "")
            {
                folderName = crevFile;
                crevFileFolder = crevFile;
            }

            //
            // Create a folder for the possibly multiple boards
            // passed us as part of this Structure
            // 
            if (boardName == "")
            {
                boardName = objRevs.Revisions[revNo].objECAD.Boards[0].Name;
            }

            // The board subfolder is added only when the folder was not taken from the revision's
            // own path; otherwise the board name would be nested twice.
            if (folderName != crevFileFolder) //When we use SyncFolder, there was not enough checking to make sure folderName was for sure the board folder at this point
            {
                folderName = BuildFolder(folderName, boardName, true);
            }
            boardFolderName = folderName;
            //
            // Return the result 
            //
            return ExistsOnDisk(folderName, appendStr, rev, revNo == 0);
        }
        private void SetTransactionIdPrefixes(string prefix)
        {
            if (AppendEDMDFiles() && !SaveAsIDZ() && (dataset.ProcessInstruction != null && dataset.ProcessInstruction.GetType() == typeof(EDMDProcessInstructionSendChanges)))
            {
                ((EDMDProcessInstructionSendChanges)dataset.ProcessInstruction).SetTransactionPrefix(prefix);
            }
        }
        public static cwUDTDEF.clsRevision[] GetRevisionsToBeSaved(string folderName, string extName, cwUDTDEF.clsECADRevisions objRevs,
            EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits,
            Namespaces.EDMDSchemaVersion version, string decimalDelimiter, bool rotateBottomComponents, out EDMDMain[] EDMDRevs, bool ignoreBoardExtrusions = false)
        {
            cwUDTDEF.clsRevision[] users = null;
            EDMDMain newRev = null;
            string appendstr = "";
            string boardName = "";
            long RevIDPrevChange = 0;
            int instanceCountPrevChanges = 0;
            string msgType = "";
            string boardFolderName = "";

            //always reset back to null if we call this function
            EDMDRevs = null;

            boardName = objRevs.BoardName;

            // Check to see if there are existing edmd changes in this idx file		
            if (AppendEDMDFiles() && !SaveAsIDZ())
            {
                //Loading
                bool hasBaseline = false;
                string lastECADChangeFile = "";
                cwUDTDEF.clsImportError[] errors = null;

                if (!IsEDMDFile(objRevs.Revisions[0].ECADFilePath))
                {
                    // The shared files are loaded first so that ExistsOnDisk can check the
                    // transaction prefixes against them.
                    LoadAll(folderName + Path.DirectorySeparatorChar + boardName + Path.DirectorySeparatorChar + "MCAD_Baseline.idx", null, null, decimalDelimiter, ref hasBaseline, ref errors, ref lastECADChangeFile);
                }
                else
                {
                    if (objRevs.nRevisions > 0)
                        LoadAll(objRevs.Revisions[0].ECADFilePath, null, null, decimalDelimiter, ref hasBaseline, ref errors, ref lastECADChangeFile);
                }
            }

            //
            // These are the file extensions of interest
            //
            if (extName == "")
                extName = ".idx";

            if (!extName.StartsWith("."))
                extName = "." + extName;

            // determine file membership based on Utd scheme
            for (int revNo = 0; revNo < objRevs.Revisions.Length; revNo++)
            {
                //Determine if we should convert once more
                if (RevisionExistsOnDisk(folderName, extName, boardName, objRevs, revNo, out appendstr, out msgType, out boardFolderName) == false)
                {
                    //Force a unique ID
                    if (objRevs.Revisions[revNo].RevisionID == 0)
                    {
                        //"For some reason the RevisionID is not set to System.DateTime.GetTicks(), the RevisionID is having its value set somewhere else... but I can confirm that it is 0 here."
                        objRevs.Revisions[revNo].RevisionID = RevIDPrevChange + instanceCountPrevChanges;
                    }

                    // Change ids are taken from the earlier revisions so that the id prefix
                    // matches the revision id.
                    if (msgType == "Change")
                        objRevs.SetIdsFromPreviousRevisions(objRevs.Revisions[revNo]);

                    //Make Namespace dynamic on scopes - MCADSYSTEM in the Header is always correct for EDMDTransactions with 'MCADSYSTEM' as scope
                    string scope = EDMDMain.MessageTypes.GetSystemScopeFromMessageType(msgType);

                    if (objRevs.Revisions[0].Owner == cwUDTDEF.clsRevision.RevisionOwner.ECAD)
                        scope = "MCADSYSTEM"; // Always MCAD on ECAD Baseline

                    //Converted in memory
                    if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project == true)
                    {
                        if (objRevs.Revisions[0].Owner == cwUDTDEF.clsRevision.RevisionOwner.MCAD)
                            objRevs.Revisions[revNo].EDMDChangeSystem = objRevs.Revisions[0].EDMDChangeSystem;
                        newRev = FromUDT(boardName, objRevs, revNo, units, angUnits, scope, version, decimalDelimiter, rotateBottomComponents, msgType, ignoreBoardExtrusions);
                    }
                    else
                    {
                        newRev = FromUDT(boardName, objRevs, revNo, units, angUnits, scope, version, decimalDelimiter, rotateBottomComponents);
                    }

                    // Apply Incremental InstanceId's
                    instanceCountPrevChanges = newRev.dataset.Body.GetInstanceCount();
                    RevIDPrevChange = objRevs.Revisions[revNo].RevisionID;
                    //
                    // We'll need this message type when saving our files
                    //
                    newRev.MessageType = msgType;

                    newRev.fileName = boardFolderName + Path.DirectorySeparatorChar + appendstr;
                    // The file name becomes the transaction prefix, which GetSplitChanges later
                    // uses to split the shared file.
                    newRev.SetTransactionIdPrefixes(appendstr);

                    if (SaveAsIDZ())
                    {
                        if (IsIDZFile(objRevs.Revisions[0].ECADLibraryFilePath) && AppendEDMDFiles())
                        {
                            newRev.idzFileName = objRevs.Revisions[0].ECADLibraryFilePath;
                            objRevs.Revisions[revNo].ECADLibraryFilePath = objRevs.Revisions[0].ECADLibraryFilePath;
                        }
                        else
                        {
                            newRev.idzFileName = GetFilenameFromOptions(newRev.fileName);
                            objRevs.Revisions[revNo].ECADLibraryFilePath = newRev.idzFileName;
                        }
                    }
                    objRevs.Revisions[revNo].ECADFilePath = newRev.fileName;

                    // Add it to our list of revisions
                    EDMD.Common.AddItem<EDMDMain>(ref EDMDRevs, newRev);
                    EDMD.Common.AddItem<cwUDTDEF.clsRevision>(ref users, objRevs.Revisions[revNo]);
                }
            }

            return users;
        }
        public static bool IsIDZFile(string fileName)
        {
            if (fileName == "")
                return false;

            return fileName.ToUpper().EndsWith(".IDZ");
        }
        public static bool Save(string folderName, string extName, cwUDTDEF.clsECADRevisions objRevs,
            EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits,
            Namespaces.EDMDSchemaVersion version, string decimalDelimiter, bool rotateBottomComponents, bool ignoreOptions, out string outFolderName)
        {
            EDMDMain newRev = null;
            string appendStr = "";
            bool bSuccess = true;
            string boardName = "";
            long RevIDPrevChange = 0;
            int instanceCountPrevChanges = 0;
            string msgType = ""; //+10/04/2012

            //
            // These are the file extensions of interest
            //
            if (extName == "")
                extName = ".idx";

            if (!extName.StartsWith("."))
                extName = "." + extName;

            // determine file membership based on Utd scheme
            for (int revNo = 0; revNo < objRevs.Revisions.Length; revNo++)
            {
                if (revNo == 0)
                {
                    //
                    // If revNo is 0, we always put the data in the MCAD_baseline file
                    //
                    appendStr = "MCAD_baseline";
                    msgType = "New";//+10/04/2012
                }
                else if (objRevs.Revisions[revNo].Owner == cwUDTDEF.clsRevision.RevisionOwner.MCAD)
                {
                    //
                    // If Revisions.Owner is 0 (MCAD) we can assign the data to an MCAD_response file
                    // The time of the conversion will be the timestamp
                    //

                    appendStr = "MCAD_response";
                    appendStr = appendStr + revNo.ToString();
                    msgType = "Response"; //+10/04/2012
                }
                else
                {
                    //
                    // If Revisions.Owner is 1 (ECAD) we must assign the changes to an MCAD_change file
                    // The time of the conversion will be the timestamp
                    //

                    appendStr = "MCAD_change";
                    appendStr = appendStr + revNo.ToString();
                    msgType = "Change"; //+10/04/2012
                }

                appendStr += extName;

                // use the existing folder if that is given
                if (boardName == "")
                {
                    boardName = objRevs.BoardName;
                    if (boardName == "")
                    {
                        boardName = objRevs.Revisions[revNo].objECAD.Boards[0].Name;
                    }
                    folderName = BuildFolder(folderName, boardName, true);
                }

                if (ExistsOnDisk(folderName, appendStr, objRevs.Revisions[revNo], (revNo == 0)) == false)
                {
                    //Force a unique ID
                    if (objRevs.Revisions[revNo].RevisionID == 0)
                        objRevs.Revisions[revNo].RevisionID = RevIDPrevChange + instanceCountPrevChanges;

                    if (msgType == "Change")//When saving Change, the ID prefix needs to match up with the Revision ID
                        objRevs.SetIdsFromPreviousRevisions(objRevs.Revisions[revNo]);

                    //Converted in memory
                    newRev = FromUDT(boardName, objRevs, revNo, units, angUnits, EDMDMain.MessageTypes.GetSystemScopeFromMessageType(msgType), version, decimalDelimiter, rotateBottomComponents);


                    // Apply Incremental InstanceId's
                    instanceCountPrevChanges = newRev.dataset.Body.GetInstanceCount();
                    RevIDPrevChange = objRevs.Revisions[revNo].RevisionID;

                    //
                    // We'll need this message type when saving our files
                    //
                    newRev.MessageType = msgType;

                    //
                    // Save to file
                    //
                    if (bSuccess)
                        bSuccess = newRev.Save(folderName + Path.DirectorySeparatorChar + appendStr, (revNo == 0), true, version, decimalDelimiter,ignoreOptions);
                }

            }
            outFolderName = folderName;

            switch (cwOPTDEF.clsOptions.Instance.EDMDExportVersion)
            {
                case 0:
                    objRevs.SourceFormat = cwUDTDEF.clsECADRevisions.eSourceFormat.EDMD_v3xml;
                    break;
                case 1:
                    objRevs.SourceFormat = cwUDTDEF.clsECADRevisions.eSourceFormat.EDMD_v3idx;
                    break;
                case 2:
                    objRevs.SourceFormat = cwUDTDEF.clsECADRevisions.eSourceFormat.EDMD_v4idx;
                    break;
                default:
                    objRevs.SourceFormat = cwUDTDEF.clsECADRevisions.eSourceFormat.EDMD_v3idx;
                    break;
            }

            return bSuccess;
        }
        public static string GetFileExtensionFromOptions()
        {
            if (SaveAsIDZ() == false)
            {
                return ".idx";
            }
            else
            {
                return ".idz";
            }
        }
        public static string GetFilenameFromOptions(string fileName)
        {
            if (GetFileExtensionFromOptions() == ".idz")
            {
                // In append mode the archive is named after the folder, so all writes in a session
                // go into the same archive.
                if (AppendEDMDFiles())//Multiple idz files happen when appending on direct-link path, so this will keep the same name throughout the session
                    return Path.GetDirectoryName(fileName) + Path.DirectorySeparatorChar + Path.GetFileName(Path.GetDirectoryName(fileName)) + ".idz";
                else
                    return Path.GetDirectoryName(fileName) + Path.DirectorySeparatorChar + Path.GetFileNameWithoutExtension(fileName) + ".idz";
            }
            string creator = DetermineCreatorFromIDXFile(fileName);
            if (AppendEDMDFiles() && (Path.GetFileName(fileName).ToUpper().StartsWith("MCAD_") || (Path.GetFileName(fileName).IndexOf("_INCREMENT", System.StringComparison.InvariantCultureIgnoreCase) >= 0 && creator.Equals("SOLIDWORKS", System.StringComparison.InvariantCultureIgnoreCase)) || (Path.GetFileName(fileName).IndexOf("_RESPONSE", System.StringComparison.InvariantCultureIgnoreCase) >= 0 && creator.Equals("SOLIDWORKS", System.StringComparison.InvariantCultureIgnoreCase))))
            {
                if (Path.GetFileName(fileName).ToUpper().StartsWith("MCAD_RESPONSE"))
                {
                    return Path.GetDirectoryName(fileName) + Path.DirectorySeparatorChar + "MCAD_response" + ".idx";
                }
                else if (Path.GetFileName(fileName).ToUpper().StartsWith("MCAD_CHANGE"))
                {
                    return Path.GetDirectoryName(fileName) + Path.DirectorySeparatorChar + "MCAD_change" + ".idx";
                }
                else
                {
                    if (Path.GetFileName(fileName).IndexOf("_RESPONSE", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
                        return Path.GetDirectoryName(fileName) + Path.DirectorySeparatorChar + fileName + "_RESPONSE_" + System.DateTime.Now.ToString("yyyyMMddTHHmmss");
                    else if (Path.GetFileName(fileName).IndexOf("_INCREMENT", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
                        return Path.GetDirectoryName(fileName) + Path.DirectorySeparatorChar + fileName + "_INCREMENT_" + System.DateTime.Now.ToString("yyyyMMddTHHmmss");
                    return fileName;
                }
            }
            else
            {
                return fileName;
            }
        }

        public static bool AppendEDMDFiles()
        {
            // Append mode needs the option set to 1 and any export version other than 0.
            return (cwOPTDEF.clsOptions.Instance.EDMDChangeFiles == 1) && (cwOPTDEF.clsOptions.Instance.EDMDExportVersion != 0);
        }
        public static bool SaveAsIDZ()
        {
            // An existing plain idx file overrides the option to save as an archive.
            return cwOPTDEF.clsOptions.Instance.EDMDFileFormat == (int)cwOPTDEF.FileFormatOption.eIDZ && HasIDXFile == false;
        }
        public static void SetExternalLocation(string fileName, string extFilename, bool isMCAD, string decimalDelimiter)
        {
            EDMDMain rev = null;
            cwUDTDEF.clsImportError[] errors = null;
            if (fileName != "" && System.IO.File.Exists(fileName) && IsEDMDFile(fileName))
            {
                rev = EDMDMain.Load(fileName, decimalDelimiter, ref errors, null);
                if (rev != null && rev.dataset != null && rev.dataset.Body != null)
                {
                    rev.dataset.Body.SetFileLocation(extFilename, isMCAD, "", ""); //The Engineering Release Assembly ID and Title can square away in the EDMD Import as it once had in the previous method
                    rev.Save(fileName, (rev.changes == null), false, EDMDMain.Version, decimalDelimiter, true);
                }
            }
        }
        public static void SetExternalLocation2(string fileName, string extFilename, bool isMCAD, string decimalDelimiter)
        {
            int pos = fileName.LastIndexOf(Path.DirectorySeparatorChar);
            if ((-1 != pos))
            {
                string directory = fileName.Substring(0, pos);
                string[] files = Directory.GetFiles(directory, "*.idx");
                if (files != null && files.Length > 1) //If the .idx file exists, then allow the C# Code to update the file; otherwise, fail safely by writing a copy of the file that the VB Code has created and then deleting it         
                    return;
                string tempFileName = directory + Path.DirectorySeparatorChar + "TempIDX.txt";//new file to copy idx over
                // An archive (.idz) is rewritten in its first .idx entry, which keeps its time.
                string entryName; DateTime entryTime;
                StreamReader idxreader = EDMD.EDMDMain.OpenIdxText(fileName, out entryName, out entryTime);  // open old idx file to read line by line
                StreamWriter writer = File.CreateText(tempFileName);
                string readString = idxreader.ReadLine();  // read from original idx file
                if (readString != null)
                {
                    bool found = false;
                    bool firstInst = true;
                    do
                    {
                        if (readString.Length > 0)
                        {
                            if (!found)
                            {
                                if (readString.Contains("external:Location"))
                                {
                                    if (firstInst) { firstInst = false; }
                                    else
                                    {
                                        readString = "<external:Location>" + extFilename + "</external:Location>";
                                        found = true;
                                    }
                                }
                            }
                            writer.WriteLine(readString);
                        }
                        readString = idxreader.ReadLine();
                    } while (readString != null);
                    idxreader.Close();
                    writer.Close();
                }
                EDMD.EDMDMain.PutBackIdxText(tempFileName, fileName, entryName, entryTime);
                File.Delete(tempFileName);
            }
        }

        /// <summary>
        /// Set any decimal Delimiters here
        /// </summary>
        /// <param name="decimalDelimiter"></param>
        private static void SetDecimalDelimiter(string decimalDelimiter)
        {
            // The thread culture is changed for the whole thread; every caller restores it with an
            // empty delimiter when it finishes.
            System.Globalization.CultureInfo info = new System.Globalization.CultureInfo(System.Threading.Thread.CurrentThread.CurrentCulture.LCID);
            if (!String.IsNullOrEmpty(decimalDelimiter))
            {
                info.NumberFormat.NumberDecimalSeparator = decimalDelimiter; // sets the decimal seperator
                // The group separator is set to a space so that it cannot clash with a comma used
                // as the decimal delimiter.
                info.NumberFormat.NumberGroupSeparator = " "; // in my case, sets the thousands sep with a space
                info.NumberFormat.CurrencyGroupSeparator = " "; // sets currency sep 
                info.NumberFormat.PercentGroupSeparator = " "; // sets percentage sep 
                                                               // sets them all in one shot 
            }

            System.Threading.Thread.CurrentThread.CurrentCulture = info; //EDMD(.IDX)
        }
        private static string GetOtherDelimiter(string decimalDelimiter)
        {
            if (decimalDelimiter == ".")
                return ",";
            else
                return ".";
        }
        public static EDMDMain FromUDT(string boardName, cwUDTDEF.clsECADRevisions objRevs, int RevNo, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits, string scope, Namespaces.EDMDSchemaVersion version, string decimalDelimiter, bool rotateBottomComponents, string msgType = "", bool ignoreBoardExtrusions = false)
        {
            // The namespace version is static and shared by every later conversion until it is set
            // again.
            Namespaces.SchemaNo = version; //We need to set the static Namespace VOR Schema methods
            EDMDMain rev = new EDMDMain();
            Version = version; //Along with the local copy of the Namespace
            long transCounter = 0;
            cwUDTDEF.clsRevision users = null;

            if (RevNo == -1)
                users = objRevs.latest;
            else
                users = objRevs.Revisions[RevNo];

            EDMDMain.rotateBottomComponents = rotateBottomComponents;
            SetDecimalDelimiter(decimalDelimiter);

            if (objRevs.nRevisions > 0)
            {
                rev.id = objRevs.latest.objECAD.Boards[0].ID;
            }

            rev.dataset = EDMDDataSet.FromUDT(boardName, users, (RevNo <= 0), units, angUnits, version, scope, ref rev.id, ref rev.changes, msgType, ignoreBoardExtrusions);

            if (rev.dataset.Body != null)
            {

                if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project == true)
                {
                    //
                    // Convert all 2d5 Curves, into CompositeCurves
                    //
                    if (rev.dataset.Body.CurveSet2d5 != null)
                    {
                        for (int j = 0; j < rev.dataset.Body.CurveSet2d5.Length; j++)
                        {
                            // A 2.5D curve set made of several elements is wrapped into one
                            // composite curve, leaving exactly one element that refers to the
                            // composite.
                            if (rev.dataset.Body.CurveSet2d5[j].DetailedGeometricModelElement.Length != 1)
                            {
                                EDMDCompositeCurve cc = new EDMDCompositeCurve();
                                cc.Curve = new string[rev.dataset.Body.CurveSet2d5[j].DetailedGeometricModelElement.Length];
                                for (int k = 0; k < rev.dataset.Body.CurveSet2d5[j].DetailedGeometricModelElement.Length; k++)
                                {
                                    cc.Curve[k] = rev.dataset.Body.CurveSet2d5[j].DetailedGeometricModelElement[k];
                                }

                                EDMD.Common.AddItem<EDMDCompositeCurve>(ref rev.dataset.Body.CompositeCurve5, cc, "COMPOSITECURVE", true);
                                Array.Resize(ref rev.dataset.Body.CurveSet2d5[j].DetailedGeometricModelElement, 1);
                                // We have a CompositeCurve, with a  curve inside.
                                //
                                rev.dataset.Body.CurveSet2d5[j].DetailedGeometricModelElement[0] = cc.id;

                            }//end if
                        }//end for
                    }//end if
                }

                // if this revision is from ECAD, the extLocation is from MCAD
                if (objRevs.Revisions[0].Owner == cwUDTDEF.clsRevision.RevisionOwner.ECAD)
                    rev.dataset.Body.SetFileLocation(objRevs.MCADNativeFilePath, true, objRevs.Title, objRevs.EngReleaseAssemID);

                // The extLocation (libGUID) should always be from the Owner of the EDMD session
                if (objRevs.Revisions[0].Owner == cwUDTDEF.clsRevision.RevisionOwner.MCAD)// if the changes are from MCAD, the extLocation is from ECAD
                    rev.dataset.Body.SetFileLocation(objRevs.ECADNativeFilePath, false, objRevs.Title, objRevs.EngReleaseAssemID);
            }

            // Changes are derived from the dataset only for revisions after the baseline; the
            // baseline keeps null changes.
            if (rev.changes == null && RevNo > 0)
                rev.changes = rev.dataset.GetChanges(ref transCounter);
            SetDecimalDelimiter("");

            return rev;
        }
        private static EDMDMain[] SortRevs(EDMDMain[] revs)
        {
            EDMDMain[] sortedArray = null;
            // After a first reload the revisions are kept in the order in which they were loaded.
            if (ReloadIDX)
            {
                sortedArray = revs;
                return sortedArray;
            }
            int counter = 0;
            long minTimeStamp = -1;
            ArrayList sortedList = new ArrayList();
            EDMDMain smallest = null;
            if (revs != null)
            {
                while (counter < revs.Length)
                {
                    foreach (EDMDMain rev in revs)
                    {
                        // Each pass of the outer loop picks one revision that is not yet taken;
                        // the loop runs once per input, so the output has at most revs.Length
                        // entries.
                        if (true == sortedList.Contains(rev))
                            continue;

                        //We'll assume any EDMD file with null changes is a baseline
                        //And, we can add it at this point as the smallest timestamp
                        //because of the MergeDataset comparison logic
                        //
                        if (rev.changes == null)
                        {
                            smallest = rev;
                            break;
                        }

                        // now let's look at the board info timestamps
                        if (rev.boardInfo != null)
                        {
                            if (minTimeStamp == -1)
                            {
                                minTimeStamp = rev.boardInfo.GetVersionAsLong();
                                smallest = rev;
                            }
                            else if (minTimeStamp > rev.boardInfo.GetVersionAsLong())
                            {
                                minTimeStamp = rev.boardInfo.GetVersionAsLong();
                                smallest = rev;
                            }
                        }
                        else
                            smallest = null;
                    }

                    if (smallest != null)
                    {
                        sortedList.Add(smallest);
                        EDMD.Common.AddItem<EDMDMain>(ref sortedArray, smallest);
                    }
                    counter += 1;
                    minTimeStamp = -1;
                }
            }

            return sortedArray;
        }
        public static bool IsCopperDataAvialable(string fileName)
        {
            if (System.IO.File.Exists(fileName) == false)
                return false;

            //Get The Directory
            string directoryPath = System.IO.Path.GetDirectoryName(fileName);

            if (Directory.Exists(directoryPath) == false)
            {
                return false;
            }

            //Get The File Names In The Directory
            string[] allIdxFileNames = System.IO.Directory.GetFiles(directoryPath, "*.idx");

            for (int index = 0; index < allIdxFileNames.Length; index++)
            {
                if (allIdxFileNames[index] != fileName)
                {
                    if (allIdxFileNames[index].ToLower().Contains("copper"))
                        return true;
                }
            }

            return false;
        }
        /// <summary>
        ///
        /// //conditionally update the Baseline with Changes, Responses
        /// As long as the Baseline is Synchronized, we can update it and return it as modified
        /// otherwise we'll return the Baseline verison
        /// </summary>
        /// <param name="fileName"></param>
        /// <param name="errors"></param>
        /// <returns></returns>
        public static cwUDTDEF.clsECADRevisions ToUDTAll(string fileName, string decimalDelimiter, ref cwUDTDEF.clsImportError[] errors, EDMDMain EDMDFile, bool rotateBottomComponents, ref cwUDTDEF.clsECADRevisions curRevisions, ref string lastECADChangeFile, bool firstIDXFile)
        {
            cwUDTDEF.clsECADRevisions retObj = curRevisions;
            bool hasBaseline = false;
            EDMDMain[] revisions = LoadAll(fileName, EDMDFile, retObj, decimalDelimiter, ref hasBaseline, ref errors, ref lastECADChangeFile, firstIDXFile);

            if (firstIDXFile && revisions != null && revisions.Length > 1)
            {
                ReloadIDX = true;
            }

            revisions = SortRevs(revisions);

            //added count of errors to datatype conversion errors
            int errorCounter = 0;
            EDMDMain.rotateBottomComponents = rotateBottomComponents;
            SetDecimalDelimiter(decimalDelimiter);

            if (errors != null)
            {
                foreach (cwUDTDEF.clsImportError error in errors)
                {
                    // The first fatal error stops the conversion, and the current revisions are
                    // returned unchanged.
                    if (error.ErrorSeverity == cwUDTDEF.clsImportError.enumSeverity.FATAL)
                        return retObj; //Removing check for 'toast' (error code 50). retObj is set to null in LoadAll when this is encountered, and removing this check will allow a cdf file with an added layer to be Imported
                }
            }

            if (revisions != null)
            {
                foreach (EDMDMain rev in revisions)
                {
                    try
                    {
                        rev.ToUDT(rev.fileName, ref retObj, ref errors);
                    }
                    catch (Exception ex)
                    {
                        // Only a format error triggers a retry with the other delimiter, which is
                        // switched back before the next file; any other exception is reported as
                        // a bad file. Any exception also turns off the reload status handling.
                        if (typeof(System.FormatException) == ex.GetType()) // if there's an error converting data types using invariant culture, try using another culture
                        {
                            SetDecimalDelimiter(GetOtherDelimiter(decimalDelimiter));
                            try
                            {
                                rev.ToUDT(rev.fileName, ref retObj, ref errors);
                            }
                            finally
                            {
                                SetDecimalDelimiter(decimalDelimiter);
                            }
                        }
                        else
                            EDMD.Common.AddItem<cwUDTDEF.clsImportError>(ref errors, cwUDTDEF.clsImportError.GetBadEDMDFileError(rev.fileName, false));
                        ReloadIDX = false;
                    }
                }

                if (ReloadIDX)
                {
                    int counter = 0;
                    // Every revision except the last is marked Accepted on reload; the last index
                    // is left for the branch below, so with 3 revisions indexes 0 and 1 become
                    // Accepted and index 2 is decided separately.
                    for (; counter < retObj.nRevisions - 1; counter++)
                    {
                        retObj.Revisions[counter].SetRevisionStatus(cwUDTDEF.clsRevision.RevisionStatus.Accepted, true, false);
                    }
                    // When the newest ECAD change file was moved aside during loading, the last
                    // revision is Accepted as well instead of Synchronised, so the moved change is
                    // not treated as already in sync.
                    if (firstIDXFile && !String.IsNullOrEmpty(lastECADChangeFile))
                    {
                        retObj.Revisions[counter].SetRevisionStatus(cwUDTDEF.clsRevision.RevisionStatus.Accepted, true, false);
                    }
                    else
                    {
                        retObj.Revisions[counter].SetRevisionStatus(cwUDTDEF.clsRevision.RevisionStatus.Synchronised, true, false);
                    }
                }
                ReloadIDX = false;

                // Revisions without any baseline are reported as a fatal error, unless they are
                // added to an open board, which has one (maybe in an archive the folder's files omit).
                if (!hasBaseline && curRevisions == null)
                {
                    // we need to target this board before adding it...
                    errorCounter = EDMDBase.GetArrayCount(errors);
                    Array.Resize(ref errors, errorCounter + 1);
                    errors[errorCounter] = new cwUDTDEF.clsImportError(cwUDTDEF.clsImportError.enumCodes.toast, 1, "", "", cwUDTDEF.clsImportError.enumSeverity.FATAL);
                    errorCounter += 1;
                }
            }
            //added condition check for: when no EDMD files are actually received and why it should throw an exception.
            else
            {
                if (retObj == null)
                {
                    errorCounter = EDMDBase.GetArrayCount(errors);
                    Array.Resize(ref errors, errorCounter + 1);
                    errors[errorCounter] = new cwUDTDEF.clsImportError(cwUDTDEF.clsImportError.enumCodes.toast, 1, "", "", cwUDTDEF.clsImportError.enumSeverity.FATAL);
                    errorCounter += 1;
                }

            }

            SetDecimalDelimiter("");
            return retObj;
        }
        /// <summary>
        /// Conversion of the current EDMD to UDT;
        /// This function is designed to be recursive in the case that EDMDTransactions.Changes exist
        /// </summary>
        /// <param name="fileName"></param>
        /// <param name="curVer"></param>
        /// <param name="errors"></param>
        /// <returns></returns>
        public cwUDTDEF.clsECADRevisions ToUDT(string fileName, ref cwUDTDEF.clsECADRevisions curVer, ref cwUDTDEF.clsImportError[] errors)
        {
            if (dataset != null)
            {
                // if we are splitting Changes and Responses these are the valid
                // ExternalSource types -- ext:Board::Change::<DateTime.ToString()>

                string externalSourceType = MessageType;
                //
                // Convert our members to a UDT Revision
                //
                cwUDTDEF.clsECADRevisions rv = dataset.ToUDT(fileName, changes, ref curVer, ref errors, boardInfo, externalSourceType, entryTime);

                rv.ECADLibraryFilePath = idzFileName;
                //
                // UDT cwUDTDEF.clsECADRevisions object
                //
                return rv;
            }
            else
            {
                return null;
            }
        }
        private void RemoveItems(EDMDTransaction[] removedChanges)
        {
            if (removedChanges != null)
            {
                foreach (EDMDTransaction tran in removedChanges)
                {
                    this.dataset.Body.DeleteItem("", tran.GetChangeNumber(), true, true);
                }
            }
        }
        public void SetChanges(EDMDTransaction[] changes)
        {
            EDMDTransaction[] removedChanges = null;

            // Nothing is done when either the incoming or the current change list is missing; this
            // also avoids a null dereference in Compare.
            if ((changes == null) || (this.changes == null))
                return;

            if (this.changes != null)
            {
                removedChanges = this.changes.Compare(changes);
                // Items whose transactions are no longer in the new list are removed from the
                // dataset before the list is replaced, so the body has no orphaned items.
                RemoveItems(removedChanges); //Changes that have been removed need to be deleted from Dataset
            }

            this.changes.AbstractChanges = changes;
            if (dataset.ProcessInstruction != null)
                ((EDMDProcessInstructionSendChanges)dataset.ProcessInstruction).Changes = changes;
        }
        /// <summary>
        /// Save the changes (idx format)
        /// </summary>
        /// <param name="fileName"></param>
        /// <returns></returns>
        public bool Save(string fileName, bool asBaseline, bool updateDatabase, Namespaces.EDMDSchemaVersion version, string decimalDelimiter, bool ignoreOptions)
        {
            EDMDMain appendEDMD = null;
            SendInformation sendInfo = null;
            SendChanges sendChanges = null;
            bool retVal = false;
            string newFileName = "";
            this.fileName = fileName;

            belbeLor.clsDatabase.Message msg = null;

            SetDecimalDelimiter(decimalDelimiter);

            if (asBaseline)
            {
                sendInfo = new SendInformation();
                sendInfo.DataSet = this.dataset;
                this.boardInfo = sendInfo.DataSet.GetBoardParams();
                if (updateDatabase)
                    cwEDMDUDT.Messaging.CreateMessage(this, false, 1, out msg);
                retVal = sendInfo.Save(fileName, version, ignoreOptions);
            }
            else
            {
                sendChanges = new SendChanges();
                sendChanges.id = id;
                sendChanges.DataSet = this.dataset;
                sendChanges.Changes = this.changes;

                if (AppendEDMDFiles() && !SaveAsIDZ())
                {
                    // In append mode, responses and changes go into one shared file each; the new
                    // changes are copied into the already loaded shared object and the whole
                    // object is written back to that file.
                    if (dataset.Body.HasAcceptItem())
                    {
                        appendEDMD = EDMDMain.SingularResponsesObject;
                        newFileName = "MCAD_response.idx";
                    }
                    else
                    {
                        appendEDMD = EDMDMain.SingularChangesObject;
                        newFileName = "MCAD_change.idx";
                    }

                    if (appendEDMD != null)
                    {
                        dataset.CopyChangesTo(ref appendEDMD.dataset, false);

                        sendChanges.DataSet = appendEDMD.dataset;
                        sendChanges.Changes = appendEDMD.changes;
                        fileName = appendEDMD.fileName;
                    }
                    else
                        fileName = Path.GetDirectoryName(fileName) + Path.DirectorySeparatorChar + newFileName;
                    this.fileName = fileName;
                }

                //
                // This is for updating mem / NodeID file. This allows us to monitor
                // individual changes to individual users
                //
                boardInfo = new EDMDMain.EDMDBoardInfo(sendChanges.id);

                if (updateDatabase)
                    cwEDMDUDT.Messaging.CreateMessage(this, false, 1, out msg);
                retVal = sendChanges.Save(fileName, version, ignoreOptions, idzFileName);
            }

            SetDecimalDelimiter("");
            return retVal;
        }
        private static string[] OrderFilesByDate(string[] files, string baseLineFile)
        {
            if (files != null)
            {
                DateTime[] dateStamps = new DateTime[files.Length];
                for (int index = 0; index < files.Length; index++)
                {
                    if (files[index].ToUpper() != baseLineFile.ToUpper())
                    {
                        System.IO.FileInfo info = new System.IO.FileInfo(files[index]);
                        dateStamps[index] = info.LastWriteTime;
                    }
                    else
                        dateStamps[index] = new DateTime(0);
                }
                // Sorting by last write time puts the given baseline file first, because its key
                // is DateTime(0); the other files follow in the order they were written.
                Array.Sort(dateStamps, files);
            }
            return files;
        }
        private bool ExistsInUDTRevs(cwUDTDEF.clsECADRevisions revs)
        {
            bool retVal = false;

            if (revs == null)
                return false;
            if (revs.Revisions == null)
                return false;

            foreach (cwUDTDEF.clsRevision rev in revs.Revisions)
            {
                if (this.MessageType == "Change")
                {
                    if (boardInfo != null)
                    {
                        retVal = (rev.RevisionID == boardInfo.GetVersionAsLong());
                        if (retVal)
                            break;
                        else
                        {
                            if (rev.synchronised)
                            {
                                // A synchronised revision matches when its change file name is
                                // equal to this object's file name or contained in it, ignoring
                                // case.
                                if (String.IsNullOrEmpty(rev.EDMDChangeFile))
                                    retVal = false;
                                else if (this.fileName.ToUpper() == rev.EDMDChangeFile.ToUpper())
                                    retVal = true;
                                else if (this.fileName.ToUpper().Contains(rev.EDMDChangeFile.ToUpper()))
                                    retVal = true;
                                if (retVal)
                                    break;
                            }
                        }
                    }
                }
                else
                {
                    if (this.fileName != "" && rev.ECADFilePath != "")
                    {
                        if (String.IsNullOrEmpty(rev.ECADFilePath))
                            retVal = false;
                        else if (this.fileName.ToUpper() == rev.ECADFilePath.ToUpper())
                            retVal = true;
                        else if (this.fileName.ToUpper().Contains(rev.ECADFilePath.ToUpper()))
                            retVal = true;
                        // An archive read stands for its .idx entry (board.idz holds board.idx).
                        else if (IsIDZFile(rev.ECADFilePath) && this.fileName.ToUpper() == Path.ChangeExtension(rev.ECADFilePath, ".idx").ToUpper())
                            retVal = true;
                        if (retVal)
                            break;
                    }
                }
            }

            return retVal;
        }
        // Uses LoadAllFromZip instead of LoadAll, as the overloaded functions had some dependencies that needed to change.
        public static EDMDMain[] LoadAllFromZip(string fileName, EDMDMain edmdFile, cwUDTDEF.clsECADRevisions curRevs, string decimalDelimiter, ref bool hasBaseline, ref cwUDTDEF.clsImportError[] errors)
        {
            EDMDMain[] revs = null;
            EDMDMain rev = null;
            EDMDMain baseline = null;
            DateTime[] fileTimeStamps = null;
            DateTime[] fileTimeStamps2 = null;
            int ctr = 0;
            string filePath = Path.GetDirectoryName(fileName);
            string[] tmpFiles = null;
            string[] idzFiles = null;
            string[] idzFiles2 = null;
            string tmpString = "";
            Hashtable archives = new Hashtable();

            if (!fileName.ToUpper().EndsWith("IDZ"))
                return LoadAll(fileName, edmdFile, curRevs, decimalDelimiter, ref hasBaseline, ref errors, ref tmpString);

            Stream[] streams = EDMD.Zip.ExtractZipToStreams(fileName, "idx", true, ref fileTimeStamps, ref idzFiles);
            int length = 0;
            if (streams == null)
                return null;

            length = streams.Length;
            // A single entry in the chosen archive means the other changes may sit in sibling
            // archives in the same folder, so their entries are merged in before sorting.
            if (length == 1)
            {
                // we need to look into the local folder to see if other idz files are there..
                tmpFiles = System.IO.Directory.GetFiles(filePath, "*.idz");

                if (tmpFiles != null)
                {
                    foreach (string lname in tmpFiles)
                    {
                        if (lname.ToUpper() != fileName.ToUpper())
                        {
                            Stream[] tmpStreams = EDMD.Zip.ExtractZipToStreams(lname, "idx", true, ref fileTimeStamps2, ref idzFiles2);
                            if (tmpStreams != null)
                            {
                                // The timestamps, file names and streams from the other archive
                                // are appended at the same offsets so that index i refers to the
                                // same entry in all three arrays.
                                Array.Resize<DateTime>(ref fileTimeStamps, length + tmpStreams.Length);
                                Array.Copy(fileTimeStamps2, 0, fileTimeStamps, length, tmpStreams.Length);
                                Array.Resize<string>(ref idzFiles, length + tmpStreams.Length);
                                Array.Copy(idzFiles2, 0, idzFiles, length, tmpStreams.Length);
                                Array.Resize(ref streams, length + tmpStreams.Length);
                                Array.Copy(tmpStreams, 0, streams, length, tmpStreams.Length);
                                fileTimeStamps2 = null;
                                length = length + tmpStreams.Length;
                                foreach (Stream s in tmpStreams)
                                    archives[s] = lname;
                            }
                        }
                    }
                }
            }

            // Both arrays are sorted by the same timestamp keys so that streams and their file
            // names stay paired by index; sorting only one of them would load a stream under
            // another file's name. A sort puts its keys in order too, so the first sorts a copy of them.
            Array.Sort((DateTime[])fileTimeStamps.Clone(), streams);
            Array.Sort(fileTimeStamps, idzFiles);

            foreach (Stream st in streams)
            {
                rev = EDMDMain.Load(idzFiles[ctr], decimalDelimiter, ref errors, st);

                // the fille was not an EDMD file..
                if (rev == null)
                {
                    errors = null;

                    cwUDTDEF.clsImportError error = cwUDTDEF.clsImportError.GetBadEDMDFileError(fileName, (ctr == 0));

                    EDMD.Common.AddItem<cwUDTDEF.clsImportError>(ref errors, error);
                }
                else
                {
                    rev.idzFileName = (string)archives[st] ?? fileName;
                    rev.entryTime = fileTimeStamps[ctr];

                    // if it's baseline with no changes, there's NOT much to do except store it as a baseline
                    // however if it's a customized baseline, we need to include the layers..
                    if (hasBaseline && rev.changes == null)
                    {
                        if (rev.GetEDMDFileType() == EDMDHeader.EDMDFFileType.Customized)
                        {
                            if (baseline != null)
                                baseline.dataset.Body.Merge(rev.dataset.Body);
                        }
                    }
                    else
                    {
                        if (rev.changes == null)
                        {
                            hasBaseline = true;
                            baseline = rev;
                            string boardName = rev.boardInfo.boardName;
                        }
                        if (!rev.ExistsInUDTRevs(curRevs))
                        {
                            EDMD.Common.AddItem<EDMDMain>(ref revs, rev);
                        }
                    }
                }
                ctr = ctr + 1;
            }

            //merge any changes (such as Placing "At Reset" or "After X". These are changes made to the idx file (customized)
            MergeChanges(revs);
            return revs;
        }

        public static string DetermineCreatorFromIDXFile(string boardFile)
        {
            try
            {
                if (!String.IsNullOrWhiteSpace(boardFile) && File.Exists(boardFile))
                {
                    string entryName; DateTime entryTime;
                    // Of an archive (.idz), its first .idx entry is read.
                    using (StreamReader idxreader = EDMD.EDMDMain.OpenIdxText(boardFile, out entryName, out entryTime))
                    {
                        string readString = idxreader.ReadLine();
                        while (readString != null)
                        {
                            if (readString.Length > 0)
                            {
                                readString = readString.ToLower();
                                if (readString.Contains("creatorsystem"))
                                {
                                    if (readString.Contains("solidworks")) // Solidworks uses the word 'increment' for non increment IDX changes
                                        return cwLanguage.clsLanguage.langStr(630);//Solid works.
                                }
                            }
                            readString = idxreader.ReadLine();
                        }
                        return cwLanguage.clsLanguage.langStr(1030);//all other CAD systems, such as alteum and zuken.
                    }
                }
                else
                {
                    //fail safely by returning NA for any current case.
                    return cwLanguage.clsLanguage.langStr(1908);
                }
            }
            catch (Exception)
            {
                return cwLanguage.clsLanguage.langStr(1908);
            }
        }

        /// <summary>
        /// This function converts the baseline and ALL changes
        /// </summary>
        /// <param name="fileName"></param>
        /// <param name="curRevs"></param>
        /// <returns></returns>

        public static EDMDMain[] LoadAll(string fileName, EDMDMain edmdFile, cwUDTDEF.clsECADRevisions curRevs, string decimalDelimiter, ref bool hasBaseline, ref cwUDTDEF.clsImportError[] errors, ref string lastECADChangeFile, bool firstIDXFile = false)
        {
            EDMDMain[] revs = null;
            EDMDMain rev = null;
            EDMDMain baseline = null;
            //baseline_change will contain the changes of a customized baseline(details placement etc...)
            EDMDDataSetBody baseChange = null;
            int idzErrors = 0;

            //Load and LoadAll should not be dependent upon each other
            if (fileName.ToUpper().EndsWith("IDZ"))
                return LoadAllFromZip(fileName, edmdFile, curRevs, decimalDelimiter, ref hasBaseline, ref errors);

            //
            // Make sure we have the files
            // we need for this proces
            //
            string path = Path.GetDirectoryName(fileName);
            if (Directory.Exists(path) == false)
            {
                return null;
            }
            //
            // Iterate through our "change files" in
            // MD creation order and add ALL data up to the FIRST BASELINE to our list of revisions
            //get all idx
            string[] filenames = Directory.GetFiles(path, "*.idx");
            //get all xml
            string[] filenames2 = Directory.GetFiles(path, "*.xml");
            if (filenames2 != null)
            {
                foreach (string s in filenames2)
                {
                    EDMD.Common.AddItem<string>(ref filenames, s);
                }
            }

            if (filenames != null)
            {
                //Put Changes in EDMD Order, should be timestamp order of the filenames
                //
                filenames = OrderFilesByDate(filenames, fileName);

                int count = filenames.Length;
                if (count > 0)
                {
                    string filenameToUse = Path.GetFileName(filenames[filenames.Length - 1]);
                    string creator = DetermineCreatorFromIDXFile(filenames[filenames.Length - 1]);
                    // doing this will set the order and get rid of everything before the last instance of MCAD_change..
                    //_INCREMENT_ is treated in the same way as MCAD_change..
                    //In these special cases, we need to copy the existing _change file to a new one and delete it from the folder.
                    if ((firstIDXFile && filenameToUse.StartsWith("MCAD_change", System.StringComparison.InvariantCultureIgnoreCase)) || (firstIDXFile && filenameToUse.IndexOf("INCREMENT", System.StringComparison.InvariantCultureIgnoreCase)>=0 && creator.Equals("SOLIDWORKS", System.StringComparison.InvariantCultureIgnoreCase)))
                    {
                        try
                        {
                            System.IO.File.SetAttributes(filenames[filenames.Length - 1], System.IO.FileAttributes.Normal);
                            // The newest change file is deleted from the folder on the first load,
                            // and it is dropped from the list only when the delete succeeds; on
                            // failure it is kept and loaded like the other files.
                            System.IO.File.Delete(filenames[filenames.Length - 1]);
                            string[] tmpfiles = new string[filenames.Length - 1];
                            Array.Copy(filenames, tmpfiles, filenames.Length - 1);
                            filenames = tmpfiles;
                        }
                        catch (Exception)
                        {
                            //we tried to delete the file but it is not highly required.
                        }
                    }
                    else if (firstIDXFile && filenameToUse.ToUpper().Contains("INCREMENT"))
                    {
                        // Other increment files are copied to the temp folder before deletion, and
                        // that path is returned in lastECADChangeFile, which later decides the
                        // status of the last revision.
                        string tempFilePath = System.IO.Path.Combine(System.IO.Path.GetTempPath(), filenameToUse); //won't always be same location as ecad workspace, place all in temp.
                        try
                        {
                            System.IO.File.SetAttributes(filenames[filenames.Length - 1], System.IO.FileAttributes.Normal);
                            System.IO.File.Copy(filenames[filenames.Length - 1], tempFilePath, true);
                            lastECADChangeFile = tempFilePath;
                            System.IO.File.Delete(filenames[filenames.Length - 1]);
                            string[] idxFiles = new string[filenames.Length - 1];
                            Array.Copy(filenames, idxFiles, filenames.Length - 1);
                            filenames = idxFiles;
                        }
                        catch (Exception)
                        { } //we tried to delete the file but it is not highly required.
                    }
                }

                //
                // Convert to edmd objects
                //
                string[] filenamesfinal = filenames;
                foreach (string fn in filenamesfinal)
                {
                    // this is needed to prevent us from "reading" the file again
                    // if it's the same file we've already loaded in the edmdFile object
                    if (fn.ToUpper() == fileName.ToUpper())
                    {
                        if (edmdFile != null) // we already read everything through: initialize the rev object with the edmdFile initialized with everything
                        {
                            rev = edmdFile;
                        }
                        else
                        {
                            rev = Load(fn, decimalDelimiter, ref errors, null); // the file is there; just continue to read it.
                        }
                    }
                    else
                    {
                        rev = Load(fn, decimalDelimiter, ref errors, null);
                    }


                    // the fille was not an EDMD file..
                    if (rev == null)
                    {
                        // The errors collected so far are discarded and replaced by one bad-file
                        // error.
                        errors = null;

                        cwUDTDEF.clsImportError error = cwUDTDEF.clsImportError.GetBadEDMDFileError(fn, (idzErrors == 0));

                        EDMD.Common.AddItem<cwUDTDEF.clsImportError>(ref errors, error);
                    }
                    else
                    {
                        // if it's baseline with no changes, there's NOT much to do except store it as a baseline
                        // however if it's a customized baseline, we need to include the layers..
                        if (rev.changes == null && rev.GetEDMDFileType() == EDMDHeader.EDMDFFileType.Customized)
                        {
                            rev.MessageType = "Customized";
                            baseChange = rev.dataset.Body;
                        }
                        else
                        {
                            if (rev.changes == null)
                            {
                                hasBaseline = true;
                                baseline = rev;
                                string boardName = rev.boardInfo.boardName;
                            }
                            if (!rev.ExistsInUDTRevs(curRevs))
                            {
                                EDMD.Common.AddItem<EDMDMain>(ref revs, rev);
                            }
                        }
                    }

                    idzErrors += 1;
                }
            }

            if (baseline != null && baseChange != null)
            {
                baseline.dataset.Body.Merge(baseChange);

                if (curRevs != null)
                {
                    cwUDTDEF.clsECADRevisions tempECAD = null;
                    tempECAD = baseline.ToUDT(fileName, ref tempECAD, ref errors);
                    // After the customized layers are merged, the copper data and layers of the
                    // rebuilt baseline replace those in the caller's latest revision.
                    curRevs.Revisions[0] = tempECAD.Revisions[0];
                    curRevs.latest.objECAD.Boards[0].Traces = tempECAD.Revisions[0].objECAD.Boards[0].Traces;
                    curRevs.latest.objECAD.Boards[0].nTraces = tempECAD.Revisions[0].objECAD.Boards[0].nTraces;
                    curRevs.latest.objECAD.Boards[0].Pads = tempECAD.Revisions[0].objECAD.Boards[0].Pads;
                    curRevs.latest.objECAD.Boards[0].nPads = tempECAD.Revisions[0].objECAD.Boards[0].nPads;
                    curRevs.latest.objECAD.Boards[0].Vias = tempECAD.Revisions[0].objECAD.Boards[0].Vias;
                    curRevs.latest.objECAD.Boards[0].nVias = tempECAD.Revisions[0].objECAD.Boards[0].nVias;
                    curRevs.latest.objECAD.Boards[0].FilledAreas = tempECAD.Revisions[0].objECAD.Boards[0].FilledAreas;
                    curRevs.latest.objECAD.Boards[0].nFilledAreas = tempECAD.Revisions[0].objECAD.Boards[0].nFilledAreas;
                    curRevs.latest.objECAD.Layers = tempECAD.Revisions[0].objECAD.Layers;
                    curRevs.latest.objECAD.nLayers = tempECAD.Revisions[0].objECAD.nLayers;
                    if (curRevs.latest.objECAD.Boards[0].Shape != null)
                    {
                        curRevs.latest.objECAD.Boards[0].Shape.parentComponent = curRevs.latest.objECAD.Boards[0];
                        curRevs.latest.objECAD.Boards[0].parentobjECAD = curRevs.latest.objECAD;
                        int minDielecLayer = GetFirstDielectricLayer(curRevs.latest.objECAD.Layers);
                        foreach (cwUDTDEF.clsExtrusion ext in curRevs.latest.objECAD.Boards[0].Shape.Extrusions)
                        {
                            // Board extrusions are pinned to the first dielectric layer, or to
                            // index 0 when there is none, because the layer list was just
                            // replaced.
                            ext.zMinLayer = minDielecLayer;
                            ext.zMaxLayer = minDielecLayer;
                        }
                    }
                }
            }
            if (revs != null)
            {
                // On the first file load the merge is skipped here.
                if (false == firstIDXFile)
                {
                    MergeChanges(revs);
                }

                revs = GetSplitChangesFromArray(revs);


            }

            return revs;
        }
        private static EDMDMain[] GetSplitChangesFromArray(EDMDMain[] revArray)
        {
            EDMDMain[] returnArray = null;
            EDMDMain[] splitArray = null;
            if (AppendEDMDFiles() && !SaveAsIDZ())
            {
                GetSingularFileObjects(revArray);
                foreach (EDMDMain rev in revArray)
                {
                    // Only the first baseline is kept; the shared change and response files are
                    // then split back into one revision per prefix.
                    if (rev.changes == null)
                    {
                        EDMD.Common.AddItem(ref returnArray, rev);
                        break;
                    }
                }

                if (SingularChangesObject != null)
                {
                    splitArray = SingularChangesObject.GetSplitRevisions();
                    if (splitArray != null)
                    {
                        foreach (EDMDMain rev in splitArray)
                        {
                            EDMD.Common.AddItem(ref returnArray, rev);
                        }
                    }
                }
                if (SingularResponsesObject != null)
                {
                    splitArray = SingularResponsesObject.GetSplitRevisions();
                    if (splitArray != null)
                    {
                        foreach (EDMDMain rev in splitArray)
                        {
                            EDMD.Common.AddItem(ref returnArray, rev);
                        }
                    }
                }
            }
            else
            {
                return revArray;
            }

            return returnArray;
        }
        private static void MergeChanges(EDMDMain[] revisions)
        {
            int j = 0;

            // Starts at 1 because the first revision has no earlier revision to take items from.
            for (int i = 1; i < revisions.Length; i++)
            {
                if (revisions[i].changes != null)
                {
                    foreach (EDMDTransaction tran in revisions[i].changes.AbstractChanges)
                    {
                        foreach (EDMDChange change in tran.Change)
                        {
                            // A change whose item is missing from this revision's body is filled
                            // in from the nearest earlier revision that holds it, searching
                            // backwards, so each change file can reference items defined only in
                            // older files.
                            if (revisions[i].dataset.Body.ChangeExistsInDataSet(change) == false)
                            {
                                // go back and see if the change exists...
                                j = i - 1;
                                while (j >= 0)
                                {
                                    if (revisions[j].dataset.Body.ChangeExistsInDataSet(change))
                                    {
                                        revisions[j].dataset.Body.CopyCompleteItemTo(change, ref revisions[i].dataset.Body, false);
                                        break;
                                    }
                                    j -= 1;
                                }
                            }
                        }
                    }
                }
            }
        }
        private static int GetFirstDielectricLayer(cwUDTDEF.clsLayer[] layers)
        {
            int dielecLayer = 0;
            if (layers != null)
            {
                foreach (cwUDTDEF.clsLayer layer in layers)
                {
                    if (layer.type == cwUDTDEF.clsLayer.layerType.layerTypeDielectric)
                    {
                        return dielecLayer;
                    }
                    dielecLayer += 1;
                }
            }

            return 0;
        }
        public static EDMDMain Load(string fileName, string decimalDelimiter, ref cwUDTDEF.clsImportError[] errors, Stream inStream)
        {
            EDMDMain retObj = new EDMDMain();
            EDMDMain retObjFinal = null;
            long lastTransactionNumber = 0;
            int idzCount = 0;

            SetDecimalDelimiter(decimalDelimiter);
            try
            {
                //Set our filename
                retObj.fileName = fileName;

                SendInformation sendInformationObj = null;
                SendChanges sendChangesObj = null;

                //
                // First we try and read it as a SendInformation - baseline
                //

                if (inStream != null)
                    sendInformationObj = SendInformation.Load(inStream, ref Version);
                else
                    sendInformationObj = SendInformation.Load(fileName, ref Version);
                //
                // Now we try and read it as a SendChanges  (change or response)
                //
                if (sendInformationObj != null && sendInformationObj.DataSet.HasChanges()) // we are actually a SendChanges object...
                {
                    sendChangesObj = new SendChanges(sendInformationObj);
                    sendInformationObj = null;
                }

                if (sendInformationObj != null)
                {
                    retObj.MessageType = "New";
                    retObj.dataset = sendInformationObj.DataSet;

                    if (retObj.dataset != null)
                    {
                        retObj.changes = retObj.dataset.GetChanges(ref lastTransactionNumber);
                        if (retObj.dataset.Body != null)
                        {
                            retObj.boardInfo = retObj.dataset.GetBoardParams();
                            if (retObj.changes != null)
                            {
                                if (retObj.dataset.Body.HasAcceptItem())
                                {
                                    retObj.MessageType = "Response";
                                }
                                else
                                {
                                    retObj.MessageType = "Change";
                                }
                            }
                        }
                    }

                    retObjFinal = retObj;
                }
                else
                {
                    if (sendChangesObj == null)
                    {
                        if (inStream != null)
                            sendChangesObj = SendChanges.Load(inStream, ref Version);
                        else
                            sendChangesObj = SendChanges.Load(fileName, ref Version);
                    }

                    if (sendChangesObj != null)
                    {
                        retObj.MessageType = "Change";
                        retObj.dataset = sendChangesObj.DataSet;
                        retObj.changes = sendChangesObj.Changes;
                        retObj.id = sendChangesObj.id;
                        retObj.boardInfo = new EDMDBoardInfo(sendChangesObj.id);

                        //There should be no Accept Items that are not in a Response (i.e. in a Change) but we'll add some validation here
                        if (retObj.dataset != null &&
                            retObj.dataset.Body != null &&
                            retObj.dataset.Body.HasAcceptItem())
                        {
                            retObj.MessageType = "Response";
                        }

                        retObjFinal = retObj;
                    }
                    else
                    {
                        EDMD.Common.AddItem<cwUDTDEF.clsImportError>(ref errors, cwUDTDEF.clsImportError.GetBadEDMDFileError(fileName, true));
                    }
                }
                SetDecimalDelimiter("");

            }
            catch
            {
                //
                // Load failed so
                // Not a EDMD file or
                // a bad XML/IDX file
                //
                idzCount = EDMDBase.GetArrayCount(errors);
                Array.Resize(ref errors, idzCount + 1);
                errors[idzCount] = cwUDTDEF.clsImportError.GetBadEDMDFileError(fileName, true);
                idzCount += 1;
                return null;
            }

            //Classify Customized Files
            if (retObjFinal != null && retObjFinal.GetEDMDFileType() == EDMDHeader.EDMDFFileType.Customized)
            {
                retObjFinal.MessageType = "Customized";
            }

            //Check for copper data in the current folder
            string[] filesFound = System.IO.Directory.GetFiles(Path.GetDirectoryName(fileName), "*.idx");
            bool copperDataFound = false;
            List<string> fileNames = new List<string>();
            if (filesFound != null)
            {
                foreach (string fileF in filesFound)
                {
                    fileNames.Add(Path.GetFileName(fileF));
                }
            }
            foreach (string name in fileNames)
            {
                if (name.Contains("copper"))
                {
                    copperDataFound = true;
                    break;
                }
            }
            if (copperDataFound)
            {
                FillCopperLayerDataMap(retObjFinal);                
            }
            
            return retObjFinal;
        }


        public static void FillCopperLayerDataMap(EDMDMain retObj)
        {
            // The map is filled only once per process; to refill it, the map must be set back to
            // null.
            if (retObj == null || IDXLayerVsLowerAndUpperBoundMap != null)//If already filled
            {
                return;
            }

            //Process the user properties in the baseline
            foreach (EDMDExternalSource extS in retObj.dataset.Body.ExternalSource5)
            {
                foreach (EDMDUserProperty userProp in extS.UserProperty)
                {
                    if (userProp.Key.ObjectName == "IDX_COPPER_LAYER_INFO")
                    {
                        IDXLayerVsLowerAndUpperBoundMap = new Dictionary<int, double[]>();

                        //format: #CuLayerOuterIndex#:#Thickness#:#ThicknessLimit#:#MinClearance# OR UL % MedianThickness
                        string[] individualMapDatas = userProp.GetValue().Split('!');//If only one then no delimiter
                        foreach (string eachMapping in individualMapDatas)
                        {
                            string[] eachMapTokens = eachMapping.Split(':');
                            // Entries with at most 3 tokens keep the default range; otherwise the
                            // lower bound is token 3 and the upper bound is token 3 plus token 2,
                            // so 0.1 and 0.035 give 0.1 to 0.135. Parsing uses the current thread
                            // culture.
                            if (eachMapTokens.Length <= 3)
                            {
                                continue;//Assumed as the default mapping "min to max"
                            }
                            double[] lowerAndUpperBounds = new double[2];
                            double lowBound = double.Parse(eachMapTokens[3]);
                            double upperBound = lowBound + double.Parse(eachMapTokens[2]);
                            lowerAndUpperBounds[0] = lowBound;
                            lowerAndUpperBounds[1] = upperBound;
                            IDXLayerVsLowerAndUpperBoundMap.Add(int.Parse(eachMapTokens[0]), lowerAndUpperBounds);

                        }
                    }
                }
            }
        }

        public class MessageTypes
        {
            public const string Baseline = "New";
            public const string Change = "Change";
            public const string Response = "Response";
            public const string Customized = "Customized";

            public static string GetSystemScopeFromMessageType(string msgType)
            {
                switch (msgType)
                {
                    case "New":
                        return "MCADSYSTEM";
                    case "Change":
                        return "MCADSYSTEM";
                    case "Response":
                        return "ECADSYSTEM";
                    default:
                        return "MCADSYSTEM";
                }
            }
        }

        public class EDMDBoardInfo
        {
            public int noItems = 0; // the number of items we actually have
            public string boardName = "";
            public string version = "0";
            public string title = "";
            public string engReleaseAssemID = "";
            public DateTime timestamp = DateTime.MinValue;
            public string prefix = "";

            public EDMDBoardInfo()
            {

            }

            public EDMDBoardInfo(string sBoardInfo)
            {
                //InvariantCulture uses a format of mm/dd/yyyy
                DateTime tmpDate;
                //changed culture for compatibility with major version change from 3.2 to 64
                System.Globalization.CultureInfo culture = System.Globalization.CultureInfo.CreateSpecificCulture("en-US");
                System.Globalization.DateTimeStyles styles = System.Globalization.DateTimeStyles.None;
                if (sBoardInfo != "" && sBoardInfo != null)
                {

                    // The info string has the form
                    // prefix::name|title|assemblyId::timestamp-or-version; a single token is only
                    // the board name.
                    string[] tokens = sBoardInfo.Split(new string[] { "::" }, StringSplitOptions.None);
                    if (tokens != null)
                    {
                        if (tokens.Length == 1)
                        {
                            boardName = tokens[0];
                        }
                        else if (tokens.Length == 2)
                        {
                            prefix = tokens[0];
                            string[] tokensFromBoardName = tokens[1].Split(new string[] { "|" }, StringSplitOptions.None);
                            boardName = tokensFromBoardName[0];
                            if (tokensFromBoardName.Length == 3)
                            {
                                title = tokensFromBoardName[1];
                                engReleaseAssemID = tokensFromBoardName[2];
                            }
                        }
                        else
                        {
                            prefix = tokens[0];
                            string[] tokensFromBoardName = tokens[1].Split(new string[] { "|" }, StringSplitOptions.None);
                            boardName = tokensFromBoardName[0];
                            if (tokensFromBoardName.Length == 3)
                            {
                                title = tokensFromBoardName[1];
                                engReleaseAssemID = tokensFromBoardName[2];
                            }
                            // US culture is tried first, then the current culture; text that fails
                            // both is kept as a version number.
                            if (DateTime.TryParse(tokens[2], culture, styles, out tmpDate))
                            {
                                timestamp = tmpDate;
                            }
                            //This is a Fallback for backward compatibility
                            else if (DateTime.TryParse(tokens[2], out tmpDate))
                            {
                                timestamp = tmpDate;
                            }
                            else
                            {
                                version = tokens[2];
                            }
                        }
                    }
                }
            }

            public void SetTimestampFromTicks(long ticks)
            {
                timestamp = DateTime.MinValue.AddTicks(ticks);
            }

            public long GetVersionAsLong()
            {
                // Ticks are used when a timestamp is set, otherwise the numeric version; text that
                // does not parse gives 0.
                if (timestamp != DateTime.MinValue)
                    return timestamp.Ticks;
                else
                {
                    long v = 0;
                    long.TryParse(version, out v);
                    return v;
                }
            }
            public bool IsEqualTo(EDMDBoardInfo bi)
            {
                return ((bi.boardName == this.boardName) &&
                    (bi.GetVersionAsLong() == this.GetVersionAsLong()));
            }

            public override string ToString()
            {
                if (timestamp != DateTime.MinValue)
                {
                    //InvariantCulture uses a format of mm/dd/yyyy
                    return this.prefix + "::" + this.boardName + "::" + this.timestamp.ToString("MM/dd/yy HH:mm:ss");
                }
                else
                {
                    return this.prefix + "::" + this.boardName + "::" + this.version;
                }
            }
        }
    }
}
