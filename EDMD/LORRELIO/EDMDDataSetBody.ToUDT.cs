/*
 * Converts a parsed EDMD data set body, with an optional set of changes, into a revision inside a
 * clsECADRevisions collection. ToUDT builds the board, keepouts, components and notes. It then
 * creates a new revision, replaces an existing one in its slot, or merges into an existing one and
 * returns early. On the full path it derives layers and vias, places component and keepout
 * instances on layers, sets owner and status, and may accept or reject the revision.
 * AddParentChildRelationship links component instances to holes and keepouts changed in the same
 * transaction, and ReadStackupLayerInformationFromBoardChange rebuilds layers from stack-up
 * assemblies; both read the mChanges field and the item tree, so ToUDT sets mChanges and the item
 * parents before it can call them.
 */
using cwUDTDEF;
using System;
using System.Collections;
using System.IO;

namespace LORRELIO
{
    /// <summary>
    /// Defines the <see cref="EDMDDataSetBody" />
    /// </summary>
    public partial class EDMDDataSetBody : EDMDBase
    {
        /// <summary>
        /// Returns an <see cref="EDMDDataSetBody"/> as a UDT representation.
        /// </summary>
        /// <param name="fileName">Path to the file that we are converting.</param>
        /// <param name="changes">Changes object holding a summary of the changes that we want to persist.</param>
        /// <param name="revs">A reference to the object that is manageing all the revisions for the model.</param>
        /// <param name="boardInfo">Information about the board being imported.</param>
        /// <param name="importErrs">Errors collected during the import.</param>
        /// <param name="msgType">The type of the message, e.g. Change or Response.</param>
        /// <param name="fileTime">The time of the archive's entry it was read from, when fileName is not on disk.</param>
        /// <returns>The <see cref="clsECADRevisions"/> persisted as a Universal Data Transform (UDT) <see cref="clsECADRevisions"/>.</returns>
        public clsECADRevisions ToUDT(string fileName, EDMDChanges changes, ref clsECADRevisions revs, EDMDMain.EDMDBoardInfo boardInfo, ref clsImportError[] importErrs, string msgType = "", DateTime fileTime = default(DateTime))
        {
            // Filled by ToUDTBoard through its ref parameter; it later sizes the fallback single
            // layer and is passed to the layer and copper readers.
            double boardThickness = 0;
            // Stays DateTime.MinValue until GetTimeStamp or the file time supplies a value; the
            // gotDate flags, not this value, decide whether a date is written to a revision.
            DateTime revTime = DateTime.MinValue;
            bool useNewObjectModel = false;
            bool createPOResp = false;
            // fileTime is replaced with what EDMDMain.FileTime derives from the file name and the
            // passed time; it is the fallback stamp used whenever the changes carry no time of
            // their own.
            fileTime = EDMD.EDMDMain.FileTime(fileName, fileTime);

            // The new object model needs both the project option and a changes object, so a data
            // set passed without changes never sets this flag, even though the layer branch
            // further down checks the option on its own.
            if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project && changes != null)
            {
                useNewObjectModel = true;
            }

            // The response test ignores case, and files whose name starts with MCAD_ keep the new
            // object model. Example: msgType "response" with file "ECAD_1.idx" turns the flag off,
            // while "mcad_1.idx" leaves it as set above.
            if ((string.Compare(msgType, "Response", true) == 0) && (Path.GetFileName(fileName).StartsWith("MCAD_", StringComparison.InvariantCultureIgnoreCase) == false))
            {
                //Component change info from such a response is not handled by the new object model.
                useNewObjectModel = false;

                // Only set when the collection already holds more than one revision; the flag is
                // used only as an argument to GetRevisionById below.
                if (revs != null && revs.nRevisions > 1)
                {
                    createPOResp = true;
                }
            }

            // The field must be set before the conversions below, because
            // AddParentChildRelationship and the layer branch read mChanges rather than the
            // parameter.
            mChanges = changes;

            //We need to set the parents because we use them to descend through the class tree. We can't do it in the
            //constructor because the parents are assigned with the added item. So this routine needs to be called after
            //we have built the tree.
            SetItemInstanceParents();

            clsRevision rev = null;
            clsRevision existingrev = null;

            // Taken before conversion so the ids can act as a second way to find an existing
            // revision and can be stamped on a new one.
            string[] transactionIds = GetTransactionIds(changes);

            //Convert the board and parts - add it to the existing revision.
            clsBoard b = ToUDTBoard(boardInfo, revs, ref importErrs, ref boardThickness, useNewObjectModel, msgType);
            // Keepouts are converted apart from the board and only attached to it after a revision
            // is chosen; in the merge path they are used just to carry notes.
            clsKeepout[] keepouts = ToUDTKeepout(boardInfo, revs, ref importErrs, useNewObjectModel, msgType);

            //Here we check whether the file is from PADSVX.
            bool altiumWithPADS = CheckForAltiumFile(fileName, "PADSVX");
            // Both flags depend only on the file name and are only passed on to ToUDTParts, which
            // is always called with metric length units and degree angles here.
            bool mentorWithExpedition = CheckForMentorFile(fileName, "Expedition");
            clsComponent[] comps = ToUDTParts(boardInfo, EDMDBase.UnitsEnum.Metric, EDMDBase.AngularUnitsEnum.Degs, revs, ref importErrs, altiumWithPADS, mentorWithExpedition, useNewObjectModel, msgType);
            clsNote[] notes = ToUDTNotes();

            // Parent-child links need the option, a changes object with abstract transactions, and
            // msgType exactly "Change"; this compare is case-sensitive, unlike the response test
            // above, so "change" skips the linking.
            if (cwOPTDEF.clsOptions.Instance.UseParentChildAssociation)
            {
                if (mChanges != null)
                {
                    if (mChanges.AbstractChanges != null)
                    {
                        if (string.Compare(msgType, "Change") == 0)
                        {
                            AddParentChildRelationship(ref b, ref comps, ref keepouts);
                        }
                    }
                }
            }

            // Without a board nothing below this block is attached; rev stays null, and the check
            // after the block returns revs unchanged, which is null when the caller passed none.
            if (b != null)
            {
                if (revs == null)
                {
                    //If we don't pass in the revs object, then just create a single revision object with this board and transform it to UDT.
                    revs = new clsECADRevisions();
                    revs.ECADFilePath = b.Name;
                    revs.ECADLibraryFilePath = "";
                    revs.objECAD.CreationDate = DateTime.Now.ToShortDateString();
                    revs.SourceFormat = GetSourceFormat();
                    revs.BoardName = b.Name;
                    revs.FileType = "BOARD_FILE";
                    revs.SourceAppVendor = "EDMD";
                    revs.Units = clsECADRevisions.IDFUnits.MM;
                    revs.Title = boardInfo.title;
                    revs.EngReleaseAssemID = boardInfo.engReleaseAssemID;

                    // Uses the revision at index 0 of the new collection instead of calling
                    // AddRevision, and fills its change fields from the creator, the resolved file
                    // time and the header.
                    rev = revs.Revisions[0];
                    rev.EDMDChangedBy = GetCreator();
                    rev.EDMDChangedDate = fileTime;
                    rev.EDMDChangeSystem = parent.Header.CreatorSystem;
                    // A SOLIDWORKS creator makes the revision MCAD-owned and takes the header
                    // description as its change note; ownership is decided again after the board
                    // is attached.
                    if (rev.EDMDChangeSystem == "SOLIDWORKS")
                    {
                        rev.Owner = clsRevision.RevisionOwner.MCAD;
                        rev.EDMDChangeNote = parent.Header.Description;
                    }
                    rev.EDMDChangeFile = Path.GetFileName(fileName);
                }
                else
                {
                    //Check for a previously imported revision.
                    //If MCAD Model for SOLIDWORKS is updated, we need to reload Change, no need adding a new revision,
                    //and keep IDX as well in loop
                    if (!(EDMDMain.ReloadIDX && msgType.Equals("change", StringComparison.OrdinalIgnoreCase) && parent.Header.CreatorSystem.Equals("SOLIDWORKS", StringComparison.OrdinalIgnoreCase)))
                    {
                        // First lookup is by the board version as a long. When ReloadIDX is on and
                        // a SOLIDWORKS change arrives, this lookup is skipped, existingrev stays
                        // null and AddRevision below adds a new revision.
                        existingrev = revs.GetRevisionById(boardInfo.GetVersionAsLong(), createPOResp);

                        if(existingrev==null)
                        {
                            if(transactionIds!=null)
                            {
                                existingrev = revs.GetRevisionByTransactionId(transactionIds);

                                if (existingrev!= null)
                                {
                                    // A revision matched by transaction id that is already
                                    // accepted is dropped, so AddRevision creates a separate
                                    // revision and the accepted one is left as it is.
                                    if(existingrev.GetRevisionStatus(false)==clsRevision.RevisionStatus.Accepted)
                                    {
                                        //We want to add a new revision as already approved.
                                        existingrev = null;
                                    }
                                }
                            }
                        }
                    }

                    //Break up change and response resulting from diff rev id
                    if (existingrev == null)
                    {
                        //We need to set up a new revision for this since the id is different.
                        rev = revs.AddRevision();
                    }
                    else
                    {
                        // revStatus is a field of this class and is not assigned earlier in this
                        // method. Any known status replaces the existing revision in its slot;
                        // Unknown merges this data into the existing revision and returns early.
                        if (revStatus != clsRevision.RevisionStatus.Unknown)
                        {
                            //Replace the existing revision with a new one that keeps its id, time stamp, layers and notes.
                            rev = new clsRevision();
                            // The replacement takes the existing id, timestamp, Layers and
                            // nLayers; RevisionID is set once more from the board version after
                            // the board is attached, overwriting this copy.
                            rev.RevisionID = existingrev.RevisionID;
                            rev.Timestamp = existingrev.Timestamp;
                            rev.objECAD.Layers = existingrev.objECAD.Layers;
                            rev.objECAD.nLayers = existingrev.objECAD.nLayers;
                            rev.ECADFilePath = fileName;

                            rev.EDMDChangeNote = existingrev.EDMDChangeNote;
                            // Note fallback depends on the model: in the new model an empty change
                            // note takes the header description, in the old model an empty
                            // response note does; the other note is carried over as it is.
                            if (useNewObjectModel && string.IsNullOrEmpty(rev.EDMDChangeNote))
                            {
                                rev.EDMDChangeNote = parent.Header.Description;
                            }

                            rev.EDMDResponseNote = existingrev.EDMDResponseNote;
                            if (!useNewObjectModel && string.IsNullOrEmpty(rev.EDMDResponseNote))
                            {
                                rev.EDMDResponseNote = parent.Header.Description;
                            }

                            // The new revision goes into the existing one's position, so the order
                            // of Revisions does not change; existingrev is no longer in the
                            // collection but is still read below for change fields, instances and
                            // notes.
                            revs.Revisions[revs.GetRevisionPosition(existingrev)] = rev;
                        }
                        else
                        {
                            //If the id is the same, we don't add a new rev. We just add this uuid to its Instances array.
                            if (existingrev.objECAD.Boards[0].Instances == null)
                            {
                                // Instances are copied only when the existing board has none;
                                // otherwise the instances of the converted board are not used in
                                // this path.
                                existingrev.objECAD.Boards[0].Instances = b.Instances;
                            }

                            //If this is a response, we must keep the change information and add response information to it.
                            existingrev.EDMDChangedBy = GetCreator();
                            bool gotDate = false;

                            if (changes != null)
                            {
                                // The date comes from the change stack first and from fileTime
                                // when that is not the default; if neither gives one, the existing
                                // changed date is left untouched.
                                gotDate = changes.GetTimeStamp(out revTime);
                            }

                            if (!gotDate)
                            {
                                //The change object didn't have the time from the stack.
                                if (fileTime != default(DateTime))
                                {
                                    revTime = fileTime;
                                    gotDate = true;
                                }
                            }

                            if (gotDate)
                            {
                                existingrev.EDMDChangedDate = revTime;
                            }

                            existingrev.EDMDChangeSystem = parent.Header.CreatorSystem;
                            existingrev.EDMDChangeFile = global::System.IO.Path.GetFileName(fileName);

                            //We need to add the notes.
                            clsBaseComponent[] parts = null;
                            parts = keepouts;
                            // Notes on keepouts, components and both hole kinds are copied onto
                            // the existing revision. The return right after means layers, vias,
                            // owner, status and synchronisation are not touched in this merge
                            // path.
                            SetNotesToRev(parts, existingrev);

                            parts = comps;
                            SetNotesToRev(parts, existingrev);

                            parts = b.NonPlatedHoles;
                            SetNotesToRev(parts, existingrev);

                            parts = b.PlatedHoles;
                            SetNotesToRev(parts, existingrev);

                            return revs;
                        }
                    }
                }

                // Change and response details are written only when a changes object exists;
                // otherwise rev keeps what was set when the collection was created, and an added
                // revision gets none.
                if (changes != null)
                {
                    bool gotDate = changes.GetTimeStamp(out revTime);

                    if (!gotDate)
                    {
                        //The change object didn't have the time from the stack.
                        if (fileTime != default(DateTime))
                        {
                            revTime = fileTime;
                            gotDate = true;
                        }
                    }

                    if (existingrev != null)
                    {
                        //If this is a response, we must keep the change information and add response information to it.
                        rev.EDMDChangedBy = existingrev.EDMDChangedBy;
                        // Replacement path: the change side is copied from the revision being
                        // replaced and this file is recorded as the response, so one revision
                        // holds both the original change and the answer to it.
                        rev.EDMDChangedDate = existingrev.EDMDChangedDate;
                        rev.EDMDChangeSystem = existingrev.EDMDChangeSystem;
                        rev.EDMDChangeFile = existingrev.EDMDChangeFile;

                        rev.EDMDResponseBy = GetCreator();
                        if (gotDate)
                        {
                            rev.EDMDResponseDate = revTime;
                        }
                        rev.EDMDResponseSystem = parent.Header.CreatorSystem;
                        rev.EDMDResponseFile = global::System.IO.Path.GetFileName(fileName);

                        if (b.Instances == null)
                        {
                            // If the converted board has no instances, it takes those of the
                            // replaced revision's first board.
                            b.Instances = existingrev.objECAD.Boards[0].Instances;
                        }
                    }
                    else
                    {
                        // Without an existing revision, IsResponse decides whether the header
                        // fills the response side or the change side; a newly created collection
                        // always arrives here when changes exist.
                        if (IsResponse() == true)
                        {
                            rev.EDMDResponseBy = GetCreator();
                            if (gotDate)
                            {
                                rev.EDMDResponseDate = revTime;
                            }
                            rev.EDMDResponseSystem = parent.Header.CreatorSystem;
                            rev.EDMDResponseFile = global::System.IO.Path.GetFileName(fileName);
                            rev.EDMDResponseNote = parent.Header.Description;
                        }
                        else
                        {
                            rev.EDMDChangedBy = GetCreator();
                            if (gotDate)
                            {
                                rev.EDMDChangedDate = revTime;
                            }
                            rev.EDMDChangeSystem = parent.Header.CreatorSystem;
                            rev.EDMDChangeFile = global::System.IO.Path.GetFileName(fileName);
                            rev.EDMDChangeNote = parent.Header.Description;
                        }
                    }
                }

                rev.ECADFilePath = fileName;
                // The board is attached before keepouts, components and notes are added to b
                // further down; the owner and status steps also run after this point.
                rev.objECAD.AddExistingBoard(ref b);
                // RevisionID always comes from the board version here, including in the
                // replacement path.
                rev.RevisionID = boardInfo.GetVersionAsLong();

                // The owner of the first system entry wins when it is MCAD; otherwise a SOLIDWORKS
                // change system means MCAD and anything else ECAD. The actor check below can still
                // override this result.
                if (clsInstance.InstanceOwner.MCAD == (GetUDTOwner(System[0].id)))
                {
                    rev.Owner = clsRevision.RevisionOwner.MCAD;
                }
                else
                {
                    if (rev.EDMDChangeSystem == "SOLIDWORKS")
                    {
                        rev.Owner = clsRevision.RevisionOwner.MCAD;
                    }
                    else
                    {
                        rev.Owner = clsRevision.RevisionOwner.ECAD;
                    }
                }

                // Transaction ids fill only an empty slot, so ids already present on the revision
                // are kept.
                if (rev.TransactionIDS == null)
                {
                    rev.TransactionIDS = transactionIds;
                }

                if (changes != null)
                {
                    rev.EDMDChangeObject = changes;

                    //If actor is available, we use it as owner
                    if (changes.AbstractChanges != null)
                    {
                        // Only the first abstract change's actor is read; a non-empty actor
                        // replaces the owner chosen above, with the owner value cast to the
                        // revision-owner enum.
                        if (!string.IsNullOrEmpty(changes.AbstractChanges[0].Actor))
                        {
                            rev.Owner = (cwUDTDEF.clsRevision.RevisionOwner)(GetUDTOwner(changes.AbstractChanges[0].Actor));
                        }
                    }
                }

                // Null entries in the converted arrays are skipped; each remaining keepout,
                // component and note is added to the board by ref.
                if (keepouts != null)
                {
                    for (int i = 0; i < keepouts.Length; i++)
                    {
                        if (keepouts[i] != null)
                        {
                            b.AddExistingKeepout(ref keepouts[i]);
                        }
                    }
                }

                if (comps != null)
                {
                    for (int i = 0; i < comps.Length; i++)
                    {
                        if (comps[i] != null)
                        {
                            b.AddExistingComponent(ref comps[i]);
                        }
                    }
                }

                if (notes != null)
                {
                    for (int i = 0; i < notes.Length; i++)
                    {
                        if (notes[i] != null)
                        {
                            b.AddExistingNote(ref notes[i]);
                        }
                    }
                }
            }
            // rev is null only when no board was built, and then no layer, status or path work is
            // done.
            if (rev == null)
            {
                return revs;
            }
            //EDMD - b.4.3 Beta
            if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
            {
                // With the project option and no changes the layers are built from the data set;
                // with changes only the stack-up or a single layer's bounds are revised further
                // down.
                if (mChanges == null)
                {
                    ToUDTLayers_New(rev.objECAD, boardThickness);

                    if (rev.objECAD.Layers == null || rev.objECAD.Layers.Length < 1)
                    {
                        // Fallback when no layers were produced: one PTH layer from 0 to
                        // boardThickness, with the board's first extrusion spanning the same
                        // range. Example: thickness 1.6 gives "Layer 1" with lower bound 0, upper
                        // bound 1.6, height 1.6 and nLayers 1.
                        rev.objECAD.Layers = new clsLayer[1];
                        rev.objECAD.Layers[0] = new clsLayer();
                        rev.objECAD.Layers[0].type = clsLayer.layerType.PTH;
                        rev.objECAD.Layers[0].upperBound = boardThickness;
                        rev.objECAD.Layers[0].lowerBound = 0;
                        rev.objECAD.Layers[0].height = boardThickness;
                        rev.objECAD.Layers[0].name = "Layer 1";
                        rev.objECAD.Boards[0].Shape.Extrusions[0].zMax = boardThickness;
                        rev.objECAD.Boards[0].Shape.Extrusions[0].zMin = 0;
                        rev.objECAD.nLayers = 1;
                        rev.objECAD.Layers[0].number = 0;

                        // Copper data is read only when the file offers it; the board has one
                        // layer here, so the multilayer flag is false.
                        if (EDMDMain.IsCopperDataAvialable(fileName))
                        {
                            ReadCopperDataForMultiLayerBoard(rev.objECAD, boardThickness, false);
                        }

                        ToUDTVias_New(rev.objECAD);
                    }
                    else
                    {
                        Boolean isMultiLayer = false;
                        int oldNLayer = rev.objECAD.Layers.Length;

                        // ArrangeUDTLayers may change the layer count, and any change in count is
                        // treated as a multilayer board for the copper read. Example: 1 layer
                        // before and 3 after sets isMultiLayer.
                        ArrangeUDTLayers(rev.objECAD);

                        if (oldNLayer != rev.objECAD.Layers.Length)
                        {
                            isMultiLayer = true;
                        }

                        // Layer 0 is numbered 0 after arranging, whatever number it had before.
                        rev.objECAD.Layers[0].number = 0;

                        if (EDMDMain.IsCopperDataAvialable(fileName))
                        {
                            ReadCopperDataForMultiLayerBoard(rev.objECAD, boardThickness, isMultiLayer);
                        }

                        ToUDTVias_New(rev.objECAD);
                    }
                }
                else
                {
                    //Revise board thickness if 'IDX_TRANSACTION_SUBTYPE2' = 'IDX_OBJECT_BOARD_CUTOUT'
                    Boolean bBoardCutout = false;
                    if (mChanges.AbstractChanges != null)
                    {
                        // Each change is classified from its user properties, and their order
                        // matters: the inner loop stops at a non-CHANGE type, at a non-MODIFY
                        // subtype1, or right after reading subtype2, so keys after that point are
                        // not read; transaction id keys are skipped.
                        foreach (EDMDTransaction t in mChanges.AbstractChanges)
                        {
                            if (null == t.Change) { continue; }
                            foreach (EDMDChange c in t.Change)
                            {
                                if (null == c.UserProperty) { continue; }

                                string strTransType = "";
                                string strSubType = "";

                                foreach (EDMDUserProperty u in c.UserProperty)
                                {
                                    if ("IDX_TRANSACTION_ID" == u.Key.ObjectName.ToUpper()) { continue; }

                                    else if ("IDX_TRANSACTION_TYPE" == u.Key.ObjectName.ToUpper())
                                    {
                                        if (u.GetValue().ToUpper() == "IDX_TRANSACTION_TYPE_CHANGE") { continue; }
                                        else { break; }
                                    }
                                    else if ("IDX_TRANSACTION_SUBTYPE1" == u.Key.ObjectName.ToUpper())
                                    {
                                        strTransType = u.GetValue();
                                        if (u.GetValue().ToUpper() != "IDX_TRANSACTION_TYPE_MODIFY") { break; }
                                    }
                                    else if ("IDX_TRANSACTION_SUBTYPE2" == u.Key.ObjectName.ToUpper())
                                    {
                                        strSubType = u.GetValue();
                                        // An outline or cutout subtype2 raises bBoardCutout; the
                                        // flag is shared across every change scanned, so one such
                                        // change is enough unless a later cutout change clears it.
                                        if (u.GetValue().ToUpper() == "IDX_OBJECT_BOARD_OUTLINE" || u.GetValue().ToUpper() == "IDX_OBJECT_BOARD_CUTOUT") { bBoardCutout = true; }
                                        break;
                                    }
                                }

                                if ("IDX_OBJECT_BOARD_CUTOUT" == strSubType.ToUpper()) //Revise board outline
                                {
                                    // A cutout change clears the flag and marks the matching
                                    // extrusion instead, so only a board outline change left
                                    // standing triggers the stack-up read below.
                                    bBoardCutout = false; //reset this flag, will be turned on by the child cutout object

                                    // Finds the assembly item whose identifier number equals the
                                    // change's new item number, ignoring case, then marks every
                                    // board extrusion whose Identifier equals that item's instance
                                    // name; the break after the extrusion loop means only the
                                    // first matching assembly is used.
                                    foreach (EDMDItem item in Items())
                                    {
                                        if ("assembly" != item.ItemType) { continue; }
                                        if (0 != String.Compare(item.Identifier.Number, c.NewItem.Number, true))
                                        {
                                            continue;
                                        }

                                        string strAssemName = item.ItemInstance.InstanceName.ObjectName;

                                        foreach (clsExtrusion extru in rev.objECAD.Boards[0].Shape.Extrusions)
                                        {
                                            if (0 != String.Compare(extru.Identifier, strAssemName, true)) { continue; }

                                            // An instance is created when missing, so the Changed
                                            // state has somewhere to be stored.
                                            if (null == extru.SingleInstance)
                                            {
                                                extru.SingleInstance = new clsInstance();
                                            }
                                            
                                            // subtype1 MODIFY, DELETE and ADD map to Modified,
                                            // Deleted and CREATED; any other value leaves Changed
                                            // as it was.
                                            if ("IDX_TRANSACTION_TYPE_MODIFY" == strTransType.ToUpper())
                                            {
                                                extru.SingleInstance.Changed = clsInstance.InstanceChanged.Modified;
                                            }
                                            else if ("IDX_TRANSACTION_TYPE_DELETE" == strTransType.ToUpper())
                                            {
                                                extru.SingleInstance.Changed = clsInstance.InstanceChanged.Deleted;
                                            }
                                            else if ("IDX_TRANSACTION_TYPE_ADD" == strTransType.ToUpper())
                                            {
                                                extru.SingleInstance.Changed = clsInstance.InstanceChanged.CREATED;
                                            }
                                        }
                                        break;
                                    }
                                }
                            }
                        }
                    }
                    // msgType is compared case-sensitively here. Without an outline change, or for
                    // a response, a single-layer board only has its upper bound recomputed as
                    // lower bound plus height. Example: lower 0 and height 1.6 give upper 1.6.
                    if (true == bBoardCutout && msgType != "Response")
                    {
                        ReadStackupLayerInformationFromBoardChange(ref rev.objECAD);
                    }
                    else if (rev.objECAD.nLayers == 1)
                    {
                        rev.objECAD.Layers[0].upperBound = rev.objECAD.Layers[0].lowerBound + rev.objECAD.Layers[0].height;
                    }
                }

            }
            else
            {
                //4.0
                ToUDTLayers(rev.objECAD, boardThickness);
                // Without the project option the older layer and via conversion runs, whether or
                // not changes exist.
                ToUDTVias(rev.objECAD); //EDMD - b.4.3 Beta
            }
            //EDMD - b.4.3 Beta

            if (rev.objECAD.Boards[0].Components != null)
            {
                // Component instances go on an outer layer index: top ones on nLayers - 1, bottom
                // ones on 0. Example: with nLayers 4, top instances get layer 3.
                foreach (clsComponent comp in rev.objECAD.Boards[0].Components)
                {
                    foreach (clsInstance i in comp.Instances)
                    {
                        if (i.OnTop)
                        {
                            i.Layer = rev.objECAD.nLayers - 1;
                        }
                        else
                        {
                            i.Layer = 0;
                        }
                    }
                }
            }

            if (keepouts != null)
            {
                foreach (clsKeepout kp in keepouts)
                {
                    if (kp == null)
                    {
                        continue;
                    }
                    foreach (clsInstance i in kp.Instances)
                    {
                        if (i.OnTop)
                        {
                            // Top keepouts use the layer below an outer SMD layer. Example: layers
                            // SMD 0–0.035, PTH 0.035–1.6, SMD 1.6–1.635 put a top keepout on layer
                            // 1 at z 1.6 and a bottom keepout on layer 1 at z 0.035.
                            if (rev.objECAD.nLayers > 1)
                            {
                                if (rev.objECAD.Layers[rev.objECAD.nLayers - 1].type == clsLayer.layerType.SMD)
                                {
                                    i.Layer = rev.objECAD.nLayers - 2;
                                }
                                else
                                {
                                    i.Layer = rev.objECAD.nLayers - 1;
                                }
                            }
                            else
                            {
                                i.Layer = 0;
                            }

                            // zMax and zMin get the same value, so the first extrusion has zero
                            // height; with several instances, the last one processed decides the
                            // height.
                            kp.Shape.Extrusions[0].zMax = kp.Shape.Extrusions[0].zMin = rev.objECAD.Layers[i.Layer].upperBound;
                        }
                        else
                        {
                            if (rev.objECAD.nLayers > 1)
                            {
                                if (rev.objECAD.Layers[0].type == clsLayer.layerType.SMD)
                                {
                                    i.Layer = 1;
                                }
                                else
                                {
                                    i.Layer = 0;
                                }
                            }
                            else
                            {
                                i.Layer = 0;
                            }

                            // Bottom keepouts take the chosen layer's lower bound instead of its
                            // upper bound, again with zero extrusion height.
                            kp.Shape.Extrusions[0].zMax = kp.Shape.Extrusions[0].zMin = rev.objECAD.Layers[i.Layer].lowerBound;
                        }
                    }
                }
            }

            // Notes are carried over from existingrev, which here is either the replaced revision
            // or null.
            GetNotesFromExistingRev(rev, existingrev);

            // MCAD-owned revisions take their status from hasRejections, overwriting the revStatus
            // field; other owners keep whatever the field already holds.
            if (rev.Owner == clsRevision.RevisionOwner.MCAD)
            {
                if (hasRejections == true)
                {
                    revStatus = clsRevision.RevisionStatus.Rejected;
                }
                else
                {
                    revStatus = clsRevision.RevisionStatus.Accepted;
                }
            }

            rev.SetRevisionStatus(revStatus, false, EDMDMain.ReloadIDX);

            if (mChanges != null)
            {
                // Accept or reject runs only when changes exist. On reload it always runs, and the
                // two model calls differ only in the fifth flag. Otherwise it runs when the status
                // is known, passing the ECAD partner option, or when an Unknown revision is
                // MCAD-owned.
                if (EDMDMain.ReloadIDX)
                {
                    if (useNewObjectModel)
                    {
                        // The position is looked up again after any replacement or addition above,
                        // so the call acts on the revision just built.
                        revs.AcceptRejectRevision(revs.GetRevisionPosition(rev), true, true, false, false, cwOPTDEF.clsOptions.Instance.UseNewIDX3Project, EDMDMain.ReloadIDX, "");
                    }
                    else
                    {
                        revs.AcceptRejectRevision(revs.GetRevisionPosition(rev), true, true, false, true, cwOPTDEF.clsOptions.Instance.UseNewIDX3Project, EDMDMain.ReloadIDX, "");
                    }
                }
                else
                {
                    if (rev.GetRevisionStatus(true) != clsRevision.RevisionStatus.Unknown)
                    {
                        revs.AcceptRejectRevision(revs.GetRevisionPosition(rev), true, false, false, true, cwOPTDEF.clsOptions.Instance.UseNewIDX3Project, false, cwOPTDEF.clsOptions.Instance.NewIDX3ECADPARTNER);
                    }
                    else
                    {
                        if (rev.Owner == clsRevision.RevisionOwner.MCAD)
                        {
                            revs.AcceptRejectRevision(revs.GetRevisionPosition(rev), true, true, false, false, false, false, "");
                        }
                    }
                }
            }


            // Native file paths are filled only when they equal the empty string; a null path is
            // left as it is.
            if (revs.MCADNativeFilePath == "")
            {
                revs.MCADNativeFilePath = GetFileLocation(true);
            }
            if (revs.ECADNativeFilePath == "")
            {
                revs.ECADNativeFilePath = GetFileLocation(false);
            }

            // The revision is marked synchronised when its status is known or MCAD owns it;
            // otherwise the flag is not changed.
            if (rev.GetRevisionStatus(false) != clsRevision.RevisionStatus.Unknown || rev.Owner == clsRevision.RevisionOwner.MCAD)
            {
                rev.synchronised = true;
            }

            return revs;
        }

        public void AddParentChildRelationship(ref clsBoard board, ref clsComponent[] components, ref clsKeepout[] keepOuts)
        {
            // Nothing is linked without components. mChanges.AbstractChanges is read below without
            // a null check, which ToUDT ensures before calling.
            if (components == null)
            {
                return;
            }

            string ParentID = "";
            bool bFound = false;

            foreach (clsComponent comp in components)
            {
                if (comp == null)
                {
                    continue;
                }
                foreach (clsInstance item in comp.Instances)
                {
                    // The association lists of each instance are cleared first, so a repeated call
                    // rebuilds them instead of adding duplicates.
                    item.compAssociatedHoles.Clear();
                    item.compAssociatedKeepInKeepOuts.Clear();                    
                    item.compAssociatedChanges.Clear();                    

                    // Deleted instances take the MCAD path, keyed by RefDes or ID; all other
                    // instances take the ECAD path, keyed by their assembly id.
                    if (item.Changed == clsInstance.InstanceChanged.Deleted)
                    {
                        // Mechanical components are matched by ID against the deleted instance's
                        // object name; other components are matched by RefDes against its REFDES
                        // property.
                        ParentID = item.RefDes;

                        if (item.isMechComp)
                        {
                            ParentID = item.ID;
                        }

                        // Searches every transaction for a component change that deleted this
                        // instance; changes without a new item, a subtype2 or a deleted instance
                        // are skipped.
                        foreach (EDMDTransaction t in mChanges.AbstractChanges)
                        {
                            if (t.Change == null)
                            {
                                continue;
                            }
                            foreach (EDMDChange c in t.Change)
                            {
                                if (c.NewItem == null)
                                {
                                    continue;
                                }
                                EDMDUserProperty Type = c.GetPropertyByName("IDX_TRANSACTION_SUBTYPE2", c.UserProperty);
                                if (Type == null)
                                {
                                    continue;
                                }
                                // Subtype values are compared ordinally and case-sensitively, so
                                // only the exact text IDX_OBJECT_COMPONENT counts.
                                if (Type.GetValue() != "IDX_OBJECT_COMPONENT")
                                {
                                    continue;
                                }
                                if (c.DeletedInstanceName == null)
                                {
                                    continue;
                                }
                                string ItemName = c.DeletedInstanceName.GetPropertyValueByName("REFDES", c.DeletedInstanceName.UserProperty);

                                if (item.isMechComp)
                                {
                                    ItemName = c.DeletedInstanceName.ObjectName;
                                }
                                
                                // The match ignores case, and the first matching change ends the
                                // search of this transaction.
                                if (string.Compare(ParentID, ItemName, StringComparison.InvariantCultureIgnoreCase)== 0)
                                {
                                    bFound = true;
                                    break;
                                }
                            }

                            // When found, the other non-component changes of the same transaction
                            // are linked to this instance; then bFound is reset and the
                            // transaction loop ends, so only the first matching transaction is
                            // used.
                            if (bFound)
                            {
                                //MCAD use case
                                foreach (EDMDChange c in t.Change)
                                {
                                    //Get change object type
                                    EDMDUserProperty Type = c.GetPropertyByName("IDX_TRANSACTION_SUBTYPE2", c.UserProperty);

                                    if (Type == null)
                                    {
                                        continue;
                                    }
                                    //checking if Object type = component
                                    if (Type.GetValue() == "IDX_OBJECT_COMPONENT")
                                    {
                                        continue;
                                    }

                                    //get MCAD relationship object type
                                    EDMDUserProperty MCADEntityType = c.GetPropertyByName("IDX_TRANSACTION_SUBTYPE2", c.UserProperty);

                                    // MCADEntityType reads the same subtype2 property as Type, so
                                    // it carries the same value and only a hole or outline value
                                    // leads anywhere.
                                    if (MCADEntityType == null)
                                    {
                                        continue;
                                    }
                                    if (MCADEntityType.GetValue() == "IDX_OBJECT_HOLE")
                                    {
                                        if (c.DeletedInstanceName == null)
                                        {
                                            continue;
                                        }
                                        bool bRelFound = false;
                                        string DeletedHoleName = c.DeletedInstanceName.ObjectName;
                                        // Plated holes are searched first and a match there skips
                                        // the non-plated search. Example: a deleted hole named H1
                                        // found among plated holes is added once, with its plated
                                        // type.
                                        if (board.nPlatedHoles > 0 && !bRelFound)
                                        {
                                            foreach (clsHole h in board.PlatedHoles)
                                            {
                                                if (string.Compare(h.ID, DeletedHoleName,StringComparison.InvariantCultureIgnoreCase)== 0)
                                                {
                                                    item.compAssociatedHoles.Add(new Tuple<string, clsBaseComponent.ComponentType>(h.ID,h.Type));
                                                    bRelFound = true;
                                                    break;
                                                }
                                            }
                                        }

                                        if (board.nNonPlatedHoles > 0 && !bRelFound)
                                        {
                                            foreach (clsHole h in board.NonPlatedHoles)
                                            {
                                                if (string.Compare(h.ID, DeletedHoleName, StringComparison.InvariantCultureIgnoreCase) == 0)
                                                {
                                                    item.compAssociatedHoles.Add(new Tuple<string, clsBaseComponent.ComponentType>(h.ID, h.Type));
                                                    break;
                                                }
                                            }
                                        }
                                    }
                                    else if (MCADEntityType.GetValue() == "IDX_OBJECT_OUTLINE")
                                    {
                                        // For an outline the updated item must exist, but the
                                        // keepout is matched by the deleted instance's object
                                        // name, not by the item's name.
                                        EDMDItem UpdatedItem = GetItemByIdentifierNumber(c.NewItem.Number, Items());
                                        if (UpdatedItem == null || c.DeletedInstanceName == null)
                                        {
                                            continue;
                                        }
                                        string DeletedKeepOutName = c.DeletedInstanceName.ObjectName;

                                        //KeepOut
                                        if (keepOuts == null)
                                        {
                                            continue;
                                        }
                                        foreach (clsKeepout keepout in keepOuts)
                                        {
                                            if (string.Compare(keepout.Name, DeletedKeepOutName, StringComparison.InvariantCultureIgnoreCase) == 0)
                                            {
                                                item.compAssociatedKeepInKeepOuts.Add(new Tuple<string, clsBaseComponent.ComponentType>(keepout.Name, keepout.Type));
                                                break;
                                            }
                                        }
                                    }
                                }
                                // bFound is shared by all instances, so it is cleared before
                                // leaving this transaction loop to keep the next instance's search
                                // from starting with a stale match.
                                bFound = false;
                                break;
                            }
                        }                        
                    }
                    else
                    {
                        //ECAD usecase

                        ParentID = item.EDMDAssemblyID;

                        // ECAD path: find a transaction holding a component change whose new item
                        // number equals this instance's assembly id, ignoring case.
                        foreach (EDMDTransaction t in mChanges.AbstractChanges)
                        {
                            if (t.Change == null)
                            {
                                continue;
                            }
                            foreach (EDMDChange itemI in t.Change)
                            {
                                if (itemI.NewItem == null)
                                {
                                    continue;
                                }
                                if (string.Compare(itemI.NewItem.Number, ParentID, StringComparison.InvariantCultureIgnoreCase) != 0)
                                {
                                    continue;
                                }
                                else
                                {
                                    EDMDUserProperty Type = itemI.GetPropertyByName("IDX_TRANSACTION_SUBTYPE2", itemI.UserProperty);
                                    if (Type == null)
                                    {
                                        continue;
                                    }
                                    if (Type.GetValue() == "IDX_OBJECT_COMPONENT")
                                    {
                                        bFound = true;
                                        break;
                                    }
                                }
                            }

                            if (bFound)
                            {
                                // Changes for this same assembly id and other component changes
                                // are skipped; holes and outlines in the transaction become
                                // associations of this instance.
                                foreach (EDMDChange c in t.Change)
                                {
                                    //different parent assembly ID than the current item
                                    if (c.NewItem == null || string.Compare(c.NewItem.Number, ParentID, StringComparison.InvariantCultureIgnoreCase) == 0)
                                    {
                                        continue;
                                    }
                                    //Get change object type
                                    EDMDUserProperty Type = c.GetPropertyByName("IDX_TRANSACTION_SUBTYPE2", c.UserProperty);

                                    if (Type == null)
                                    {
                                        continue;
                                    }
                                    //checking if Object type = component
                                    if (Type.GetValue() == "IDX_OBJECT_COMPONENT")
                                    {
                                        continue;
                                    }

                                    //get ECAD relationship object type
                                    EDMDUserProperty ECADEntity = c.GetPropertyByName("IDX_TRANSACTION_SUBTYPE2", c.UserProperty);

                                    if (ECADEntity == null)
                                    {
                                        continue;
                                    }
                                    if (ECADEntity.GetValue() == "IDX_OBJECT_HOLE")
                                    {
                                        //Board Hole
                                        EDMDItem UpdatedItem = GetItemByIdentifierNumber(c.NewItem.Number, Items());
                                        // Holes here are matched through the instance name of the
                                        // item the change names, rather than the deleted instance
                                        // name used in the MCAD path; an item without an instance
                                        // or instance name matches nothing.
                                        if (UpdatedItem == null)
                                        {
                                            continue;
                                        }
                                        bool bRelFound = false;

                                        if (board.nPlatedHoles > 0 && !bRelFound)
                                        {
                                            foreach (clsHole h in board.PlatedHoles)
                                            {
                                                if (UpdatedItem.ItemInstance == null || UpdatedItem.ItemInstance.InstanceName == null)
                                                {
                                                    continue;
                                                }
                                                if (string.Compare(h.ID, UpdatedItem.ItemInstance.InstanceName.ObjectName, StringComparison.InvariantCultureIgnoreCase)== 0)
                                                { 
                                                    item.compAssociatedHoles.Add(new Tuple<string, clsBaseComponent.ComponentType>(h.ID, h.Type));
                                                    bRelFound = true;
                                                    break;
                                                }
                                            }
                                        }

                                        if (board.nNonPlatedHoles > 0 && !bRelFound)
                                        {
                                            foreach (clsHole h in board.NonPlatedHoles)
                                            {
                                                if (UpdatedItem.ItemInstance == null || UpdatedItem.ItemInstance.InstanceName == null)
                                                {
                                                    continue;
                                                }
                                                if (string.Compare(h.ID, UpdatedItem.ItemInstance.InstanceName.ObjectName, StringComparison.InvariantCultureIgnoreCase) == 0)
                                                {
                                                    item.compAssociatedHoles.Add(new Tuple<string, clsBaseComponent.ComponentType>(h.ID, h.Type));
                                                    break;
                                                }
                                            }
                                        }
                                    }
                                    else if (ECADEntity.GetValue() == "IDX_OBJECT_OUTLINE")
                                    {
                                        // Outlines are linked to the keepout whose name equals the
                                        // named item's instance name, ignoring case; the first
                                        // match ends the keepout loop.
                                        EDMDItem UpdatedItem = GetItemByIdentifierNumber(c.NewItem.Number, Items());

                                        if (UpdatedItem == null)
                                        {
                                            continue;
                                        }

                                        if (keepOuts == null)
                                        {
                                            continue;
                                        }
                                        foreach (clsKeepout keepout in keepOuts)
                                        {
                                            if (UpdatedItem.ItemInstance == null || UpdatedItem.ItemInstance.InstanceName == null)
                                            {
                                                continue;
                                            }
                                            if (string.Compare(keepout.Name, UpdatedItem.ItemInstance.InstanceName.ObjectName, StringComparison.InvariantCultureIgnoreCase)==0)
                                            {
                                                item.compAssociatedKeepInKeepOuts.Add(new Tuple<string, clsBaseComponent.ComponentType>(keepout.Name, keepout.Type));
                                                break;
                                            }
                                        }
                                    }
                                }

                                // The shared flag is cleared before leaving, for the same reason
                                // as in the MCAD path.
                                bFound = false;
                                break;
                            }

                        }
                    }
                }

            }
        }

        /// <summary>
        /// The ReadStackupLayerInformationFromBoardChange
        /// </summary>
        /// <param name="objECAD">The <see cref="clsUDTDEF"/></param>
        public void ReadStackupLayerInformationFromBoardChange(ref clsUDTDEF objECAD)
        {
            // arrLayers holds the lower-bound strings already used so duplicates are skipped;
            // iLayer counts added layers and gives each its number.
            ArrayList arrLayers = new ArrayList();
            int iLayer = 0;

            foreach (EDMDItem item in Items())
            {
                // Only an assembly whose description is "StackupLayer", ignoring case, is a layer.
                if ("assembly" == item.ItemType && (0 == String.Compare(item.Description, "StackupLayer", true)))
                {
                    string str_UpperBound, str_LowerBound;
                    // Defaults apply when a property is missing: both bounds "0" and type
                    // Dielectric; if a key repeats, the last value read wins.
                    str_UpperBound = str_LowerBound = "0";
                    string str_LayerType = "Dielectric";

                    foreach (EDMDUserProperty u in item.UserProperty)
                    {
                        if ("UPPERBOUND" == u.Key.ObjectName.ToUpper())
                        {
                            str_UpperBound = u.GetValue();
                        }

                        if ("LOWERBOUND" == u.Key.ObjectName.ToUpper())
                        {
                            str_LowerBound = u.GetValue();
                        }

                        if ("LAYERTYPE" == u.Key.ObjectName.ToUpper())
                        {
                            str_LayerType = u.GetValue();
                        }
                    }

                    // Duplicates are judged by text, so "0.035" and "0.0350" count as different
                    // layers while two items with the same text keep only the first.
                    if (!arrLayers.Contains(str_LowerBound))
                    {
                        double dUpper, dLower;

                        // The parse results are not checked; a value that fails to parse gives 0,
                        // and parsing follows the current culture.
                        double.TryParse(str_UpperBound, out dUpper);
                        double.TryParse(str_LowerBound, out dLower);

                        arrLayers.Add(str_LowerBound);

                        var udtLayer = new clsLayer();
                        // Height is the difference of the bounds. Example: upper 1.6 and lower
                        // 0.035 give 1.565.
                        udtLayer.height = dUpper - dLower;
                        udtLayer.number = iLayer;
                        udtLayer.name = item.Name;
                        udtLayer.idxName = item.Name;

                        // AddLayer is called before writing index iLayer, and the bounds are set
                        // on the stored layer after it is placed.
                        objECAD.AddLayer();
                        objECAD.Layers[iLayer] = udtLayer;
                        objECAD.Layers[iLayer].lowerBound = dLower;
                        objECAD.Layers[iLayer].upperBound = dUpper;

                        // Only a Dielectric type, ignoring case, becomes PTH; every other value,
                        // including an unknown one, becomes SMD.
                        if (0 == String.Compare(str_LayerType, "Dielectric", true))
                        {
                            objECAD.Layers[iLayer].type = clsLayer.layerType.PTH;
                        }
                        else
                        {
                            objECAD.Layers[iLayer].type = clsLayer.layerType.SMD;
                        }

                        ++iLayer;
                        // nLayers is updated after each added layer, so it always equals the
                        // number of layers taken from stack-up items so far.
                        objECAD.nLayers = iLayer;
                    }

                }
            }

            //order layers in descending order, in order to determine layer number
            for (int ii = 0; ii < objECAD.Layers.Length; ii++)
            {
                // An exchange sort over the whole Layers array that leaves the lowest lowerBound
                // at index 0; numbers assigned before the sort stay with their layers.
                for (int jj = ii + 1; jj < objECAD.Layers.Length; jj++)
                {
                    if (objECAD.Layers[ii].lowerBound > objECAD.Layers[jj].lowerBound)
                    {
                        var tmpITem = objECAD.Layers[ii];
                        objECAD.Layers[ii] = objECAD.Layers[jj];
                        objECAD.Layers[jj] = tmpITem;
                    }
                }
            }

            //When receiving board outline change only, no layer bounds has been changed
            //In this case, treat as single on board
            double dTol = 0.001;
            // bSameOutline is set when any neighbour pair has a gap over dTol between the lower
            // layer's upper bound and the next lower bound. Example: 0–0.035 and 0.035–1.6 leave
            // it false, while 0–0.035 and 0.5–1.6 set it.
            Boolean bSameOutline = false;
            for (int i = 1; i < objECAD.Layers.Length; i++)
            {
                if (Math.Abs(objECAD.Layers[i - 1].upperBound - objECAD.Layers[i].lowerBound) > dTol)
                {
                    bSameOutline = true;
                    break;
                }
            }

            if (!bSameOutline)
            {
                // Extrusions are set for all layers only when the stack has no gaps; with zero or
                // one layer the gap loop does not run, so this call always happens.
                SetBoardExtrusionsForAllLayers(ref objECAD);
            }
        }
    }
}
