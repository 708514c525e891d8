/*
 * Converts a parsed EDMD data set body into a revision inside a cwUDTDEF.clsECADRevisions
 * collection, and supplies the lookups that conversion uses over the body's own collections. ToUDT
 * is the entry point: it builds the board, keepouts, parts and notes through the ToUDTxxx helpers
 * and then picks one of four paths: create the collection, append a revision, replace a matched
 * revision in place, or stamp response details onto a matched revision and return early. Change
 * and response notes travel between old and new revisions by matching components with
 * FindComponentInRev and instances with FindInstance. The lookups are linear scans that return the
 * first element with a matching id, or null when the source collection is null or nothing matches.
 * ToUDT reads and writes the shared fields mChanges and revStatus, and reads hasRejections and
 * version.
 */
using System;

namespace EDMD {

    public partial class EDMDDataSetBody : EDMDBase {

        /// <summary>
        /// Collects the IDX_TRANSACTION_ID user property from each transaction whose Change is set,
        /// skipping null or empty values. The result stays null, not an empty array, when changes
        /// is null, has no AbstractChanges, or yields no id. ToUDT uses the result to find an
        /// earlier revision by transaction and to fill TransactionIDS on a new revision.
        /// </summary>
        public string[] GetTransactionIds(EDMDChanges changes)
        {
            string[] result = null;
            string transactionId = "";

            if(changes != null && changes.AbstractChanges != null)
            {
                foreach(EDMDTransaction t in changes.AbstractChanges)
                {
                    if(t.Change != null)
                    {
                        // Only the first change of each transaction is read, so an id carried on a
                        // later change of the same transaction is not collected.
                        transactionId = GetPropertyValueByName("IDX_TRANSACTION_ID", t.GetFirstChange().UserProperty);
                        if(!string.IsNullOrEmpty(transactionId))
                        {
                            Common.AddItem<string>(ref result, transactionId);
                        }
                    }
                }
            }

            return result;
        }

        /// <summary>
        /// A non-empty header Creator wins. Otherwise the Login of the header's latest history
        /// record is used, and the empty string when there is no record. ToUDT uses this value for
        /// every ChangedBy and ResponseBy field it fills.
        /// </summary>
        public string GetCreator()
        {
            if (!string.IsNullOrEmpty(this.parent.Header.Creator))
            {
                return parent.Header.Creator;
            }

            EDMDHistoryRecord history = this.parent.Header.GetLatestHistoryRecord();
            if (history != null)
            {
                return history.Login;
            }

            return "";
        }

        /// <summary>
        /// Returns the first instance in instances that matches instToFind, or null. When
        /// instToFind has a RefDes, only RefDes is compared. For example, RefDes "R1" with ID "7"
        /// matches an instance with RefDes "R1" and any ID, and never falls back to ID. Only when
        /// RefDes is null or empty are the IDs compared, and a null ID matches nothing.
        /// </summary>
        public cwUDTDEF.clsInstance FindInstance(cwUDTDEF.clsInstance instToFind, cwUDTDEF.clsInstance[] instances)
        {
            if (instToFind == null || instances == null)
            {
                return null;
            }

            foreach (cwUDTDEF.clsInstance i in instances)
            {
                if (!string.IsNullOrEmpty(instToFind.RefDes))
                {
                    if (instToFind.RefDes == i.RefDes)
                    {
                        return i;
                    }
                }
                else if (instToFind.ID == i.ID && instToFind.ID != null)
                {
                    return i;
                }
            }

            return null;
        }

        /// <summary>
        /// Copies change notes from existingRev onto the first board of newRev and onto every
        /// keepout, keep-in, hole and component on that board, using the component overload below
        /// for each one. It returns without action when either revision, the new revision's objECAD
        /// or its board list is null. Each list is skipped when it is null.
        /// </summary>
        public void GetNotesFromExistingRev(cwUDTDEF.clsRevision newRev, cwUDTDEF.clsRevision existingRev)
        {
            if(newRev == null || existingRev == null)
            {
                return;
            }

            if(newRev.objECAD == null)
            {
                return;
            }

            if(newRev.objECAD.Boards == null)
            {
                return;
            }

            // The board goes through FindComponentInRev's BOARD case, which resolves straight to
            // the existing revision's first board, so the overload copies only the first
            // instance's change note.
            GetNotesFromExistingRev(newRev.objECAD.Boards[0], existingRev);

            if (newRev.objECAD.Boards[0].CompKeepOuts != null)
            {
                foreach (cwUDTDEF.clsKeepout k in newRev.objECAD.Boards[0].CompKeepOuts)
                {
                    GetNotesFromExistingRev(k, existingRev);
                }
            }

            if (newRev.objECAD.Boards[0].CompKeepIns != null)
            {
                foreach (cwUDTDEF.clsKeepout k in newRev.objECAD.Boards[0].CompKeepIns)
                {
                    GetNotesFromExistingRev(k, existingRev);
                }
            }

            if (newRev.objECAD.Boards[0].HoleKeepOuts != null)
            {
                foreach (cwUDTDEF.clsKeepout k in newRev.objECAD.Boards[0].HoleKeepOuts)
                {
                    GetNotesFromExistingRev(k, existingRev);
                }
            }

            if (newRev.objECAD.Boards[0].RouteKeepOuts != null)
            {
                foreach (cwUDTDEF.clsKeepout k in newRev.objECAD.Boards[0].RouteKeepOuts)
                {
                    GetNotesFromExistingRev(k, existingRev);
                }
            }

            if (newRev.objECAD.Boards[0].RouteKeepIns != null)
            {
                foreach (cwUDTDEF.clsKeepout k in newRev.objECAD.Boards[0].RouteKeepIns)
                {
                    GetNotesFromExistingRev(k, existingRev);
                }
            }

            if (newRev.objECAD.Boards[0].SilkKeepOuts != null)
            {
                foreach (cwUDTDEF.clsKeepout k in newRev.objECAD.Boards[0].SilkKeepOuts)
                {
                    GetNotesFromExistingRev(k, existingRev);
                }
            }

            if (newRev.objECAD.Boards[0].TestPKeepOuts != null)
            {
                foreach (cwUDTDEF.clsKeepout k in newRev.objECAD.Boards[0].TestPKeepOuts)
                {
                    GetNotesFromExistingRev(k, existingRev);
                }
            }

            if (newRev.objECAD.Boards[0].TraceKeepOuts != null)
            {
                foreach (cwUDTDEF.clsKeepout k in newRev.objECAD.Boards[0].TraceKeepOuts)
                {
                    GetNotesFromExistingRev(k, existingRev);
                }
            }

            if (newRev.objECAD.Boards[0].ViaKeepOuts != null)
            {
                foreach (cwUDTDEF.clsKeepout k in newRev.objECAD.Boards[0].ViaKeepOuts)
                {
                    GetNotesFromExistingRev(k, existingRev);
                }
            }

            if (newRev.objECAD.Boards[0].NonPlatedHoles != null)
            {
                foreach (cwUDTDEF.clsHole h in newRev.objECAD.Boards[0].NonPlatedHoles)
                {
                    GetNotesFromExistingRev(h, existingRev);
                }
            }

            if (newRev.objECAD.Boards[0].PlatedHoles != null)
            {
                foreach (cwUDTDEF.clsHole h in newRev.objECAD.Boards[0].PlatedHoles)
                {
                    GetNotesFromExistingRev(h, existingRev);
                }
            }

            if (newRev.objECAD.Boards[0].Components != null)
            {
                foreach (cwUDTDEF.clsComponent c in newRev.objECAD.Boards[0].Components)
                {
                    GetNotesFromExistingRev(c, existingRev);
                }
            }
        }

        /// <summary>
        /// Finds the counterpart of comp in rev. First comp.Type picks the list of rev's first
        /// board to search. BOARD returns that board at once without matching, Component and
        /// Package share the Components list, and any type without a case leaves the list null, so
        /// the result is null. Returns null when comp or rev is null or the revision has no boards.
        /// </summary>
        public cwUDTDEF.clsBaseComponent FindComponentInRev(cwUDTDEF.clsBaseComponent comp, cwUDTDEF.clsRevision rev)
        {
            cwUDTDEF.clsBaseComponent[] components = null;
            cwUDTDEF.clsBaseComponent foundComp = null;

            if (comp == null || rev == null)
            {
                return null;
            }

            if(rev.objECAD.Boards == null)
            {
                return null;
            }

            switch (comp.Type)
            {
                case cwUDTDEF.clsBaseComponent.ComponentType.BOARD:
                    {
                        return rev.objECAD.Boards[0];
                    }
                case cwUDTDEF.clsBaseComponent.ComponentType.KPI_COMPONENTS:
                    {
                        components = rev.objECAD.Boards[0].CompKeepIns; break;
                    }
                case cwUDTDEF.clsBaseComponent.ComponentType.KPO_COMPONENTS:
                    {
                        components = rev.objECAD.Boards[0].CompKeepOuts; break;
                    }
                case cwUDTDEF.clsBaseComponent.ComponentType.Component:
                case cwUDTDEF.clsBaseComponent.ComponentType.Package:
                    {
                        components = rev.objECAD.Boards[0].Components; break;
                    }
                case cwUDTDEF.clsBaseComponent.ComponentType.HOLE_KEEPOUT:
                    {
                        components = rev.objECAD.Boards[0].HoleKeepOuts; break;
                    }
                case cwUDTDEF.clsBaseComponent.ComponentType.NONPLATTED_HOLE:
                    {
                        components = rev.objECAD.Boards[0].NonPlatedHoles; break;
                    }
                case cwUDTDEF.clsBaseComponent.ComponentType.OUTLINE:
                    {
                        components = rev.objECAD.Boards[0].OtherOutlines; break;
                    }
                case cwUDTDEF.clsBaseComponent.ComponentType.PLATTED_HOLE:
                    {
                        components = rev.objECAD.Boards[0].PlatedHoles; break;
                    }
                case cwUDTDEF.clsBaseComponent.ComponentType.RI_ROUTE:
                    {
                        components = rev.objECAD.Boards[0].RouteKeepIns; break;
                    }
                case cwUDTDEF.clsBaseComponent.ComponentType.RO_ROUTE:
                    {
                        components = rev.objECAD.Boards[0].RouteKeepOuts; break;
                    }
                case cwUDTDEF.clsBaseComponent.ComponentType.SILKSCREEN_FEATURE:
                    {
                        components = rev.objECAD.Boards[0].SilkKeepOuts; break;
                    }
                case cwUDTDEF.clsBaseComponent.ComponentType.TEST_PIN:
                    {
                        components = rev.objECAD.Boards[0].TestPKeepOuts; break;
                    }
                case cwUDTDEF.clsBaseComponent.ComponentType.TRACK:
                    {
                        components = rev.objECAD.Boards[0].TraceKeepOuts; break;
                    }
                case cwUDTDEF.clsBaseComponent.ComponentType.VIA_FEATURE:
                    {
                        components = rev.objECAD.Boards[0].ViaKeepOuts; break;
                    }
                default:
                    {
                        break;
                    }
            }

            // Elements are tested in list order, and the first element that passes either the ID
            // test or the name test ends the scan, so an earlier name match wins over a later ID
            // match.
            if (components != null)
            {
                foreach (cwUDTDEF.clsBaseComponent c in components)
                {
                    // The ID test needs a non-empty ID on comp. Otherwise names must match and
                    // comp's name must be non-empty. If comp has a part number it must also match:
                    // name "U1" with part "P-1" skips a "U1" whose part is "P-2", while name "U1"
                    // with an empty part number takes the first "U1".
                    if (c.ID == comp.ID && !string.IsNullOrEmpty(comp.ID))
                    {
                        foundComp = c;
                        break;
                    }
                    else if (comp.Name == c.Name && !string.IsNullOrEmpty(comp.Name))
                    {
                        if (!string.IsNullOrEmpty(comp.PartNumber))
                        {
                            if (comp.PartNumber == c.PartNumber)
                            {
                                foundComp = c;
                                break;
                            }
                        }
                        else
                        {
                            foundComp = c;
                            break;
                        }
                    }
                }
            }

            return foundComp;
        }

        /// <summary>
        /// Pushes notes from the freshly converted comps onto the matching instances in rev, the
        /// reverse of GetNotesFromExistingRev. A change or response note overwrites the target only
        /// when it is non-empty, so an empty note in the new file keeps the note already stored. A
        /// null comps array does nothing. Components or instances with no match are skipped.
        /// </summary>
        public void SetNotesToRev(cwUDTDEF.clsBaseComponent[] comps, cwUDTDEF.clsRevision rev)
        {
            cwUDTDEF.clsBaseComponent foundComp = null;
            cwUDTDEF.clsInstance foundInst = null;

            if (comps != null)
            {
                foreach (cwUDTDEF.clsBaseComponent comp in comps)
                {
                    foundComp = FindComponentInRev(comp, rev);

                    if (foundComp != null)
                    {
                        if (comp.Instances != null)
                        {
                            foreach (cwUDTDEF.clsInstance inst in comp.Instances)
                            {
                                foundInst = FindInstance(inst, foundComp.Instances);

                                if (foundInst != null)
                                {
                                    if (!string.IsNullOrEmpty(inst.EDMDChangeNote))
                                    {
                                        foundInst.EDMDChangeNote = inst.EDMDChangeNote;
                                    }

                                    if (!string.IsNullOrEmpty(inst.EDMDResponseNote))
                                    {
                                        foundInst.EDMDResponseNote = inst.EDMDResponseNote;
                                    }
                                }
                            }
                        }
                    }
                }
            }

        }

        /// <summary>
        /// Pulls change notes from existingRev into newComp's instances. Response notes are not
        /// copied in this direction. Unlike SetNotesToRev, the found note is copied even when it is
        /// null or empty, so it replaces whatever the new instance held.
        /// </summary>
        public void GetNotesFromExistingRev(cwUDTDEF.clsBaseComponent newComp, cwUDTDEF.clsRevision existingRev)
        {
            cwUDTDEF.clsBaseComponent foundComp = null;
            cwUDTDEF.clsInstance foundInst = null;

            if (newComp == null || existingRev == null)
            {
                return;
            }

            foundComp = FindComponentInRev(newComp, existingRev);

            if (foundComp != null)
            {
                // The board is handled by position: only the first instance gets the first found
                // instance's change note, and the method returns before the per-instance matching
                // below.
                if (foundComp.Type == cwUDTDEF.clsBaseComponent.ComponentType.BOARD)
                {
                    if (newComp.Instances != null)
                    {
                        newComp.Instances[0].EDMDChangeNote = foundComp.Instances[0].EDMDChangeNote;
                    }

                    return;
                }

                if (newComp.Instances != null)
                {
                    foreach (cwUDTDEF.clsInstance i in newComp.Instances)
                    {
                        // Each new instance is paired by RefDes or ID through FindInstance.
                        // Instances with no counterpart keep their own note.
                        foundInst = FindInstance(i, foundComp.Instances);
                        if (foundInst != null)
                        {
                            i.EDMDChangeNote = foundInst.EDMDChangeNote;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Maps the body's schema version to the source format recorded on a new revisions
        /// collection. v12, v20 and v30 have their own values, and any other version falls back to
        /// the same value as v20.
        /// </summary>
        private cwUDTDEF.clsECADRevisions.eSourceFormat GetSourceFormat()
        {
            switch (version)
            {
                case Namespaces.EDMDSchemaVersion.v12:
                    {
                        return cwUDTDEF.clsECADRevisions.eSourceFormat.SF_EDMD_500a;
                    }

                case Namespaces.EDMDSchemaVersion.v20:
                    {
                        return cwUDTDEF.clsECADRevisions.eSourceFormat.SF_EDMD_600a;
                    }

                case Namespaces.EDMDSchemaVersion.v30:
                    {
                        return cwUDTDEF.clsECADRevisions.eSourceFormat.SF_EDMD_700;
                    }

                default:
                    {
                        return cwUDTDEF.clsECADRevisions.eSourceFormat.SF_EDMD_600a;
                    }
            }
        }

        /// <summary>
        /// Reads the file line by line and returns true at the first non-empty line that contains
        /// className or productName, compared case-insensitively. A missing file returns false.
        /// When nothing matches, the whole file is read. In ToUDT the result is passed to
        /// ToUDTParts.
        /// </summary>
        private bool CheckForAltiumFile(string FilenameIn, string className, string productName)
        {
            if(!global::System.IO.File.Exists(FilenameIn))
            {
                return false;
            }
            
            System.IO.StreamReader fr = new System.IO.StreamReader(FilenameIn);

            string buff = "";
            bool hasAltiumLibraryData = false;

            while (!fr.EndOfStream)
            {
                buff = fr.ReadLine();
                if (buff != "")
                {
                    if ((buff.IndexOf(className, StringComparison.InvariantCultureIgnoreCase) != -1) || (buff.IndexOf(productName, StringComparison.InvariantCultureIgnoreCase) != -1))
                    {
                        hasAltiumLibraryData = true;
                        break;
                    }
                }
            }

            fr.Close();
            fr.Dispose();

            return hasAltiumLibraryData;
        }

        /// <summary>
        /// Same line-by-line scan as CheckForAltiumFile, with a single search string. Returns false
        /// for a missing file or when no line contains systemName, compared case-insensitively.
        /// </summary>
        private bool CheckForMentorFile(string FilenameIn, string systemName)
        {
            if(!global::System.IO.File.Exists(FilenameIn))
            {
                return false;
            }

            System.IO.StreamReader fr = new System.IO.StreamReader(FilenameIn);

            string buff = "";
            bool isMentor = false;

            while(!fr.EndOfStream)
            {
                buff = fr.ReadLine();
                if (buff != "")
                {
                    if(buff.IndexOf(systemName, StringComparison.InvariantCultureIgnoreCase) != -1)
                    {
                        isMentor = true;
                        break;
                    }
                }
            }

            fr.Close();
            fr.Dispose();

            return isMentor;
        }

        /// <summary>
        /// Turns this body into a revision in revs, which is created when null and is also the
        /// return value. On a matched revision with an undefined status, it only copies notes and
        /// change details onto that revision and returns early. Otherwise it adds or replaces a
        /// revision, fills its change or response details, attaches board content, builds layers
        /// and vias, and settles status and synchronisation. Import problems are added to
        /// importErrs by the ToUDTxxx helpers.
        /// </summary>
        public cwUDTDEF.clsECADRevisions ToUDT(string fileName, EDMDChanges changes, ref cwUDTDEF.clsECADRevisions revs, EDMDMain.EDMDBoardInfo boardInfo, ref cwUDTDEF.clsImportError[] importErrs, DateTime fileTime)
        {
            double thickness = 0;
            DateTime updatedDate = DateTime.MinValue;
            bool retrieved = false;
            cwUDTDEF.clsRevision rev = null;
            cwUDTDEF.clsRevision existingRev = null;

            // Stored in the field so that the accept or reject step near the end can test whether
            // any changes came with the file.
            mChanges = changes;
            // The fileTime argument is replaced by EDMDMain.FileTime's result. That value is the
            // fallback timestamp whenever the changes carry no usable one.
            fileTime = EDMDMain.FileTime(fileName, fileTime);

            SetItemInstanceParents();

            string[] transationIds = GetTransactionIds(changes);

            // thickness is filled here by reference and consumed later by ToUDTLayers, so it must
            // survive unchanged until that call.
            cwUDTDEF.clsBoard board = ToUDTBoard(boardInfo, revs, ref importErrs, ref thickness);
            cwUDTDEF.clsKeepout[] keepOuts = ToUDTKeepout(boardInfo, revs, ref importErrs);
            // Both scans reopen the file as text. Their booleans only steer how ToUDTParts builds
            // components.
            bool hasAltiumLibraryData = CheckForAltiumFile(fileName, "PADSVX", "ALLEGRO");            
            bool isMentor = CheckForMentorFile(fileName, "Expedition");
            cwUDTDEF.clsComponent[] comps = ToUDTParts(boardInfo, EDMDBase.UnitsEnum.Metric, EDMDBase.AngularUnitsEnum.Degs, revs, ref importErrs, hasAltiumLibraryData, isMentor);
            cwUDTDEF.clsNote[] notes = ToUDTNotes();

            // With no board, rev stays null, nothing is added, and the method returns revs as
            // passed in, possibly null.
            if (board != null)
            {
                if (revs == null)
                {
                    // object has no EDMD file imported and only the current native file
                    revs = new cwUDTDEF.clsECADRevisions();
                    revs.ECADFilePath = board.Name;
                    revs.ECADLibraryFilePath = "";
                    revs.objECAD.CreationDate = DateTime.Now.ToShortDateString();
                    revs.SourceFormat = GetSourceFormat();
                    // Board renamed clone for MCADs. Change back rev to native filename
                    revs.BoardName = board.Name;
                    revs.FileType = "BOARD_FILE";
                    revs.SourceAppVendor = "EDMD";                
                    revs.Units = cwUDTDEF.clsECADRevisions.IDFUnits.IDF_MM;
                    // The code takes the collection's first revision as the one to fill rather
                    // than calling AddRevision.
                    rev = revs.Revisions[0];
                    rev.EDMDChangedBy = GetCreator();
                    rev.EDMDChangedDate = fileTime;
                    rev.EDMDChangeSystem = parent.Header.CreatorSystem;
                    
                    // The comparison is exact and case-sensitive.
                    if(rev.EDMDChangeSystem == "SOLIDWORKS")
                    {
                        rev.Owner = cwUDTDEF.clsRevision.RevisionOwner.MCAD;
                    }

                    rev.EDMDChangeFile = global::System.IO.Path.GetFileName(fileName);
                }
                else
                {
                    // The match is first by revision id, from the board version number. Only if
                    // that fails is it tried by transaction ids. A transaction match that is
                    // already Accepted is dropped, so an accepted revision is never reused and a
                    // new one is appended instead.
                    existingRev = revs.GetRevisionById(boardInfo.GetVersionAsLong());
                    if(existingRev == null)
                    {
                        if (transationIds != null)
                        {
                            existingRev = revs.GetRevisionByTransactionId(transationIds);
                            if (existingRev != null)
                            {
                                if (existingRev.GetRevisionStatus() == cwUDTDEF.clsRevision.RevisionStatus.Accepted)
                                {
                                    existingRev = null;
                                }
                            }
                        }                            
                    }

                    if (existingRev == null)
                    {
                        // need to add a new revision to udt file                            
                        rev = revs.AddRevision();
                    }
                    else
                    {
                        // responses may need a new revision because they can meet the time stamps of previous changes
                        if (revStatus != cwUDTDEF.clsRevision.RevisionStatus.NOT_DEFINED)
                        {
                            // With a defined revStatus, a fresh revision takes the old one's slot.
                            // It keeps the old RevisionID, Timestamp and layer data, but board
                            // content, notes and change fields are rebuilt below.
                            rev = new cwUDTDEF.clsRevision();
                            rev.RevisionID = existingRev.RevisionID;
                            rev.Timestamp = existingRev.Timestamp;
                            rev.objECAD.Layers = existingRev.objECAD.Layers;
                            rev.objECAD.nLayers = existingRev.objECAD.nLayers;

                            // adding back in to ecad file path otherwise this leads to mismatch errors in the ReceiveChangeFromEDMD function
                            rev.ECADFilePath = fileName;

                            // Writing to the same index keeps the revision order unchanged.
                            revs.Revisions[revs.GetRevisionPosition(existingRev)] = rev;
                        }
                        else
                        {
                            // Response with no defined status: the matched revision is updated in
                            // place and no new revision is made. Its board gets this file's
                            // instances only if it had none.
                            if (existingRev.objECAD.Boards[0].Instances == null)
                            {
                                existingRev.objECAD.Boards[0].Instances = board.Instances;
                            }

                            // any responding to changes get the ecad change timestamp and files
                            existingRev.EDMDChangedBy = GetCreator();

                            // Timestamp choice: the changes' own timestamp is used unless it could
                            // not be read or equals default(DateTime), in which case the
                            // non-default fileTime is used. If both are missing, EDMDChangedDate
                            // keeps its old value.
                            retrieved = changes != null && changes.GetTimeStamp(out updatedDate);

                            if ((!retrieved || updatedDate == default(DateTime)) && fileTime != default(DateTime))
                            {
                                updatedDate = fileTime;
                                retrieved = true;
                            }

                            if (retrieved)
                            {
                                existingRev.EDMDChangedDate = updatedDate;
                            }

                            existingRev.EDMDChangeSystem = parent.Header.CreatorSystem;
                            existingRev.EDMDChangeFile = global::System.IO.Path.GetFileName(fileName);

                            // Notes go from the new keepouts, parts, non-plated holes and plated
                            // holes into existingRev. Only non-empty notes overwrite, so notes
                            // already on the revision survive where this file has none.
                            cwUDTDEF.clsBaseComponent[] comptorev = keepOuts;
                            SetNotesToRev(comptorev, existingRev);
                            comptorev = comps;
                            SetNotesToRev(comptorev, existingRev);
                            comptorev = board.NonPlatedHoles;
                            SetNotesToRev(comptorev, existingRev);
                            comptorev = board.PlatedHoles;
                            SetNotesToRev(comptorev, existingRev);

                            // processed response so leave
                            return revs;
                        }
                    }
                }

                // Without changes, none of the ChangedBy or ResponseBy details are filled here.
                // Only a revision created with the collection already got its change fields above.
                if (changes != null)                
                {
                    retrieved = changes.GetTimeStamp(out updatedDate);

                    // Same fallback as in the response branch: a missing or default change
                    // timestamp is replaced by a non-default fileTime.
                    if ((!retrieved || updatedDate == default(DateTime)) && fileTime != default(DateTime))
                    {
                        updatedDate = fileTime;
                        retrieved = true;
                    }

                    // existingRev is non-null here only on the replacement path. The change
                    // details are carried over from the old revision, and this file is recorded as
                    // the response.
                    if (existingRev != null)
                    {
                        rev.EDMDChangedBy = existingRev.EDMDChangedBy;
                        rev.EDMDChangedDate = existingRev.EDMDChangedDate;
                        rev.EDMDChangeSystem = existingRev.EDMDChangeSystem;
                        rev.EDMDChangeFile = existingRev.EDMDChangeFile;

                        rev.EDMDResponseBy = GetCreator();

                        if (retrieved)
                        {
                            rev.EDMDResponseDate = updatedDate;
                        }

                        rev.EDMDResponseSystem = parent.Header.CreatorSystem;
                        rev.EDMDResponseFile = global::System.IO.Path.GetFileName(fileName);

                        // The replacement board takes the old board's instances only when this
                        // file supplied none, so per-instance notes can still be matched.
                        if (board.Instances == null)
                        {
                            board.Instances = existingRev.objECAD.Boards[0].Instances;
                        }
                    }
                    else
                    {
                        // For a newly added revision, IsResponse decides whether this file fills
                        // the response fields or the change fields.
                        if (IsResponse())
                        {
                            rev.EDMDResponseBy = GetCreator();

                            if (retrieved)
                            {
                                rev.EDMDResponseDate = updatedDate;
                            }

                            rev.EDMDResponseSystem = parent.Header.CreatorSystem;
                            rev.EDMDResponseFile = global::System.IO.Path.GetFileName(fileName);
                        }
                        else
                        {
                            rev.EDMDChangedBy = GetCreator();

                            if (retrieved)
                            {
                                rev.EDMDChangedDate = updatedDate;
                            }

                            rev.EDMDChangeSystem = parent.Header.CreatorSystem;
                            rev.EDMDChangeFile = global::System.IO.Path.GetFileName(fileName);
                        }
                    }
                }

                // The revision id is set from the board version, the same value used for the
                // lookup by id above, so re-importing the same version finds this revision.
                rev.ECADFilePath = fileName;
                rev.objECAD.AddExistingBoard(ref board);
                rev.RevisionID = boardInfo.GetVersionAsLong();

                // Ownership first comes from this body's System id. A non-empty Actor on the first
                // abstract change then overrides it.
                rev.Owner = (cwUDTDEF.clsRevision.RevisionOwner)(GetUDTOwner(this.System.id));

                // A revision that already holds transaction ids keeps them. Fresh or replacement
                // revisions take the ids collected from this file.
                if(rev.TransactionIDS == null)
                {
                    rev.TransactionIDS = transationIds;
                }

                if (changes != null)
                {
                    rev.EDMDChangeObject = changes;

                    if(changes.AbstractChanges != null)
                    {
                        if(!string.IsNullOrEmpty(changes.AbstractChanges[0].Actor))
                        {
                            rev.Owner = (cwUDTDEF.clsRevision.RevisionOwner)(GetUDTOwner(changes.AbstractChanges[0].Actor));
                        }
                    }
                }

                // Null entries from the conversion helpers are skipped. Keepouts, parts and notes
                // are attached to the board after the board is added to the revision.
                if(keepOuts != null)
                {
                    for (int i = 0; i < keepOuts.Length; i++)
                    {
                        if (keepOuts[i] != null)
                        {
                            board.AddExistingKeepout(ref keepOuts[i]);           
                        }
                    }
                }

                if (comps != null)
                {
                    for (int i = 0; i < comps.Length; i++)
                    {
                        if (comps[i] != null)
                        {
                            board.AddExistingComponent(ref comps[i]);
                        }
                    }
                }

                if (notes != null)
                {
                    for (int i = 0; i < notes.Length; i++)
                    {
                        if (notes[i] != null)
                        {
                            board.AddExistingNote(ref notes[i]);
                        }
                    }
                }
            }

            // rev is still null only when no board was converted.
            if (rev == null)
            {
                return revs;
            }

            //if this is missed during the multitude of ToUDTxxxx calls then set it again after all other checks are made in ToUDT
            ToUDTLayers(rev.objECAD, thickness);

            //add keepouts for vias, layer by layer using net names
            ToUDTVias(rev.objECAD);

            // Change notes are pulled from the matched old revision. When a new revision was
            // appended, existingRev is null and this call does nothing.
            GetNotesFromExistingRev(rev, existingRev);

            // for full sync we need to accept (accepted not synchronised)
            if (rev.Owner == cwUDTDEF.clsRevision.RevisionOwner.MCAD)
            {
                // For MCAD-owned revisions the status comes only from hasRejections and overwrites
                // any earlier revStatus, so it is Rejected or Accepted and never NOT_DEFINED.
                if (hasRejections)
                {
                    revStatus = cwUDTDEF.clsRevision.RevisionStatus.Rejected;
                }
                else
                {
                    revStatus = cwUDTDEF.clsRevision.RevisionStatus.Accepted;
                }
            }

            rev.SetRevisionStatus(revStatus);

            // Accept or reject runs only when changes came with the file. A defined status and an
            // undefined status on an MCAD-owned revision pass different flag sets. Undefined
            // status on another owner skips the call.
            if (mChanges != null)
            {
                if (rev.GetRevisionStatus() != cwUDTDEF.clsRevision.RevisionStatus.NOT_DEFINED)
                {                  
                    revs.AcceptRejectRevision(revs.GetRevisionPosition(rev), true, false, false, true, false, false, "");
                }
                else
                {
                    // board flow
                    if (rev.Owner == cwUDTDEF.clsRevision.RevisionOwner.MCAD)
                    {
                        revs.AcceptRejectRevision(revs.GetRevisionPosition(rev), true, true, false, false, false, false, "");
                    }
                }
            }

            // Native paths are filled only when they equal the empty string, so an existing path
            // is kept and a null path is not replaced.
            if(revs.MCADNativeFilePath == "")
            {
                revs.MCADNativeFilePath = GetFileLocation(true);
            }

            if(revs.ECADNativeFilePath == "")
            {
                revs.ECADNativeFilePath = GetFileLocation(false);
            }

            // The flag is only ever set here, never cleared. An undefined status on a non-MCAD
            // revision leaves it as it was.
            if (rev.GetRevisionStatus() != cwUDTDEF.clsRevision.RevisionStatus.NOT_DEFINED || rev.Owner == cwUDTDEF.clsRevision.RevisionOwner.MCAD)
            {
                rev.synchronised = true;
            }
            return revs;    
        }

        private EDMDBase.UnitsEnum mUnits = EDMDBase.UnitsEnum.Metric;
        private int hasResponses = -1;

        public EDMDDataSetBody()
        {
        }

        /// <summary>
        /// Only System, UnitLength, version and useCompositeCurves are taken from template. Every
        /// other field keeps the value a new instance gets.
        /// </summary>
        public EDMDDataSetBody(EDMDDataSetBody template)
        {
            System = template.System;
            UnitLength = template.UnitLength;
            this.version = template.version;
            this.useCompositeCurves = template.useCompositeCurves;
        }

        /// <summary>
        /// Resolves the item instance to its item and returns the first stratum whose id equals the
        /// item's Shape, or null when the instance is null or no stratum matches.
        /// </summary>
        private EDMDStratum GetStratum(EDMDItemInstance iteminst)
        {
            if (iteminst == null)
            {
                return null;
            }

            EDMDItem item = GetItemById(iteminst.Item, Items());

            foreach(EDMDStratum s in Stratums())
            {
                if(item.Shape == s.id)
                {
                    return s;
                }
            }

            return null;
        }

        private EDMDStratum GetStratum(string id)
        {
            foreach(EDMDStratum s in Stratums())
            {
                if(id == s.id)
                {
                    return s;
                }
            }

            return null;
        }

        /// <summary>
        /// Returns the shape elements whose ids appear in the stratum's ShapeElement list. Results
        /// follow the order of ShapeElements(), not the stratum's list, and are null when nothing
        /// matches.
        /// </summary>
        private EDMDShapeElement[] GetShapes(EDMDStratum stratum)
        {
            EDMDShapeElement[] result = null;

            if(stratum == null)
            {
                return null;
            }

            if(stratum.ShapeElement == null)
            {
                return null;
            }

            foreach(EDMDShapeElement s in ShapeElements())
            {
                if (Array.IndexOf(stratum.ShapeElement, s.id) >= 0)
                {
                    Common.AddItem<EDMDShapeElement>(ref result, s);
                }
            }

            return result;
        }

        /// <summary>
        /// elementNo indexes the stratum's list of shape ids. For example, with two ids, elementNo
        /// 1 looks up the second id and elementNo 2 returns null. The id is then resolved against
        /// ShapeElements().
        /// </summary>
        private EDMDShapeElement GetShape(EDMDStratum stratum, int elementNo)
        {
            if (stratum == null)
            {
                return null;
            }

            if (stratum.ShapeElement == null)
            {
                return null;
            }

            if (stratum.ShapeElement.Length <= elementNo)
            {
                return null;
            }

            foreach (EDMDShapeElement shape in ShapeElements())
            {
                if (shape.id == stratum.ShapeElement[elementNo])
                {
                    return shape;
                }
            }

            return null;
        }

        /// <summary>
        /// Like the other by-id helpers below, this scans the whole collection in order, returns
        /// the first element with an equal id, and returns null when the collection itself is null.
        /// </summary>
        private EDMDShapeElement GetShapeById(string id)
        {
            if(ShapeElements() == null)
            {
                return null;
            }

            foreach (EDMDShapeElement s in ShapeElements())
            {
                if (s.id == id)
                {
                    return s;
                }
            }

            return null;
        }

        private EDMDAssemblyComponent GetAssemblyComponentById(string id)
        {
            if(AssemblyComponents() == null)
            {
                return null;
            }

            foreach(EDMDAssemblyComponent a in AssemblyComponents())
            {
                if(a.id == id)
                {
                    return a;
                }
            }

            return null;
        }

        private EDMDKeepOut GetKeepOutById(string id)
        {
            if(KeepOuts() == null)
            {
                return null;
            }

            foreach(EDMDKeepOut k in KeepOuts())
            {
                if(k.id == id)
                {
                    return k;
                }
            }

            return null;
        }

        private EDMDKeepIn GetKeepInById(string id)
        {
            if(KeepIns() == null)
            {
                return null;
            }

            foreach(EDMDKeepIn k in KeepIns())
            {
                if(k.id == id)
                {
                    return k;
                }
            }

            return null;
        }

        private EDMDInterStratumFeature GetInterStratumFeatureById(string id)
        {
            if(InterStratumFeatures() == null)
            {
                return null;
            }

            foreach(EDMDInterStratumFeature i in InterStratumFeatures())
            {
                if(i.id == id)
                {
                    return i;
                }
            }

            return null;
        }

        /// <summary>
        /// Returns the curve set whose id equals the shape's DefiningShape reference, or null when
        /// the shape, the curve sets or a match is missing.
        /// </summary>
        private EDMDCurveSet2d GetDefiningShape(EDMDShapeElement shape)
        {
            if(shape == null)
            {
                return null;
            }

            if(CurveSet2ds() == null)
            {
                return null;
            }

            foreach(EDMDCurveSet2d c in CurveSet2ds())
            {
                if(c.id == shape.DefiningShape)
                {
                    return c;
                }
            }

            return null;
        }

        /// <summary>
        /// Static, so it searches only the array it is given. Returns the first point with the id,
        /// or null when pts is null or holds no match.
        /// </summary>
        public static EDMDCartesianPoint GetPointById(string id, EDMDCartesianPoint[] pts)
        {
            EDMDCartesianPoint result = null;
            if (pts != null)
            {
                foreach (EDMDCartesianPoint p in pts)
                {
                    if (p.id == id)
                    {
                        result = p;
                        break;
                    }
                }
            }

            return result;
        }

        /// <summary>
        /// Resolves the polyline's point ids in their listed order, growing the array by one per
        /// resolved point. Ids with no point are skipped, so the result can be shorter than
        /// pl.Point. An id listed twice yields the same point twice. The result is null when
        /// nothing resolves.
        /// </summary>
        private EDMDCartesianPoint[] GetPoints(EDMDPolyLine pl)
        {
            EDMDCartesianPoint[] pts = null;
            int x = 0;

            if(pl == null)
            {
                return null;
            }

            foreach(string str in pl.Point)
            {
                foreach(EDMDCartesianPoint p in CartesianPoints())
                {
                    if(p.id == str)
                    {
                        x++;
                        Array.Resize(ref pts, x);
                        pts[x - 1] = p;
                        break;
                    }
                }
            }

            return pts;
        }

        /// <summary>
        /// Always returns two slots when the arc and point collection exist: index 0 is the start
        /// point and index 1 the end point. Either slot stays null when its id is not found. The
        /// scan stops early once both are filled.
        /// </summary>
        private EDMDCartesianPoint[] GetPoints(EDMDAngleProperty a)
        {
            if(a == null)
            {
                return null;
            }

            if(CartesianPoints() == null)
            {
                return null;
            }

            EDMDCartesianPoint[] pts = new EDMDCartesianPoint[2];

            foreach(EDMDCartesianPoint p in CartesianPoints())
            {
                if(p.id == a.StartPoint)
                {
                    pts[0] = p;
                }

                if(p.id == a.EndPoint)
                {
                    pts[1] = p;
                }

                if(pts[0] != null && pts[1] != null)
                {
                    break;
                }
            }

            return pts;
        }

        /// <summary>
        /// Searches the CurveSet2d5 collection, not CurveSet2ds(), and returns the first curve set
        /// with the id.
        /// </summary>
        private EDMDCurveSet2d GetCurveSet(string id)
        {
            if(CurveSet2d5 == null)
            {
                return null;
            }

            foreach(EDMDCurveSet2d c in CurveSet2d5)
            {
                if(c.id == id)
                {
                    return c;
                }
            }

            return null;
        }

        private EDMDPolyLine GetPolyLine(string id)
        {
            if(PolyLines() == null)
            {
                return null;
            }

            foreach(EDMDPolyLine p in PolyLines())
            {
                if(p.id == id)
                {
                    return p;
                }
            }

            return null;
        }

        /// <summary>
        /// Returns the first polyline whose id the composite curve reports through ContainsId.
        /// GetArc and GetCircle below apply the same test to arcs and circle centres.
        /// </summary>
        private EDMDPolyLine GetPolyLine(EDMDCompositeCurve curve)
        {
            if(curve == null || PolyLines() == null)
            {
                return null;
            }

            foreach(EDMDPolyLine p in PolyLines())
            {
                if (curve.ContainsId(p.id, true))
                {
                    return p;
                }
            }

            return null;
        }

        private EDMDAngleProperty GetArc(EDMDCompositeCurve curve)
        {
            if(curve == null || Arc == null)
            {
                return null;
            }

            foreach(EDMDAngleProperty a in Arc)
            {
                if(curve.ContainsId(a.id, true))
                {
                    return a;
                }
            }

            return null;
        }

        private EDMDCircleCenter GetCircle(EDMDCompositeCurve curve)
        {
            if (curve == null || CircleCentres() == null)
            {
                return null;
            }

            foreach (EDMDCircleCenter c in CircleCentres())
            {
                if (curve.ContainsId(c.id, true))
                {
                    return c;
                }
            }

            return null;            
        }

        /// <summary>
        /// Produces one new single-reference composite curve for each curve id in curve.Curve, in
        /// order. The result is null when the curve or its list is null.
        /// </summary>
        private EDMDCompositeCurve[] SplitCompositeCurve(EDMDCompositeCurve curve)
        {
            EDMDCompositeCurve[] result = null;
            EDMDCompositeCurve tmp = null;

            if(curve != null && curve.Curve != null)
            {
                foreach(string s in curve.Curve)
                {
                    tmp = new EDMDCompositeCurve("", s, "");
                    Common.AddItem<EDMDCompositeCurve>(ref result, tmp, "CCURVE", true);
                }
            }

            return result;
        }

        /// <summary>
        /// Expands each geometric element id of the curve set into composite curves. The id is
        /// tried as a composite curve, split into one entry per sub-curve, then as a polyline, an
        /// arc and a circle centre, and the first kind found wins. Ids matching nothing are
        /// skipped. x holds the running length: ids [cc1 with two curves, pl1] give x = 2 and then
        /// 3.
        /// </summary>
        private EDMDCompositeCurve[] GetCompositeCurves(EDMDCurveSet2d cs)
        {
            EDMDCompositeCurve[] ccs = null;
            int x = 0;
            bool found = false;

            if (cs == null)
            {
                return null;
            }

            if(cs.DetailedGeometricModelElement == null)
            {
                return null;
            }

            foreach(string s in cs.DetailedGeometricModelElement)
            {
                found = false;

                //try a composite curve
                if (CompositeCurves() != null)                
                {
                    foreach (EDMDCompositeCurve c in CompositeCurves())
                    {
                        if (c.id == s)
                        {
                            found = true;

                            // Appending split parts: the old length ccs1 is the copy offset, and x
                            // grows by the number of parts before the resize, so the new parts
                            // fill the tail exactly.
                            if(ccs != null)
                            {
                                int ccs1 = ccs.GetLength(0);
                                EDMDCompositeCurve[] ccs2 = SplitCompositeCurve(c);
                                x += ccs2.GetLength(0);
                                Array.Resize(ref ccs, x);
                                ccs2.CopyTo(ccs, ccs1);
                                break;
                            }
                            else
                            {
                                ccs = SplitCompositeCurve(c);
                                x += ccs.GetLength(0);
                                break;
                            }
                        }
                    }
                }

                if(PolyLines() != null && !found)
                {
                    foreach (EDMDPolyLine p in PolyLines())
                    {
                        if (p.id == s)
                        {
                            found = true;
                            x++;
                            Array.Resize(ref ccs, x);
                            ccs[x - 1] = new EDMDCompositeCurve(p);
                            break;
                        }
                    }
                }

                if(Arc != null && !found)
                {
                    foreach(EDMDAngleProperty a in Arc)
                    {
                        if(a.id == s)
                        {
                            found = true;
                            x++;
                            Array.Resize(ref ccs, x);
                            ccs[x - 1] = new EDMDCompositeCurve(a);
                            break;
                        }
                    }
                }

                if(CircleCentres() != null && !found)
                {
                    foreach(EDMDCircleCenter c in CircleCentres())
                    {
                        if(c.id == s)
                        {
                            found = true;
                            x++;
                            Array.Resize(ref ccs, x);
                            ccs[x - 1] = new EDMDCompositeCurve(c);
                            break;
                        }
                    }
                }
            }

            return ccs;
        }

        /// <summary>
        /// Returns the first circle centre in the curve set's element order, not the order of
        /// CircleCentres(), or null when none is referenced.
        /// </summary>
        private EDMDCircleCenter GetCircleCentre(EDMDCurveSet2d cs)
        {
            if (cs == null)
            {
                return null;
            }

            if (CircleCentres() == null)
            {
                return null;
            }

            foreach (string s in cs.DetailedGeometricModelElement)
            {
                foreach (EDMDCircleCenter c in CircleCentres())
                {
                    if (c.id == s)
                    {
                        return c;
                    }
                }
            }

            return null;
        }

        private EDMDCircleCenter GetCircleCentreById(string id)
        {
            if(CircleCentres() == null)
            {
                return null;
            }

            foreach (EDMDCircleCenter c in CircleCentres())
            {
                if (c.id == id)
                {
                    return c;
                }
            }

            return null;
        }

        /// <summary>
        /// Collects every circle centre the curve set references, in element order. A centre
        /// referenced twice appears twice. The result is null when there are no matches.
        /// </summary>
        public EDMDCircleCenter[] GetCircleCentres(EDMDCurveSet2d cs)
        {
            EDMDCircleCenter[] result = null;

            if(cs == null)
            {
                return null;
            }

            if(CircleCentres() == null)
            {
                return null;
            }

            foreach (string s in cs.DetailedGeometricModelElement)
            {
                foreach (EDMDCircleCenter c in CircleCentres())
                {
                    if (c.id == s)
                    {
                        Common.AddItem<EDMDCircleCenter>(ref result, c);
                    }
                }
            }

            return result;
        }
        
    }
}
