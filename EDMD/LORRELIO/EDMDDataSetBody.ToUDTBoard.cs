/*
 * Converts an IDX-style EDMD data set into a cwUDTDEF board and reconciles it with earlier ECAD
 * revisions. ToUDTBoard finds the board item, reads its thickness and outline curves into
 * extrusions, and then passes the board to the outline-change and cutout steps. It looks for the
 * item first by a TYPE property or instance name of BOARDOUTLINE, then by the name kept in the
 * external sources. The change-file helpers walk mChanges transaction by transaction, find deleted
 * holes or cutouts in prevRevs from the last revision to the first, and copy them into the current
 * board marked as deleted. Those helpers share the fields revStatus and hasRejections, which a
 * Response message can switch to revised and true. The remaining helpers search earlier revisions
 * for components or instances, and turn point lists into composite curves or composite curves into
 * extrusion shapes.
 */
using System;
using System.Xml.Serialization;
using System.Reflection;
using belbeLor;
using System.Data;
using System.Windows.Forms;
using cwUDTDEF;
namespace LORRELIO
{
    public partial class EDMDDataSetBody : EDMDBase
    {
        /// <summary>
        /// Adds to holeArr each hole that the change file reports deleted but the current list
        /// lacks, taking it from the latest revision in prevRevs that still holds it. holeArr and
        /// holeCount travel together: on entry holeCount must equal the number of used slots, and
        /// the array grows by one per recovered hole. bPlated picks the plated or non-plated list
        /// of Boards[0], and msgType "Response" takes the status from the assembly item while any
        /// other value marks the copy accepted.
        /// </summary>
        private void AddDeletedHoleFromECADChangeFile(ref cwUDTDEF.clsECADRevisions prevRevs, ref cwUDTDEF.clsHole[] holeArr, ref Int32 holeCount, bool bPlated, string msgType)
        {
            // cnt holds the hole count of the revision being searched, and r that revision.
            int cnt = 0;
            cwUDTDEF.clsRevision r = null;
            // Without a change section nothing counts as deleted, and holeArr is left as it is.
            if ((mChanges != null) && (mChanges.AbstractChanges != null))
            {
                foreach (EDMDTransaction transaction in mChanges.AbstractChanges)
                {
                    if (transaction.Change != null)
                    {
                        foreach (EDMDChange change in transaction.Change)
                        {
                            foreach (EDMDUserProperty userProperty in change.UserProperty)
                            {
                                // The key is matched as a substring ignoring case, but the value
                                // must equal IDX_OBJECT_HOLE exactly, case included.
                                if ((userProperty.Key.ObjectName.ToUpper().Contains("IDX_TRANSACTION_SUBTYPE2")) && (userProperty.GetValue() == "IDX_OBJECT_HOLE"))
                                {
                                    // Only changes that name a deleted instance and carry a new
                                    // item with sequence 1 or more are treated as hole deletions.
                                    if ((change.DeletedInstanceName != null) && (change.NewItem != null) && (change.NewItem.Sequence >= 1))
                                    {
                                        bool bFound = false;
                                        // Current holes match on Name or ID, ignoring case, so a
                                        // deletion already in the list is not added a second time.
                                        for (Int32 i = 0; i < holeCount; i++)
                                        {
                                            if ((string.Compare(holeArr[i].Name, change.DeletedInstanceName.ObjectName, true) == 0) || (string.Compare(holeArr[i].ID, change.DeletedInstanceName.ObjectName, true) == 0))
                                            {
                                                bFound = true;
                                                break;
                                            }
                                        }
                                        // This break leaves the user-property loop, so the scan
                                        // moves on to the next change.
                                        if (bFound)
                                        {
                                            break;
                                        }


                                        // Revisions are walked from the last array entry back to
                                        // the first, so the copy comes from the latest revision
                                        // that still had the hole.
                                        for (Int32 ind = prevRevs.Revisions.Length - 1; ind >= 0; ind--)
                                        {
                                            r = prevRevs.Revisions[ind];
                                            if (bPlated == true)
                                            {
                                                // Only the first board of each revision is searched.
                                                cnt = r.objECAD.Boards[0].nPlatedHoles;
                                            }
                                            else
                                            {
                                                cnt = r.objECAD.Boards[0].nNonPlatedHoles;
                                            }

                                            // The bound comes from the count field rather than the
                                            // array length, so only used slots are compared.
                                            for (Int32 i = 0; i < cnt; i++)
                                            {
                                                // The same index reads the plated or the non-plated
                                                // array, as bPlated chose above.
                                                cwUDTDEF.clsHole h = (bPlated == true) ? r.objECAD.Boards[0].PlatedHoles[i] : r.objECAD.Boards[0].NonPlatedHoles[i];
                                                // Earlier holes match on ID only, ignoring case,
                                                // while the duplicate check above also accepts a
                                                // Name match.
                                                if (string.Compare(h.ID, change.DeletedInstanceName.ObjectName, true) == 0)
                                                {
                                                    bFound = true;
                                                    if (msgType == "Response")
                                                    {
                                                        // A Response that recovers any hole marks the whole
                                                        // revision as revised.
                                                        revStatus = cwUDTDEF.clsRevision.RevisionStatus.stRevised;
                                                    }


                                                    // Grow, then fill: holeCount 3 becomes 4, the array
                                                    // is resized to 4 and the copy lands in slot 3,
                                                    // which the lines below edit through Instances[0].
                                                    holeCount++;
                                                    Array.Resize<cwUDTDEF.clsHole>(ref holeArr, holeCount);
                                                    holeArr[holeCount - 1] = h.CopyOf();
                                                    if (msgType == "Response")
                                                    {
                                                        // The status is read from the assembly item numbered
                                                        // like the change's new item, and a rejection raises
                                                        // the shared hasRejections flag.
                                                        holeArr[holeCount - 1].Instances[0].Status = GetStatusFromAssemblyItem(change.NewItem.Number);
                                                        if (holeArr[holeCount - 1].Instances[0].Status == cwUDTDEF.clsInstance.RevisionStatus.stRejected)
                                                        {
                                                            this.hasRejections = true;
                                                        }
                                                    }
                                                    else
                                                    {
                                                        // A Change message, or any other msgType, takes the
                                                        // deletion as accepted.
                                                        holeArr[holeCount - 1].Instances[0].Status = cwUDTDEF.clsInstance.RevisionStatus.stAccepted;
                                                    }
                                                    // Whatever status was set, the first instance is
                                                    // flagged IS_DELETED and receives the change note of
                                                    // this change.
                                                    holeArr[holeCount - 1].Instances[0].Changed = cwUDTDEF.clsInstance.InstanceChanged.IS_DELETED;

                                                    holeArr[holeCount - 1].Instances[0].EDMDChangeNote = GetChangeNoteFromHistoryRecord(change);
                                                    break; // out of the for loop
                                                }
                                            }

                                            // These breaks end the revision search and then leave
                                            // the user-property loop once a copy is made; when no
                                            // revision has the hole, nothing is added.
                                            if (bFound)
                                            {
                                                break; // out of the for loop
                                            }
                                        }
                                        if (bFound)
                                        {
                                            break; // out of the for loop
                                        }

                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Returns the Name of the first extrusion whose Identifier equals identifierName, exact
        /// and case-sensitive, searching Boards[0] of revisions from index nRevisions - 1 down to
        /// 0. An empty string means no revision had it.
        /// </summary>
        private string GetBoardCutoutNameFromPreviousRevisions(ref cwUDTDEF.clsECADRevisions prevRevs, string identifierName)
        {
            cwUDTDEF.clsExtrusion[] extrusions = null;
            for (Int32 ii = prevRevs.nRevisions - 1; ii >= 0; ii--)
            {   
                extrusions = prevRevs.Revisions[ii].objECAD.Boards[0].Shape.Extrusions;
                // A revision whose board shape has no extrusion array is skipped.
                if (extrusions != null)
                {
                    foreach (cwUDTDEF.clsExtrusion s in extrusions)
                    {
                        if (s.Identifier == identifierName)
                        {
                            return s.Name;
                        }
                    }
                }
            }
            return "";
        }


        /// <summary>
        /// Copies into brd each board cutout that the change file reports deleted, taking the
        /// extrusion from the latest earlier revision that had it. At most one cutout is added per
        /// transaction: the found flag breaks out of every loop up to the change list and is reset
        /// only when the next transaction starts. "Change" and "Response" match and mark the copy
        /// differently, and any other msgType adds nothing.
        /// </summary>
        private void AddDeletedExtrusionFromECADChangeFile( cwUDTDEF.clsBoard brd, ref cwUDTDEF.clsECADRevisions prevRevs, string msgType)
        {
            cwUDTDEF.clsRevision r = null;
            cwUDTDEF.clsExtrusion[] extrusions = null;
            int totalExtrus = 0;
            if ((mChanges != null) && (mChanges.AbstractChanges != null))
            {
                foreach (EDMDTransaction transaction in mChanges.AbstractChanges)
                {
                    if (transaction.Change != null)
                    {
                        // The flag is reset for each transaction, so a later transaction can add
                        // its own cutout.
                        bool cutoutFound = false;
                        foreach (EDMDChange change in transaction.Change)
                        {
                            foreach (EDMDUserProperty userProperty in change.UserProperty)
                            {
                                // Same test as for holes, substring on the key and exact value,
                                // here for IDX_OBJECT_BOARD_CUTOUT.
                                if ((userProperty.Key.ObjectName.ToUpper().Contains("IDX_TRANSACTION_SUBTYPE2")) && (userProperty.GetValue() == "IDX_OBJECT_BOARD_CUTOUT"))
                                {
                                    if ((change.DeletedInstanceName != null) && (change.NewItem != null) && (change.NewItem.Sequence >= 1))
                                    {
                                        // This loop counts revisions with nRevisions rather than
                                        // the array length.
                                        for (Int32 ind = prevRevs.nRevisions - 1; ind >= 0; ind--)
                                        {
                                            r = prevRevs.Revisions[ind];
                                            extrusions = r.objECAD.Boards[0].Shape.Extrusions;
                                            // nExtrusions bounds the inner loop, so unused array
                                            // slots are not read.
                                            totalExtrus = r.objECAD.Boards[0].Shape.nExtrusions;
                                            string findExtru = change.DeletedInstanceName.ObjectName;
                                            string newAssyNum = change.NewItem.Number;
                                           
                                            for (Int32 i = 0; i < totalExtrus; i++)
                                            {
                                                if (msgType == "Change")
                                                {
                                                    // A Change message matches on Identifier only, exact
                                                    // and case-sensitive.
                                                    if (findExtru == extrusions[i].Identifier)
                                                    {
                                                        cutoutFound = true;
                                                        cwUDTDEF.clsExtrusion extru = extrusions[i].Copy();
                                                        // The copy is marked deleted and accepted, and tied
                                                        // to the change's new assembly number, before it is
                                                        // added to the board.
                                                        extru.SingleInstance.Changed = clsInstance.InstanceChanged.IS_DELETED;
                                                        extru.SingleInstance.Status = clsInstance.RevisionStatus.stAccepted;
                                                        extru.SingleInstance.EDMDAssemblyID = newAssyNum;

                                                        brd.Shape.AddExistingExtrusion(ref extru);
                                                        break; // out of the for loop
                                                    }
                                                }
                                                else if (msgType == "Response")
                                                {
                                                    // A Response accepts a match on either Name or
                                                    // Identifier.
                                                    if (findExtru == extrusions[i].Name || findExtru == extrusions[i].Identifier)
                                                    {
                                                        cutoutFound = true;

                                                        // Here the copy is added to the board first, and its
                                                        // status is written to extru afterwards from the
                                                        // assembly item that has the change's new number.
                                                        cwUDTDEF.clsExtrusion extru = extrusions[i].Copy();
                                                        brd.Shape.AddExistingExtrusion(ref extru);
                                                        // Only items of type "assembly" whose identifier
                                                        // number equals the new item number count, and the
                                                        // first one ends the search.
                                                        foreach (EDMDItem itm in Items())
                                                        {
                                                            if (itm.ItemType == "assembly" && itm.Identifier.Number == newAssyNum)
                                                            {
                                                                // Accept is compared ignoring case; a missing value
                                                                // or anything but true or false leaves the copied
                                                                // status alone, yet revStatus still becomes revised.
                                                                if (string.Compare(itm.Accept?.Value, "true", true) == 0)
                                                                {
                                                                    extru.SingleInstance.Status = clsInstance.RevisionStatus.stRevised;
                                                                }

                                                                else if (string.Compare(itm.Accept?.Value, "false", true) == 0)
                                                                {
                                                                    // A rejection also raises hasRejections, the same
                                                                    // flag the hole method sets.
                                                                    extru.SingleInstance.Status = clsInstance.RevisionStatus.stRejected;
                                                                    this.hasRejections = true;
                                                                }
                                                                this.revStatus = cwUDTDEF.clsRevision.RevisionStatus.stRevised;
                                                                break;
                                                            }
                                                        }

                                                        break; // out of the for loop
                                                    }
                                                }
                                            }

                                            // These checks carry the found flag out through the
                                            // revision, user-property and change loops in turn.
                                            if (cutoutFound)
                                            {
                                                break; // out of the for loop
                                            }
                                        }
                                        if (cutoutFound)
                                        {
                                            break;
                                        }
                                    }
                                }
                                if (cutoutFound)
                                {
                                    break;
                                }
                            }
                            if (cutoutFound)
                            {
                                break;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Returns the board outline item, looked up first by the TYPE instance property and then
        /// by the instance name, both with the value BOARDOUTLINE. Among several matches the first
        /// with an identifier sequence above 0 wins, else the first match; null when neither lookup
        /// finds any.
        /// </summary>
        private EDMDItem GetBoardItemFromExpedition()
        {
            // get item from the "type" instance property.
            EDMDItem[] itm = GetItemsByInstanceProperty("TYPE", "BOARDOUTLINE", Items());
            // Only a null result from the property lookup triggers the lookup by instance name.
            if (itm == null)
            {
                // get item from the instance name, which is typically "BOARDOUTLINE".
                itm = GetItemsByInstanceName("BOARDOUTLINE", Items());
            }
            if (itm == null)
            {
                return null;
            }

            foreach (EDMDItem i in itm)
            {
                // With sequences 0, 2 and 3 in that order, the item with 2 is returned.
                if (i.Identifier.Sequence > 0)
                {
                    return i;
                }
            }
            return itm[0];
        }

        /// <summary>
        /// Walks the external sources in order and returns the first non-empty
        /// ICMIDX_ATTRIBUTE_NAME user property value. Any exception is swallowed, and the result is
        /// then an empty string, as it is when no source has the property.
        /// </summary>
        public string GetBoardNameProE()
        {
            // For PRO/E idf files, the board name is stored in the external source
            // information.
            string boardName = "";
            try
            {
                if (ExternalSources() != null)
                {
                    foreach (EDMDExternalSource ext in ExternalSources())
                    {
                        boardName = GetPropertyValueByName("ICMIDX_ATTRIBUTE_NAME", ext.UserProperty);
                        if (boardName != "")
                        {
                            break;
                        }
                    }

                }
            }
            catch
            {
            }
            return boardName;
        }

        /// <summary>
        /// Matches the name from GetBoardNameProE against the Name instance property of the items;
        /// returns null when that name is empty or no item matches.
        /// </summary>
        public EDMDItem GetBoardItemFromProE()
        {
            EDMDItem ItmFound = null;
            string instName = GetBoardNameProE();
            if (instName != "")
            {
                // get item from the "Name" instance property.
                ItmFound = GetItemByInstanceProperty("Name", instName, Items());
                if (ItmFound != null)
                {
                    EDMDItem item_itm = GetItemById(ItmFound.ItemInstance.Item, Items());
                }
            }
            return ItmFound;
        }

        /// <summary>
        /// Turns a point loop into composite curves. Each run of straight segments becomes one
        /// polyline, and each point that carries an end arc or a circle becomes a composite curve
        /// of its own. Point i pairs with point i + 1 and the last with point 0, and closeLoop only
        /// decides whether the polyline gets the closing point back. Polylines always go into
        /// PolyLine5, composite curves into CompositeCurve5 only when addToDataSet is true, and the
        /// returned array holds every curve in order, or null for a null or empty input.
        /// </summary>
        public EDMDCompositeCurve[] CurvesFromPoints(EDMDCartesianPoint[] points, bool addToDataSet, string prefix, double thickness, EDMDBase.UnitsEnum units, bool closeLoop, string name)
        {
            EDMDCompositeCurve[] cCurves = null;
            EDMDCompositeCurve cCurve = null;
            EDMDPolyLine pLine = null;
            EDMDCartesianPoint p1 = null;
            EDMDCartesianPoint p2 = null;
            bool isLast = false;

            // An empty prefix becomes POLYLINE before it is passed to AddItem for the polylines.
            if (prefix == "")
            {
                prefix = "POLYLINE";
            }


            if (points != null)
            {
                // Three plain points A, B, C with closeLoop true give one polyline A-B-C-A, and
                // with closeLoop false A-B-C. If B carries an end arc, the result is an arc curve
                // followed by a polyline B-C-A.
                for (int i=0;i<points.Length;i++)
                {
      
                    p1 = points[i];
                    // On the last pass p2 wraps round to points[0], which is what closes the
                    // outline.
                    if (i < points.Length - 1)
                    {
                        p2 = points[i + 1];
                    }
                    else
                    {
                        p2 = points[0];
                        isLast = true;
                    }

                    // The kind of segment is taken from the destination point p2: a plain point
                    // extends the polyline.
                    if ((p2.GetEndArc() == null) && (p2.GetCircle() == null))
                    {
                        // A new polyline starts at p1, and its thickness is written only when
                        // UseNewIDX3Project is off.
                        if (pLine == null)
                        {
                            pLine = new EDMDPolyLine();
                            pLine.AddPoint(p1.id);
                            if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project==false)
                            {
                                pLine.SetThickness(thickness, units);
                            }
                            if (name != "")
                            {
                                pLine.Name = name;
                            }
                        }

                        // On the last pass the closing point is added only when closeLoop is true,
                        // so A-B-C stays open otherwise.
                        if ((closeLoop == true) || (isLast==false))
                        {
                           pLine.AddPoint(p2.id);
                        }
                        // The last pass registers the open polyline, wraps it in a composite curve
                        // and clears pLine.
                        if (isLast==true)
                        {
                            EDMD.Common.AddItem<EDMDPolyLine>(ref PolyLine5, pLine, prefix, true);

                            cCurve = new EDMDCompositeCurve("COMPOSITECURVE", pLine.id, name);
                            pLine = null;
                            if (addToDataSet == true)
                            {
                                EDMD.Common.AddItem<EDMDCompositeCurve>(ref CompositeCurve5, cCurve, "COMPOSITECURVE", true);
                            }
                            // The returned array gets every curve, whatever addToDataSet says.
                            EDMD.Common.AddItem<EDMDCompositeCurve>(ref cCurves, cCurve, "", false);
                        }
                    }
                    else
                    {
                        // A pending polyline is flushed as its own curve before the arc or circle
                        // curve, so the output keeps the order of the points.
                        if (pLine != null)
                        {
                            EDMD.Common.AddItem<EDMDPolyLine>(ref PolyLine5, pLine, prefix, true);                            
                            cCurve = new EDMDCompositeCurve("COMPOSITECURVE", pLine.id, name);
                            pLine = null;
                            if (addToDataSet == true)
                            {
                                EDMD.Common.AddItem<EDMDCompositeCurve>(ref CompositeCurve5, cCurve, "COMPOSITECURVE", true);
                            }
                            EDMD.Common.AddItem<EDMDCompositeCurve>(ref cCurves, cCurve, "", false);
                        }

                        // An end arc wins over a circle when a point has both, and only the circle
                        // takes the given name.
                        if (p2.GetEndArc() != null)
                        {
                            cCurve = new EDMDCompositeCurve("COMPOSITECURVE", p2.GetEndArc().id, name);
                            pLine = null;
                        }
                        else if (p2.GetCircle() != null)
                        {
                            p2.GetCircle().Name = name;
                            cCurve = new EDMDCompositeCurve("COMPOSITECURVE", p2.GetCircle().id, name);
                            pLine = null;
                        }
                        if (addToDataSet == true)
                        {
                            EDMD.Common.AddItem<EDMDCompositeCurve>(ref CompositeCurve5, cCurve, "COMPOSITECURVE", true);
                        }
                        EDMD.Common.AddItem<EDMDCompositeCurve>(ref cCurves, cCurve, "", false);
                    }
                }
            }
            return cCurves;
        }

        /// <summary>
        /// Reads the board THICKNESS instance property in file units; returns 0 when the board item
        /// or the property is missing. Either decimal mark is read, whatever the current culture;
        /// other text that is not a number throws.
        /// </summary>
        public double GetBoardHeight()
        {
            string sHeight = "";
            double dblHeight = 0;
            EDMDItem boardItem;
            // Same lookup order as ToUDTBoard: the outline item first, then the name kept in the
            // external sources.
            boardItem = this.GetBoardItemFromExpedition();

            if (boardItem == null)
            {
                boardItem = this.GetBoardItemFromProE();
            }
            if (boardItem != null)
            {
                // Check for thickness in instance property.
                sHeight = this.GetPropertyValueByName("THICKNESS", boardItem.ItemInstance.UserProperty);
                if (sHeight != "")
                {
                    dblHeight = EDMD.Common.ParseEitherMark(sHeight);
                }
            }
            return dblHeight;
        }

        /// <summary>
        /// Builds the board from the data set: name, thickness in metric, one board instance and an
        /// outline extrusion from the first shape of the board item's stratum. It then passes the
        /// board to the outline-change and cutout steps. When no board item is found, the board
        /// still gets its ID, name and an instance, boardHeight keeps the caller's value, and both
        /// later steps still run.
        /// </summary>
        public cwUDTDEF.clsBoard ToUDTBoard(EDMDMain.EDMDBoardInfo boardInfo, cwUDTDEF.clsECADRevisions prevRevs, ref cwUDTDEF.clsImportError[] importErrs, ref double boardHeight, bool isChangeFile, string msgType)
        {
            cwUDTDEF.clsBoard udtBoard = new cwUDTDEF.clsBoard();

            string sHeight = "";
            double dblHeight = 0;
            EDMDCompositeCurve[] cCurves = null;
            cwUDTDEF.clsExtrusion ext = null;
            EDMDShapeElement[] shapes = null;
            EDMDItem boardItem = GetBoardItemFromExpedition();

            // The lookup falls back to the name from the external sources when no outline item
            // exists.
            if (boardItem == null)
            {
                boardItem = this.GetBoardItemFromProE();
            }

            if (boardItem != null)
            {
                // Check for thickness in instance property.
                sHeight = this.GetPropertyValueByName("THICKNESS", boardItem.ItemInstance.UserProperty);
                udtBoard.Name = boardInfo.boardName;
                if (sHeight != "")
                {
                    // double.Parse reads the value with the current culture's decimal mark, and
                    // text that is not a number throws.
                    dblHeight = double.Parse(sHeight);
                }

                // The thickness is converted from the file units in mUnits to metric and stored in
                // both the ref argument and the board; an empty THICKNESS gives 0.
                boardHeight = ConvertUnits(dblHeight, mUnits, UnitsEnum.Metric);
                udtBoard.Height = boardHeight;

                // Only the first shape element defines the outline; in the older mode the others
                // are read below as cutouts.
                shapes = GetShapes(GetStratum(boardItem.ItemInstance));
                // A null shape list leaves cCurves null, so no outline geometry is built.
                if (shapes != null)
                {
                    cCurves = GetCompositeCurves(GetDefiningShape(shapes[0]));
                }

                // The board instance is placed on top, and its ID and assembly ID both take the
                // board item's identifier number.
                cwUDTDEF.clsInstance inst = udtBoard.AddInstance();
                inst.OnTop = true;
                inst.ID = boardItem.Identifier.Number;
                inst.EDMDAssemblyID = boardItem.Identifier.Number;

                udtBoard.Type = cwUDTDEF.clsBaseComponent.ComponentType.COMPONENT_BOARD;
                udtBoard.Name = boardInfo.boardName;


                // The first extrusion is reused if the board has one; otherwise one is added, and
                // its identifier comes from the instance name when there is one.
                if (udtBoard.Shape.nExtrusions == 0)
                {
                    ext = udtBoard.Shape.AddExtrusion();

                    // the instance name may be missing.
                    if (boardItem.ItemInstance.InstanceName != null)
                    {
                        ext.Identifier = boardItem.ItemInstance.InstanceName.ObjectName;
                    }
                }
                else
                {
                    ext = udtBoard.Shape.Extrusions[0];
                }
                // Without outline curves the extrusion stays empty, and neither cutouts nor an
                // owner are set.
                if (cCurves != null)
                {
                    ShapeFromCompositeCurves(cCurves, ext);

                    if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project == false)
                    {
                        // In the older mode every further shape marked Inverted becomes an extra
                        // extrusion of type cutout; index 0 is skipped because it is the outline.
                        for (int i = 1; i < shapes.Length; i++)
                        {
                            if (shapes[i].Inverted == true)
                            {
                                cCurves = GetCompositeCurves(GetDefiningShape(shapes[i]));
                                ext = udtBoard.Shape.AddExtrusion();
                                ext.ExtrudeType = cwUDTDEF.clsExtrusion.enmExtrudeType.eetCutout;
                                ShapeFromCompositeCurves(cCurves, ext);
                            }
                        }
                    }
                    else
                    {
                        // In the IDX3 mode the outline extrusion gets a new instance whose change
                        // state comes from the change section, such as IS_MODIFIED when a modify
                        // transaction names the board.
                        ext.SingleInstance = new clsInstance();
                        // The instance name may be missing here as well.
                        if (boardItem.ItemInstance.InstanceName != null)
                        {
                            ext.Identifier = boardItem.ItemInstance.InstanceName.ObjectName;
                        }
                        ext.SingleInstance.Changed = GetBoardCutoutStatus(ref boardItem);
                        ext.SingleInstance.EDMDAssemblyID = boardItem.Identifier.Number;
                    }

                    // check whether the extrusion is owned by the MCAD or the ECAD system
                    for (int i = 0; i < this.System.Length; i++)
                    {
                        // The owner is written to ext, which after the older-mode loop is the last
                        // cutout added, or the outline when none was. A system whose GlobalName
                        // contains "solidworks" in any case gives MCAD, any other matching system
                        // gives ECAD, and no match leaves the owner unset here.
                        if (this.System[i].id == boardItem.Identifier.SystemScope)
                        {
                            if (this.System[i].GlobalName.ToLower().Contains("solidworks"))
                            {
                                ext.SingleInstance.Owner = clsInstance.InstanceOwner.IO_MECAD;
                            }
                            else
                            {
                                ext.SingleInstance.Owner = clsInstance.InstanceOwner.IO_ECAD;
                            }
                            break;
                        }
                    }

                }
            }
            // The ID comes from the string form of boardInfo, and a name that is still empty falls
            // back to boardInfo.boardName.
            udtBoard.ID = boardInfo.ToString();

            if (string.IsNullOrEmpty(udtBoard.Name))
            {
                udtBoard.Name = boardInfo.boardName;
            }
            // Makes sure the board has an instance even when no board item was found.
            if (udtBoard.Instances == null)
            {
                udtBoard.AddInstance();
            }

            // The outline-change step runs before the cutout step, and both receive the finished
            // outline together with prevRevs.
            ToUDTBoardoutlineChange(boardInfo, udtBoard, prevRevs, isChangeFile, msgType);
            ToUDTCutOuts(boardInfo, udtBoard, prevRevs, isChangeFile, msgType);
            return udtBoard;
        }

    /// <summary>
    /// Returns the first component on any board of any earlier revision whose part number and name
    /// both equal those of part, exact and case-sensitive. Revisions are walked in array order,
    /// first to last, unlike the reverse walks elsewhere in this class; a null prevRevs or no match
    /// gives null.
    /// </summary>
    private cwUDTDEF.clsComponent FindComponentInPreviousRevision(cwUDTDEF.clsComponent part, cwUDTDEF.clsECADRevisions prevRevs)
        {
            if (prevRevs != null)
            {
                foreach (cwUDTDEF.clsRevision rev in prevRevs.Revisions)
                {
                    // Revisions without boards, and boards without components, are skipped.
                    if (rev.objECAD.Boards != null)
                    {
                        foreach (cwUDTDEF.clsBoard brd in rev.objECAD.Boards)
                        {

                            if (brd.Components != null)
                            {
                                foreach (cwUDTDEF.clsComponent comp in brd.Components)
                                {
                                    if ((comp.PartNumber == part.PartNumber) && (comp.Name == part.Name))
                                    {
                                        return comp;
                                    }
                                }
                            }
                        }
                    }
                }
            }
            return null;
        }


        /// <summary>
        /// Finds the instance with inst's ID in earlier revisions, last array entry first, looking
        /// only in the list of each board that geoType selects. It also returns through shape the
        /// geometry that instance sits on, and sets the found instance's parentComponent to the
        /// object holding it. A null inst, an unlisted geoType or no match gives null with shape
        /// null.
        /// </summary>
        private cwUDTDEF.clsInstance FindInstanceInPreviousRevision(EDMDMain.EDMDBoardInfo boardInfo, cwUDTDEF.clsBaseComponent.ComponentType geoType, 
            cwUDTDEF.clsInstance inst, cwUDTDEF.clsECADRevisions prevRevs, ref cwUDTDEF.clsBaseGeometry shape, string msgType="")
        {
            object[] objArr = null;
            cwUDTDEF.clsInstance[] instArr = null;
            cwUDTDEF.clsInstance tempInst = null;


            // shape is cleared first, so every exit leaves it null unless a match is returned.
            shape = null;
            if (inst == null)
            {
                return null;
            }

            if (prevRevs != null)
            {
                for (int i = prevRevs.Revisions.Length - 1; i >= 0; i--)
                {
                    cwUDTDEF.clsRevision entry = prevRevs.Revisions[i];

                    if (entry.objECAD.Boards != null)
                    {
                        EDMDMain.EDMDBoardInfo curBoardInfo = new EDMDMain.EDMDBoardInfo(entry.objECAD.Boards[0].ID);

                        foreach (cwUDTDEF.clsBoard brd in entry.objECAD.Boards)
                        {
                            // SMD and through-hole both search Components; any type not listed
                            // gives no array, and that board is skipped.
                            switch (geoType)
                            {
                                case cwUDTDEF.clsBaseComponent.ComponentType.COMPONENT_VIA_KEEPOUT:
                                    objArr = brd.ViaKeepOuts;
                                    break;
                                case cwUDTDEF.clsBaseComponent.ComponentType.COMPONENT_TRACE_KEEPOUT:
                                    objArr = brd.TraceKeepOuts;
                                    break;
                                case cwUDTDEF.clsBaseComponent.ComponentType.COMPONENT_TEST_POINT_KEEPOUT:
                                    objArr = brd.TestPKeepOuts;
                                    break;
                                case cwUDTDEF.clsBaseComponent.ComponentType.COMPONENT_SILKSCREEN_KEEPOUT:
                                    objArr = brd.SilkKeepOuts;
                                    break;
                                case cwUDTDEF.clsBaseComponent.ComponentType.COMPONENT_ROUTE_KEEPOUT:
                                    objArr = brd.RouteKeepOuts;
                                    break;
                                case cwUDTDEF.clsBaseComponent.ComponentType.COMPONENT_HOLE_KEEPOUT:
                                    objArr = brd.HoleKeepOuts;
                                    break;
                                case cwUDTDEF.clsBaseComponent.ComponentType.COMPONENT_COMP_KEEPOUT:
                                    objArr = brd.CompKeepOuts;
                                    break;
                                case cwUDTDEF.clsBaseComponent.ComponentType.COMPONENT_TEXT:
                                    objArr = brd.Notes;
                                    break;
                                case cwUDTDEF.clsBaseComponent.ComponentType.COMPONENT_COMP_KEEPIN:
                                    objArr = brd.CompKeepIns;
                                    break;
                                case cwUDTDEF.clsBaseComponent.ComponentType.COMPONENT_SMD:
                                    objArr = brd.Components;
                                    break;
                                case cwUDTDEF.clsBaseComponent.ComponentType.COMPONENT_THROUGHHOLE:
                                    objArr = brd.Components;
                                    break;
                                case cwUDTDEF.clsBaseComponent.ComponentType.COMPONENT_NONPLATEDHOLE:
                                    objArr = brd.NonPlatedHoles;
                                    break;
                                case cwUDTDEF.clsBaseComponent.ComponentType.COMPONENT_PAD:
                                    objArr = brd.Pads;
                                    break;
                                case cwUDTDEF.clsBaseComponent.ComponentType.COMPONENT_PLATEDHOLE:
                                    objArr = brd.PlatedHoles;
                                    break;
                                case cwUDTDEF.clsBaseComponent.ComponentType.COMPONENT_ROUTE_KEEPIN:
                                    objArr = brd.RouteKeepIns;
                                    break;
                                case cwUDTDEF.clsBaseComponent.ComponentType.COMPONENT_TRACE:
                                    objArr = brd.Traces;
                                    break;
                                default:
                                    objArr = null;
                                    break;
                            }

                            if (objArr != null)
                            {
                                foreach (object obj in objArr)
                                {
                                    // Instances is read by reflection as a public field of that
                                    // name, so any element type that exposes it can be searched.
                                    FieldInfo fi = obj.GetType().GetField("Instances");
                                    if (fi != null)
                                    {
                                        instArr = (cwUDTDEF.clsInstance[])fi.GetValue(obj);
                                    }

                                    if (instArr != null)
                                    {
                                        foreach (cwUDTDEF.clsInstance ins in instArr)
                                        {
                                            // With UseNewIDX3Project on and a Response, an equal
                                            // ID is enough: deleted entries are skipped and
                                            // rejected ones are still returned. The test below
                                            // then never matches in this mode, because equal IDs
                                            // have already returned or continued.
                                            if ((cwOPTDEF.clsOptions.Instance.UseNewIDX3Project == true) && (msgType == "Response"))
                                            {
                                                if ((inst.ID == ins.ID) || ((ins.RefDes == inst.RefDes) && (ins.ID == inst.ID)))
                                                {
                                                    if (ins.Changed == cwUDTDEF.clsInstance.InstanceChanged.IS_DELETED)
                                                    {
                                                        continue;
                                                    }
                                                    // Only the direct base type is checked: a geometry
                                                    // object is its own shape, a component passes on its
                                                    // Shape, and any other type leaves shape null.
                                                    tempInst = ins;
                                                    tempInst.parentComponent = (cwUDTDEF.clsBaseComponent)obj;
                                                    // Get the shape (extrusion, pads, plated hole, non-plated hole) instance is on.
                                                    if (obj.GetType().BaseType == typeof(cwUDTDEF.clsBaseGeometry))
                                                    {
                                                        shape = (cwUDTDEF.clsBaseGeometry)obj;
                                                    }
                                                    else if (obj.GetType().BaseType == typeof(cwUDTDEF.clsBaseComponent))
                                                    {
                                                        shape = ((cwUDTDEF.clsBaseComponent)obj).Shape;
                                                    }
                                                    return tempInst;
                                                }
                                            }

                                            // Otherwise the latest instance with the ID that is
                                            // neither deleted nor rejected wins, and a rejected
                                            // one sends the search on to older entries. In a
                                            // Change message a deleted entry ends the search with
                                            // null, while other message types keep looking.
                                            if (inst.ID == ins.ID)
                                            {
                                                if (ins.Changed != cwUDTDEF.clsInstance.InstanceChanged.IS_DELETED)
                                                {
                                                    if (ins.Status != cwUDTDEF.clsInstance.RevisionStatus.stRejected)
                                                    {
                                                        tempInst = ins;
                                                        tempInst.parentComponent = (cwUDTDEF.clsBaseComponent)obj;
                                                        // Get the shape (extrusion, pads, plated hole, non-plated hole) instance is on.
                                                        if (obj.GetType().BaseType == typeof(cwUDTDEF.clsBaseGeometry))
                                                        {
                                                            shape = (cwUDTDEF.clsBaseGeometry)obj;
                                                        }
                                                        else if (obj.GetType().BaseType == typeof(cwUDTDEF.clsBaseComponent))
                                                        {
                                                            shape = ((cwUDTDEF.clsBaseComponent)obj).Shape;
                                                        }
                                                        return tempInst;
                                                    }
                                                }
                                                else if (msgType == "Change")
                                                {
                                                    return null; // A deleted and re-added instance may appear twice in the same revision.
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            // tempInst is set only just before a return, so reaching this point means no match and
            // null.
            return tempInst;
        }



        /// <summary>
        /// Returns the change state of the board item from the change section, looking only at
        /// changes whose new item number equals the item's number. A deletion of an instance named
        /// like that number gives IS_DELETED. Otherwise the result is the state set by SUBTYPE1
        /// properties read before the first board-kind SUBTYPE2 property, and NOT_CHANGED when none
        /// applies.
        /// </summary>
        private clsInstance.InstanceChanged GetBoardCutoutStatus(ref EDMDItem assemblyItem)
        {
            if ((mChanges != null) && (mChanges.AbstractChanges != null))
            {
                foreach (EDMDAbstractChange change in mChanges.AbstractChanges)
                {
                    if (change.Change != null)
                    {
                        foreach (EDMDChange c in change.Change)
                        {
                            // Changes without a new item are skipped.
                            if ((c.NewItem != null) && (c.NewItem.Number == assemblyItem.Identifier.Number))
                            {
                                // A deletion of some other name is ignored, and the search goes on
                                // to the next change.
                                if (c.DeletedInstanceName != null)
                                {
                                    if (c.DeletedInstanceName.ObjectName == assemblyItem.Identifier.Number)
                                    {
                                        return clsInstance.InstanceChanged.IS_DELETED;
                                    }
                                }
                                else
                                {
                                    // Property order matters: SUBTYPE1 =
                                    // IDX_TRANSACTION_TYPE_MODIFY followed by SUBTYPE2 =
                                    // IDX_OBJECT_BOARD_CUTOUT gives IS_MODIFIED, while the
                                    // SUBTYPE2 property listed first gives NOT_CHANGED.
                                    clsInstance.InstanceChanged e = clsInstance.InstanceChanged.NOT_CHANGED;
                                    foreach (EDMDUserProperty p in c.UserProperty)
                                    {
                                        if ((p.Key.ObjectName.ToUpper().Contains("IDX_TRANSACTION_SUBTYPE1")) && (p.GetValue() == "IDX_TRANSACTION_TYPE_MODIFY"))
                                        {
                                            e = clsInstance.InstanceChanged.IS_MODIFIED;
                                        }
                                        else if ((p.Key.ObjectName.ToUpper().Contains("IDX_TRANSACTION_SUBTYPE1")) && (p.GetValue() == "IDX_TRANSACTION_TYPE_DELETE"))
                                        {
                                            e = clsInstance.InstanceChanged.IS_DELETED;
                                        }
                                        else if ((p.Key.ObjectName.ToUpper().Contains("IDX_TRANSACTION_SUBTYPE1")) && (p.GetValue() == "IDX_TRANSACTION_TYPE_ADD"))
                                        {
                                            e = clsInstance.InstanceChanged.IS_ADDED;
                                        }
                                        // Any of the three board kinds ends the search with the
                                        // state gathered so far, while other SUBTYPE2 values let
                                        // the scan go on.
                                        if (p.Key.ObjectName.ToUpper().Contains("IDX_TRANSACTION_SUBTYPE2"))
                                        {
                                            //  Attribute name is IDX_TRANSACTION_SUBTYPE2  Attribute value is IDX_OBJECT_BOARD
                                            if ((p.GetValue() == "IDX_OBJECT_BOARD_CUTOUT") || (p.GetValue() == "IDX_OBJECT_BOARD_OUTLINE") || (p.GetValue() =="IDX_OBJECT_BOARD"))
                                            {
                                                return e;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            return clsInstance.InstanceChanged.NOT_CHANGED;
        }

        /// <summary>
        /// True when any change in any transaction deletes an instance named exactly inst.ID,
        /// case-sensitive.
        /// </summary>
        private bool IsInstanceDeleted(cwUDTDEF.clsInstance inst)
        {
            if ((mChanges != null) && (mChanges.AbstractChanges != null))
            {
                foreach (EDMDAbstractChange change in mChanges.AbstractChanges)
                {
                    if (change.Change != null)
                    {
                        foreach (EDMDChange c in change.Change)
                        {
                            if ((c.DeletedInstanceName != null) && (c.DeletedInstanceName.ObjectName == inst.ID))
                            {
                                return true;
                            }
                        }
                    }
                }
            }
            return false;
        }


        /// <summary>
        /// Looks only at the first change of each transaction through GetFirstChange, so a deletion
        /// later in a transaction is not seen, unlike the overload above.
        /// </summary>
        private bool IsInstanceDeleted(string instId)
        {
            if ((mChanges != null) && (mChanges.AbstractChanges != null))
            {
                foreach (EDMDAbstractChange change in mChanges.AbstractChanges)
                {
                    if (change.Change != null)
                    {
                        if ((change.GetFirstChange().DeletedInstanceName != null) && (change.GetFirstChange().DeletedInstanceName.ObjectName == instId))
                        {
                            return true;
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Appends every composite curve into ext in order, with no transformation.
        /// </summary>
        private void ShapeFromCompositeCurves(EDMDCompositeCurve[] cCurves, cwUDTDEF.clsExtrusion ext)
        {
            foreach (EDMDCompositeCurve c in cCurves)
            {
                ShapeFromCompositeCurve(c, ext, null);
            }
        }

        /// <summary>
        /// Builds the shape as the method above does, then shifts and rotates it. dx and dy are
        /// added to the ends of each line segment, and the extrusion is then turned by the rotation
        /// in degrees about its centre. The shift comes first, so the rotation uses the moved
        /// centre, and a dx or dy that fails to parse under the current culture counts as 0.
        /// </summary>
        private void ShapeFromCompositeCurves_New(EDMDCompositeCurve[] cCurves, cwUDTDEF.clsExtrusion ext, EDMDTransformation objTransformation)
        {
            foreach (EDMDCompositeCurve c in cCurves)
            {
                ShapeFromCompositeCurve(c, ext, null);
            }
            if (objTransformation != null)
            {
                double dx=0, dy=0;
                double.TryParse(objTransformation.dx.Value, out dx);
                double.TryParse(objTransformation.dy.Value, out dy);
                // Only line segments take the offset; with dx 5, an x1 of 2 becomes 7.
                foreach (cwUDTDEF.clsLineSegment l in ext.LineSegments)
                {
                    l.x1 = l.x1 + dx ;
                    l.x2 = l.x2 + dx ;

                    l.y1 = l.y1 + dy ;
                    l.y2 = l.y2 + dy ;
                    
                }
                double rX=0, rY=0;
                double rot = objTransformation.GetRotation(EDMDBase.AngularUnitsEnum.Degs);
                ext.GetCentre(ref rX, ref rY);
                ext.Rotate(rot, rX, rY);
            }
        }

        /// <summary>
        /// Tries three curve kinds in order: the polyline points, then the arc points, then a
        /// one-point array holding the circle centre, and returns null when none applies. curveName
        /// comes from the polyline or the circle, and stays empty when an arc is used and no
        /// polyline exists.
        /// </summary>
        private EDMDCartesianPoint[] GetPointsFromCurve(EDMDCompositeCurve cCurve, out string curveName)
        {
            EDMDAngleProperty angle = null;
            EDMDCartesianPoint[] points = null;
            EDMDPolyLine pLine;
            EDMDCircleCenter circle = null;

            pLine = GetPolyLine(cCurve);
            curveName = "";
            angle = null;
            if (pLine != null)
            {
                curveName = pLine.Name;
            }
            points = GetPoints(pLine); // Get a list of points (this will usually just be the start and end points, the two points defining the line).

            if (points == null) // If we were unable to get  points, try to get an arc.
            {
                angle = GetArc(cCurve);
                points = GetPoints(angle); // Get a list of points defining th arc.
            }

            if (points == null)
            {
                circle = GetCircle(cCurve);
                if (circle != null)
                {
                    // Resizing a null array creates a new one-element array to hold the centre
                    // point.
                    Array.Resize<EDMDCartesianPoint>(ref points, 1);
                    points[0] = GetPointById(circle.Center, CartesianPoints());
                    curveName = circle.Name;
                }
            }

            return points;
        }

        /// <summary>
        /// Converts the first and last points from the file units in mUnits to metric and passes
        /// them with ext to MatchPointsAndReverseLineSegments; a null array does nothing. For a
        /// one-point array, such as a circle centre, both ends are the same point.
        /// </summary>
        private void CheckPoints(EDMDCartesianPoint[] points, cwUDTDEF.clsExtrusion ext)
        {
            if (points == null)
            {
                return;
            }

            double x1 = 0;
            double y1 = 0;
            double x2 = 0;
            double y2 = 0;

            // Since we don't know which point corresponds to the first line segment in the composite
            // curve (start point or end point), we will arbitrarily use the first point as the start point.
            x1 = ConvertUnits(StringToDouble(points[0].X.Value), mUnits, UnitsEnum.Metric); // Convert to metres
            y1 = ConvertUnits(StringToDouble(points[0].Y.Value), mUnits, UnitsEnum.Metric); // Convert to metres
            x2 = ConvertUnits(StringToDouble(points[points.Length - 1].X.Value), mUnits, UnitsEnum.Metric); // Convert to metres
            y2 = ConvertUnits(StringToDouble(points[points.Length - 1].Y.Value), mUnits, UnitsEnum.Metric); // Convert to metres
            MatchPointsAndReverseLineSegments(points, ext, x1, y1, x2, y2);
        }

        /// <summary>
        /// Works like CheckPoints but adds the offsets in file units before conversion, so an X of
        /// 10 with xOffset 5 becomes 15 and is then converted.
        /// </summary>
        private void CheckPoints2(EDMDCartesianPoint[] points, cwUDTDEF.clsExtrusion ext, double xOffset, double yOffset)
        {
            if (points == null)
            {
                return;
            }

            double x1 = 0;
            double y1 = 0;
            double x2 = 0;
            double y2 = 0;

            // Since we don't know which point corresponds to the first line segment in the composite
            // curve (start point or end point), we will arbitrarily use the first point as the start point.
            x1 = ConvertUnits(StringToDouble(points[0].X.Value)+ xOffset, mUnits, UnitsEnum.Metric); // Convert to metres
            y1 = ConvertUnits(StringToDouble(points[0].Y.Value)+ yOffset, mUnits, UnitsEnum.Metric); // Convert to metres
            x2 = ConvertUnits(StringToDouble(points[points.Length - 1].X.Value)+ xOffset, mUnits, UnitsEnum.Metric); // Convert to metres
            y2 = ConvertUnits(StringToDouble(points[points.Length - 1].Y.Value)+ yOffset, mUnits, UnitsEnum.Metric); // Convert to metres
            MatchPointsAndReverseLineSegments(points, ext, x1, y1, x2, y2);
        }

      

    }

  

}
