/*
 * Reads an EDMD 3.0 data set body and turns it into the cwUDTDEF revision model, and also gives
 * typed lookups over the body's contents. The typed accessors fill cached arrays from the body's
 * children on first use, and the private finders search those arrays by id. ToUDT is the main
 * path. It converts the board, keepouts, parts and notes. It then creates a revision collection,
 * adds or replaces a revision, or only refreshes the metadata and notes of an existing one.
 * Finally it converts layers and vias, carries notes over and accepts or rejects the revision. The
 * note helpers below match components and instances between two revisions, and ToUDT shares the
 * mChanges, revStatus and hasRejections state with them.
 */
using System;
using System.IO;
using System.Linq;
using cwUDTDEF;

namespace EDMD30
{
    using EDMD;

	public partial class EDMDDataSetBody : EDMD30.EDMDBase
	{
        private EDMDBase.UnitsEnum mUnits = EDMDBase.UnitsEnum.Metric; // 3.0 import is always metric

        private int hasResponses = -1; // 0 = No ; 1 = Yes ; -1 = Undefined

        /// <summary>
        /// Fills mShapes lazily: the first call with a null cache collects every EDMDShapeElement
        /// child through GetObjectsOfType, and later calls return the same array while it stays
        /// non-null. If the lookup finds nothing, the cache stays null, the method returns null,
        /// and the next call scans again.
        /// </summary>
        public EDMDShapeElement[] ShapeElements()
        {
            if (mShapes == null)
            {
                object[] objs = (object[])EDMD.Common.GetObjectsOfType(typeof(EDMDShapeElement[]), this);
                if (objs != null && objs.Length > 0)
                {
                    // Array.Resize on a null reference allocates a new array of the requested
                    // length. Array.Copy then downcasts each object element and throws
                    // InvalidCastException for any element that is not an EDMDShapeElement.
                    Array.Resize<EDMDShapeElement>(ref mShapes, objs.Length);
                    Array.Copy(objs, mShapes, objs.Length);
                }
            }
            return mShapes;
        }

        /// <summary>
        /// Builds one cache from three child array types: plain EDMDCurveSet2d first, then the 2d4
        /// and 2d6 variants appended in that order. The explicit casts compile only because both
        /// variants are related to EDMDCurveSet2d, and AddItem grows the array or creates it when
        /// the first lookup found nothing.
        /// </summary>
        public EDMDCurveSet2d[] CurveSet2ds()
        {
            if (mCurveSets == null)
            {
                object[] objs = (object[])EDMD.Common.GetObjectsOfType(typeof(EDMDCurveSet2d[]), this);
                if (objs != null && objs.Length > 0)
                {
                    Array.Resize<EDMDCurveSet2d>(ref mCurveSets, objs.Length);
                    Array.Copy(objs, mCurveSets, objs.Length);
                }
                // Only null is tested here because an empty array just makes the loop run zero
                // times. The cache can still end up null when all three lookups are empty, and
                // then the next call repeats the scan.
                objs = (object[])EDMD.Common.GetObjectsOfType(typeof(EDMDCurveSet2d4[]), this);
                if (objs != null)
                {
                    foreach (EDMDCurveSet2d4 curveSet in objs)
                    {
                        EDMD.Common.AddItem<EDMDCurveSet2d>(ref mCurveSets, (EDMDCurveSet2d)curveSet);
                    }
                }
                objs = (object[])EDMD.Common.GetObjectsOfType(typeof(EDMDCurveSet2d6[]), this);
                if (objs != null)
                {
                    foreach (EDMDCurveSet2d6 curveSet in objs)
                    {
                        EDMD.Common.AddItem<EDMDCurveSet2d>(ref mCurveSets, (EDMDCurveSet2d)curveSet);
                    }
                }
            }
            return mCurveSets;
        }

        /// <summary>
        /// Same lazy pattern as ShapeElements. ToUDTNotes passes this array to each text so that
        /// text positions can be resolved against these points.
        /// </summary>
        public EDMDCartesianPoint[] CartesianPoints()
        {
            if (mPoints == null)
            {
                object[] objs = (object[])EDMD.Common.GetObjectsOfType(typeof(EDMDCartesianPoint[]), this);
                if (objs != null && objs.Length > 0)
                {
                    Array.Resize<EDMDCartesianPoint>(ref mPoints, objs.Length);
                    Array.Copy(objs, mPoints, objs.Length);
                }
            }
            return mPoints;
        }

        /// <summary>
        /// Lazily caches the EDMDPolyLine children; it returns null while none exist.
        /// </summary>
        public EDMDPolyLine[] PolyLines()
        {
            if (mPolyLines == null)
            {
                object[] objs = (object[])EDMD.Common.GetObjectsOfType(typeof(EDMDPolyLine[]), this);
                if (objs != null && objs.Length > 0)
                {
                    Array.Resize<EDMDPolyLine>(ref mPolyLines, objs.Length);
                    Array.Copy(objs, mPolyLines, objs.Length);
                }
            }
            return mPolyLines;
        }

        /// <summary>
        /// Lazily caches the EDMDCompositeCurve children in mCurves. A null result is not cached,
        /// so repeated calls on a body without curves rescan every time.
        /// </summary>
        public EDMDCompositeCurve[] CompositeCurves()
        {
            if (mCurves == null)
            {
                object[] objs = (object[])EDMD.Common.GetObjectsOfType(typeof(EDMDCompositeCurve[]), this);
                if (objs != null && objs.Length > 0)
                {
                    Array.Resize<EDMDCompositeCurve>(ref mCurves, objs.Length);
                    Array.Copy(objs, mCurves, objs.Length);
                }
            }
            return mCurves;
        }

        /// <summary>
        /// Lazily caches the EDMDKeepIn children under the same null-means-retry rule.
        /// </summary>
        public EDMDKeepIn[] KeepIns()
        {
            if (mKeepIns == null)
            {
                object[] objs = (object[])EDMD.Common.GetObjectsOfType(typeof(EDMDKeepIn[]), this);
                if (objs != null && objs.Length > 0)
                {
                    Array.Resize<EDMDKeepIn>(ref mKeepIns, objs.Length);
                    Array.Copy(objs, mKeepIns, objs.Length);
                }
            }
            return mKeepIns;
        }

        /// <summary>
        /// Lazily caches the EDMDKeepOut children under the same null-means-retry rule.
        /// </summary>
        public EDMDKeepOut[] KeepOuts()
        {
            if (mKeepOuts == null)
            {
                object[] objs = (object[])EDMD.Common.GetObjectsOfType(typeof(EDMDKeepOut[]), this);
                if (objs != null && objs.Length > 0)
                {
                    Array.Resize<EDMDKeepOut>(ref mKeepOuts, objs.Length);
                    Array.Copy(objs, mKeepOuts, objs.Length);
                }
            }
            return mKeepOuts;
        }

        /// <summary>
        /// Lazily caches the EDMDInterStratumFeature children in mIntStratumFeats.
        /// </summary>
        public EDMDInterStratumFeature[] InterStratumFeatures()
        {
            if (mIntStratumFeats == null)
            {
                object[] objs = (object[])EDMD.Common.GetObjectsOfType(typeof(EDMDInterStratumFeature[]), this);
                if (objs != null && objs.Length > 0)
                {
                    Array.Resize<EDMDInterStratumFeature>(ref mIntStratumFeats, objs.Length);
                    Array.Copy(objs, mIntStratumFeats, objs.Length);
                }
            }
            return mIntStratumFeats;
        }

        /// <summary>
        /// Lazily caches the EDMDAssemblyComponent children. GetAssemblyComponentById searches this
        /// array.
        /// </summary>
        public EDMDAssemblyComponent[] AssemblyComponents()
        {
            if (mAssyComponents == null)
            {
                object[] objs = (object[])EDMD.Common.GetObjectsOfType(typeof(EDMDAssemblyComponent[]), this);
                if (objs != null && objs.Length > 0)
                {
                    Array.Resize<EDMDAssemblyComponent>(ref mAssyComponents, objs.Length);
                    Array.Copy(objs, mAssyComponents, objs.Length);
                }
            }
            return mAssyComponents;
        }

        /// <summary>
        /// Lazily caches the EDMDCircleCenter children in mCircleCentres.
        /// </summary>
        public EDMDCircleCenter[] CircleCentres()
        {
            if (mCircleCentres == null)
            {
                object[] objs = (object[])EDMD.Common.GetObjectsOfType(typeof(EDMDCircleCenter[]), this);
                if (objs != null && objs.Length > 0)
                {
                    Array.Resize<EDMDCircleCenter>(ref mCircleCentres, objs.Length);
                    Array.Copy(objs, mCircleCentres, objs.Length);
                }
            }
            return mCircleCentres;
        }

        /// <summary>
        /// Collects the shapes whose id appears anywhere in the stratum's ShapeElement id list. The
        /// result follows the order of ShapeElements(), not the stratum's list, and stays null when
        /// no id matches.
        /// </summary>
        private EDMDShapeElement[] GetShapes(EDMDStratum stratum)
        {
            EDMDShapeElement[] arrShapes = null;

            if (stratum == null)
                return null;

            if (stratum.ShapeElement == null)
                return null;

            foreach (EDMDShapeElement shape in ShapeElements())
            {
                // Array.IndexOf uses string equality, so an id matches only when the text is
                // identical, case included.
                if (Array.IndexOf(stratum.ShapeElement, shape.id) >= 0)
                {
                    EDMD.Common.AddItem<EDMDShapeElement>(ref arrShapes, shape);
                }
            }

            return arrShapes;
        }

        /// <summary>
        /// Resolves one entry of the stratum's id list by position. For example, elementNo 1 with
        /// ShapeElement {"a","b"} returns the first cached shape whose id is "b", and elementNo 2
        /// returns null from the length check.
        /// </summary>
        private EDMDShapeElement GetShape(EDMDStratum stratum, int elementNo)
        {
            if (stratum == null)
                return null;

            if (stratum.ShapeElement == null)
                return null;

            if (stratum.ShapeElement.Length <= elementNo)
                return null;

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
        /// Linear search by exact id over the cached shapes; it returns the first match or null.
        /// The null check goes through the accessor, so an empty cache triggers a rescan.
        /// </summary>
        private EDMDShapeElement GetShapeById(string id)
        {
            if (ShapeElements() == null)
                return null;

            foreach (EDMDShapeElement shape in ShapeElements())
            {
                if (shape.id == id)
                {
                    return shape;
                }
            }

            return null;
        }

        /// <summary>
        /// Linear search by exact id over the cached assembly components; it returns the first
        /// match or null.
        /// </summary>
        private EDMDAssemblyComponent GetAssemblyComponentById(string id)
        {
            if (AssemblyComponents() == null)
                return null;

            foreach (EDMDAssemblyComponent comp in AssemblyComponents())
            {
                if (comp.id == id)
                {
                    return comp;
                }
            }

            return null;
        }

        /// <summary>
        /// Maps an item instance to its stratum in two steps. The instance's Item id resolves to an
        /// EDMDItem, and that item's Shape value is then compared with each stratum id.
        /// </summary>
        private EDMDStratum GetStratum(EDMDItemInstance iteminst)
        {
            if (iteminst == null)
                return null;

            EDMDItem item = this.GetItemById(iteminst.Item, this.Items());

            foreach (EDMDStratum stratum in Stratums())
            {
                if (item.Shape == stratum.id)
                {
                    return stratum;
                }
            }

            return null;
        }

        /// <summary>
        /// Returns the first stratum whose id equals the given id, or null.
        /// </summary>
        private EDMDStratum GetStratum(string id)
        {
            foreach (EDMDStratum stratum in Stratums())
            {
                if (id == stratum.id)
                {
                    return stratum;
                }
            }

            return null;
        }

        /// <summary>
        /// Produces the scope token that SetFileLocation hands to SetLocation and to
        /// EDMDExternalSource.GetDefault.
        /// </summary>
        public string GetScopeString(bool isMCAD)
        {
            if (isMCAD)
            {
                return "MCADSYSTEM";
            }
            return "ECADSYSTEM";
        }

        /// <summary>
        /// An empty or null owner defaults to ECAD. Otherwise the upper-cased text is searched for
        /// "MCAD": "SysMcad1" becomes "SYSMCAD1", contains it and maps to MCAD, while "ECAD" or any
        /// other text maps to ECAD.
        /// </summary>
        public cwUDTDEF.clsInstance.InstanceOwner GetUDTOwner(string owner)
        {
            if (owner == "" || owner == null)
                return cwUDTDEF.clsInstance.InstanceOwner.ECAD;

            if (owner.ToUpper().Contains("MCAD"))
                return cwUDTDEF.clsInstance.InstanceOwner.MCAD;

            return cwUDTDEF.clsInstance.InstanceOwner.ECAD;
        }

        /// <summary>
        /// Any owner value other than ECAD is rendered as "MCAD".
        /// </summary>
        public string UDTOwnerToString(cwUDTDEF.clsInstance.InstanceOwner owner)
        {
            if (owner == cwUDTDEF.clsInstance.InstanceOwner.ECAD)
                return "ECAD";
            else
                return "MCAD";
        }

        /// <summary>
        /// Points every external source on the requested side (MCAD or ECAD) at fileName. When no
        /// source on that side exists, it creates a default design-summary source, using the body's
        /// units and that side's scope, and adds it to ExternalSource5 under the "DESIGNSUMMARY"
        /// key.
        /// </summary>
        public void SetFileLocation(string fileName, bool isMCAD)
        {
            int nFileFoundCount = 0;
            if (ExternalSources() != null)
            {
                foreach (EDMDExternalSource file in ExternalSources())
                {
                    if (file.IsMCAD() == isMCAD)
                    {
                        file.SetLocation(fileName, GetScopeString(isMCAD));
                        nFileFoundCount++;
                    }
                }
            }

            // The counter is the only sign that no source matched, so the default source is added
            // at most once per call.
            if (nFileFoundCount == 0)
            {
                EDMDExternalSource extSource = (EDMDExternalSource)EDMDExternalSource.GetDefault(
                    "DESIGNSUMMARY",
                    "IDX_DESIGN_SUMMARY",
                    fileName,
                    mUnits,
                    GetScopeString(isMCAD));
                EDMD.Common.AddItem<EDMDExternalSource>(ref ExternalSource5, extSource, "DESIGNSUMMARY", true);
            }
        }

        /// <summary>
        /// Returns the external path of the first source on the requested side, or "" when there
        /// are no sources or none matches. ToUDT relies on the "" result when it fills the native
        /// file paths.
        /// </summary>
        public string GetFileLocation(bool isMCAD)
        {
            if (ExternalSources() != null)
            {
                foreach (EDMDExternalSource file in ExternalSources())
                {
                    if (file.IsMCAD() == isMCAD)
                    {
                        return file.GetExternalPath();
                    }
                }
            }
            return "";
        }

        /// <summary>
        /// Converts each simple text into a note, passing the cached points and the body units. It
        /// returns null when SimpleTexts is null or empty, and callers test for that null.
        /// </summary>
        public cwUDTDEF.clsNote[] ToUDTNotes()
        {
            cwUDTDEF.clsNote[] note = null;

            if (SimpleTexts != null)
            {
                foreach (EDMDSimpleText simTxt in SimpleTexts)
                {
                    EDMD.Common.AddItem<clsNote>(ref note, simTxt.ToUDTNote(CartesianPoints(), mUnits));
                }
            }

            return note;
        }

        /// <summary>
        /// Get the Transaction IDs from the changes object.
        /// </summary>
        public string[] GetTransactionIds(EDMDChanges changes)
        {
            // Stays null until the first id is found, so a change set without usable ids returns
            // null rather than an empty array.
            string[] transIds = null;
            string transId = "";

            if (changes == null || changes.AbstractChanges == null)
            {
                return null;
            }

            foreach (EDMD30.EDMDTransaction transaction in changes.AbstractChanges)
            {
                // Transactions without a Change are skipped before GetFirstChange is called on
                // them.
                if (transaction.Change == null) continue;

                // Only the first change of each transaction is read for the IDX_TRANSACTION_ID
                // user property; empty or missing values are dropped. ToUDT uses the resulting
                // list to locate an earlier revision.
                transId = GetPropertyValueByName("IDX_TRANSACTION_ID", transaction.GetFirstChange().UserProperty);
                if (!string.IsNullOrEmpty(transId))
                {
                    EDMD.Common.AddItem<string>(ref transIds, transId);
                }
            }

            return transIds;
        }

        /// <summary>
        /// Resolves who made the data. The header Creator wins; otherwise the Login of the latest
        /// history record is used, and "" when neither exists. Both the change and response
        /// metadata in ToUDT come from here.
        /// </summary>
        public string GetCreator()
        {
            if (!string.IsNullOrEmpty(parent.Header.Creator))
                return parent.Header.Creator;

            EDMDHistoryRecord hisRecord = parent.Header.GetLatestHistoryRecord();
            if (hisRecord != null)
                return hisRecord.Login;

            return "";
        }

        /// <summary>
        /// Matches by reference designator when the searched instance has one, and by ID only when
        /// it has none. For example, RefDes "R1" matches the first instance with RefDes "R1"
        /// whatever its ID. An instance without a RefDes and with a null ID matches nothing.
        /// </summary>
        public clsInstance FindInstance(clsInstance instToFind, clsInstance[] instances)
        {
            if (instToFind == null || instances == null)
                return null;

            foreach (var inst in instances)
            {
                if (!string.IsNullOrEmpty(instToFind.RefDes))
                {
                    if (instToFind.RefDes == inst.RefDes)
                        return inst;
                }
                else
                {
                    if (instToFind.ID == inst.ID && instToFind.ID != null)
                        return inst;
                }
            }

            return null;
        }

        /// <summary>
        /// Copies change notes from an earlier revision into a newly built one. It walks only the
        /// first board: the board itself, its nine keepout or keep-in lists, both hole lists and
        /// its components. Each object is handed to the per-component overload, which does the
        /// matching.
        /// </summary>
        public void GetNotesFromExistingRev(cwUDTDEF.clsRevision newRev, cwUDTDEF.clsRevision existingRev)
        {
            if (newRev == null || existingRev == null)
            {
                return;
            }

            if (newRev.objECAD == null)
                return;

            if (newRev.objECAD.Boards == null)
                return;
            
            // Boards[0] goes through the clsBaseComponent overload, which takes the BOARD branch
            // and copies only the first instance's note.
            GetNotesFromExistingRev(newRev.objECAD.Boards[0], existingRev);

            if (newRev.objECAD.Boards[0].CompKeepOuts != null)
                foreach (clsKeepout keepout in newRev.objECAD.Boards[0].CompKeepOuts)
                    GetNotesFromExistingRev(keepout, existingRev);

            if (newRev.objECAD.Boards[0].CompKeepIns != null)
                foreach (clsKeepout keepout in newRev.objECAD.Boards[0].CompKeepIns)
                    GetNotesFromExistingRev(keepout, existingRev);

            if (newRev.objECAD.Boards[0].HoleKeepOuts != null)
                foreach (clsKeepout keepout in newRev.objECAD.Boards[0].HoleKeepOuts)
                    GetNotesFromExistingRev(keepout, existingRev);

            if (newRev.objECAD.Boards[0].RouteKeepOuts != null)
                foreach (clsKeepout keepout in newRev.objECAD.Boards[0].RouteKeepOuts)
                    GetNotesFromExistingRev(keepout, existingRev);
            if (newRev.objECAD.Boards[0].RouteKeepIns != null)
                foreach (clsKeepout keepout in newRev.objECAD.Boards[0].RouteKeepIns)
                    GetNotesFromExistingRev(keepout, existingRev);

            if (newRev.objECAD.Boards[0].SilkKeepOuts != null)
                foreach (clsKeepout keepout in newRev.objECAD.Boards[0].SilkKeepOuts)
                    GetNotesFromExistingRev(keepout, existingRev);
            if (newRev.objECAD.Boards[0].TestPKeepOuts != null)
                foreach (clsKeepout keepout in newRev.objECAD.Boards[0].TestPKeepOuts)
                    GetNotesFromExistingRev(keepout, existingRev);
            if (newRev.objECAD.Boards[0].TraceKeepOuts != null)
                foreach (clsKeepout keepout in newRev.objECAD.Boards[0].TraceKeepOuts)
                    GetNotesFromExistingRev(keepout, existingRev);
            if (newRev.objECAD.Boards[0].ViaKeepOuts != null)
                foreach (clsKeepout keepout in newRev.objECAD.Boards[0].ViaKeepOuts)
                    GetNotesFromExistingRev(keepout, existingRev);

            if (newRev.objECAD.Boards[0].NonPlatedHoles != null)
                foreach (clsHole hole in newRev.objECAD.Boards[0].NonPlatedHoles)
                    GetNotesFromExistingRev(hole, existingRev);

            if (newRev.objECAD.Boards[0].PlatedHoles != null)
                foreach (clsHole hole in newRev.objECAD.Boards[0].PlatedHoles)
                    GetNotesFromExistingRev(hole, existingRev);

            if (newRev.objECAD.Boards[0].Components != null)
                foreach (clsComponent comp in newRev.objECAD.Boards[0].Components)
                    GetNotesFromExistingRev(comp, existingRev);
        }

        /// <summary>
        /// Finds the counterpart of comp in rev. A BOARD returns the first board directly; every
        /// other type selects one list on that board. A type with no case here leaves the list
        /// null, so the result is null.
        /// </summary>
        public clsBaseComponent FindComponentInRev(clsBaseComponent comp, cwUDTDEF.clsRevision rev)
        {
            clsBaseComponent[] arrBaseComps = null;
            clsBaseComponent baseComp = null;

            if (comp == null || rev == null)
                return null;

            if (rev.objECAD.Boards == null)
                return null;

            switch (comp.Type)
            {
                case clsBaseComponent.ComponentType.BOARD:
                    return rev.objECAD.Boards[0];
                case clsBaseComponent.ComponentType.BOARD_BODY_KEEPIN:
                    arrBaseComps = rev.objECAD.Boards[0].CompKeepIns;
                    break;
                case clsBaseComponent.ComponentType.BOARD_BODY_KEEPOUT:
                    arrBaseComps = rev.objECAD.Boards[0].CompKeepOuts;
                    break;
                // Both component types are searched in the same Components list.
                case clsBaseComponent.ComponentType.COMPONENT:
                case clsBaseComponent.ComponentType.PCB_COMPONENT:
                    arrBaseComps = rev.objECAD.Boards[0].Components;
                    break;
                case clsBaseComponent.ComponentType.ROUTE_HOLE_KEEPOUT:
                    arrBaseComps = rev.objECAD.Boards[0].HoleKeepOuts;
                    break;
                case clsBaseComponent.ComponentType.NONPLATED_HOLE:
                    arrBaseComps = rev.objECAD.Boards[0].NonPlatedHoles;
                    break;
                case clsBaseComponent.ComponentType.OTHER_OUTLINE:
                    arrBaseComps = rev.objECAD.Boards[0].OtherOutlines;
                    break;
                case clsBaseComponent.ComponentType.PLATED_HOLE:
                    arrBaseComps = rev.objECAD.Boards[0].PlatedHoles;
                    break;
                case clsBaseComponent.ComponentType.ROUTE_BOARD_BODY_KEEPIN:
                    arrBaseComps = rev.objECAD.Boards[0].RouteKeepIns;
                    break;
                case clsBaseComponent.ComponentType.ROUTE_BOARD_BODY_KEEPOUT:
                    arrBaseComps = rev.objECAD.Boards[0].RouteKeepOuts;
                    break;
                case clsBaseComponent.ComponentType.SILKSCREEN_OUTLINE:
                    arrBaseComps = rev.objECAD.Boards[0].SilkKeepOuts;
                    break;
                case clsBaseComponent.ComponentType.TESTPOINT_OUTLINE:
                    arrBaseComps = rev.objECAD.Boards[0].TestPKeepOuts;
                    break;
                case clsBaseComponent.ComponentType.TRACE_OUTLINE:
                    arrBaseComps = rev.objECAD.Boards[0].TraceKeepOuts;
                    break;
                case clsBaseComponent.ComponentType.VIA_OUTLINE:
                    arrBaseComps = rev.objECAD.Boards[0].ViaKeepOuts;
                    break;
            }

            // Elements are tested in list order and the first that matches on either rule wins. So
            // with [A(ID 2, Name "U1"), B(ID 1, Name "U1")] and comp (ID 1, Name "U1", no part
            // number), A is returned by the name rule before B's ID is ever compared.
            if (arrBaseComps != null)
            {
                foreach (clsBaseComponent baseComponent in arrBaseComps)
                {
                    // An ID match requires a non-empty ID on comp, so two components with empty
                    // IDs never match by ID.
                    if (baseComponent.ID == comp.ID && !string.IsNullOrEmpty(comp.ID))
                    {
                        baseComp = baseComponent;
                        break;
                    }
                    else if (comp.Name == baseComponent.Name && !string.IsNullOrEmpty(comp.Name))
                    {
                        // When comp has a part number, a name match also needs an equal part
                        // number; otherwise the first element with the same name is taken.
                        if (!string.IsNullOrEmpty(comp.PartNumber))
                        {
                            if (comp.PartNumber == baseComponent.PartNumber)
                            {
                                baseComp = baseComponent;
                                break;
                            }
                        }
                        else
                        {
                            baseComp = baseComponent;
                            break;
                        }
                    }
                }
            }

            return baseComp;
        }

        /// <summary>
        /// Works in the opposite direction to GetNotesFromExistingRev: it pushes notes from newly
        /// converted components into matching instances of an existing revision. ToUDT calls it
        /// when it keeps that revision and returns early.
        /// </summary>
        public void SetNotesToRev(clsBaseComponent[] comps, cwUDTDEF.clsRevision rev)
        {
            clsBaseComponent existingComp = null;
            clsInstance existingInst = null;

            if (comps != null)
            {
                foreach (var comp in comps)
                {
                    existingComp = FindComponentInRev(comp, rev);

                    if (existingComp != null && comp.Instances != null)
                    {
                        foreach (var newInst in comp.Instances)
                        {
                            existingInst = FindInstance(newInst, existingComp.Instances);

                            if (existingInst != null)
                            {
                                // A note is written only when the new value is non-empty, so empty
                                // incoming notes never clear notes already stored in the revision.
                                if (!string.IsNullOrEmpty(newInst.EDMDChangeNote)) existingInst.EDMDChangeNote = newInst.EDMDChangeNote;
                                if (!string.IsNullOrEmpty(newInst.EDMDResponseNote)) existingInst.EDMDResponseNote = newInst.EDMDResponseNote;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Pulls change notes from the matching component of existingRev into newComp's instances.
        /// Unlike SetNotesToRev, it overwrites even when the stored note is null or empty, and it
        /// does not touch response notes.
        /// </summary>
        public void GetNotesFromExistingRev(clsBaseComponent newComp, cwUDTDEF.clsRevision existingRev)
        {
            clsBaseComponent existingComp = null;
            clsInstance existingInst = null;

            if (newComp == null || existingRev == null)
                return;

            existingComp = FindComponentInRev(newComp, existingRev);

            if (existingComp != null)
            {
                // A board is not matched per instance: only the first instance's change note is
                // copied, and the method returns before the instance loop.
                if (existingComp.Type == clsBaseComponent.ComponentType.BOARD)
                {
                    if (newComp.Instances != null)
                    {
                        newComp.Instances[0].EDMDChangeNote = existingComp.Instances[0].EDMDChangeNote;
                    }
                    return;
                }

                if (newComp.Instances != null)
                {
                    foreach (var inst in newComp.Instances)
                    {
                        existingInst = FindInstance(inst, existingComp.Instances);
                        if (existingInst != null)
                        {
                            inst.EDMDChangeNote = existingInst.EDMDChangeNote;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Maps the schema version of this body to the source format stored on a new revision
        /// collection; any unlisted version falls back to EDMD_V2.
        /// </summary>
        private clsECADRevisions.eSourceFormat GetSourceFormat()
        {
            switch (this.version)
            {
                case Namespaces.EDMDSchemaVersion.v12: // 1
                    return clsECADRevisions.eSourceFormat.EDMD_V1;
                case Namespaces.EDMDSchemaVersion.v20: // 2
                    return clsECADRevisions.eSourceFormat.EDMD_V2;
                case Namespaces.EDMDSchemaVersion.v30: // 3
                    return clsECADRevisions.eSourceFormat.EDMD_V3;
                default: // should never be the case
                    return clsECADRevisions.eSourceFormat.EDMD_V2;
            }
        }

        /// <summary>
        /// Reads the file as text line by line and reports whether any non-empty line contains
        /// className, with case-sensitive ordinal matching. It stops at the first hit and returns
        /// false when the file does not exist.
        /// </summary>
        private bool CheckForAltiumFile(string FilenameIn, string className)
        {
            if (!File.Exists(FilenameIn))
                return false;

            StreamReader reader = new StreamReader(FilenameIn);

            string line = "";
            bool result = false;

            while (!reader.EndOfStream)
            {
                line = reader.ReadLine();
                if (line != "")
                {
                    if (line.Contains(className))
                    {
                        result = true;
                        break;
                    }
                }
            }

            reader.Close();
            reader.Dispose();

            return result;
        }
        /// <summary>
        /// Same scan as the method above, but the match ignores case under the invariant culture,
        /// so "expedition" or "EXPEDITION" would also count.
        /// </summary>
        private bool CheckForMentorFile(string FilenameIn, string systemName)
        {
            if (!File.Exists(FilenameIn))
                return false;

            StreamReader reader = new StreamReader(FilenameIn);

            string line = "";
            bool result = false;

            while (!reader.EndOfStream)
            {
                line = reader.ReadLine();
                if (line != "")
                {
                    if (line.IndexOf(systemName, StringComparison.InvariantCultureIgnoreCase) != -1)
                    {
                        result = true;
                        break;
                    }
                }
            }

            reader.Close();
            reader.Dispose();

            return result;
        }
        
        /// <summary>
        /// Converts the body into a revision inside revs, creating revs when it is null, and
        /// returns the collection. The ref revs lets the caller see a collection created here.
        /// Conversion errors accumulate in importErrs through the ToUDT* converters.
        /// </summary>
        public clsECADRevisions ToUDT(string fileName, EDMDChanges changes, ref clsECADRevisions revs, EDMDMain.EDMDBoardInfo boardInfo, ref cwUDTDEF.clsImportError[] importErrs)
        {
            // ToUDTBoard fills this through its ref parameter, and ToUDTLayers receives the value
            // later.
            double dLayerCount = 0.0;
            DateTime myDate = DateTime.MinValue;
            bool isDateDefined = false;

            // Stored in the field before anything else, so the accept or reject step near the end
            // tests the change set passed to this call.
            mChanges = changes;
            
            SetItemInstanceParents();

            // update the clsECADRevisions object
            cwUDTDEF.clsRevision rev = null;
            cwUDTDEF.clsRevision existingRev2 = null;
            // Computed once and used both to find an earlier revision and to tag the revision
            // being written.
            string[] TransactionIDs = GetTransactionIds(changes);

            // Every converter runs before the branching below, so even the early-return path has
            // the new keepouts, parts and holes to take notes from.
            clsBoard board = ToUDTBoard(boardInfo, revs, ref importErrs, ref dLayerCount);
            clsKeepout[] keepouts = ToUDTKeepout(boardInfo, revs, ref importErrs);
            // Both scans read the whole input file as text and serve only as flags for the part
            // conversion, which is also told explicitly to use metric lengths and degrees.
            bool isAltium = CheckForAltiumFile(fileName, "PADSVX");
            bool isMentor = CheckForMentorFile(fileName, "Expedition");
            clsComponent[] comps = ToUDTParts(boardInfo, EDMDBase.UnitsEnum.Metric, EDMDBase.AngularUnitsEnum.Degs, revs, ref importErrs, isAltium, isMentor);
            clsNote[] notes = ToUDTNotes();

            if (board != null)
            {
                // With no existing collection, a full data set is assumed. The collection is
                // created, given tenth-mil units and the source format, and the first revision it
                // holds receives the change metadata. The date comes from the file's last write
                // time.
                if (revs == null)
                {
                    // full data set
                    revs = new clsECADRevisions();
                    revs.ECADFilePath = board.Name;
                    revs.ECADLibraryFilePath = "";
                    revs.objECAD.CreationDate = DateTime.Now.ToShortDateString();
                    revs.SourceFormat = GetSourceFormat();
                    revs.BoardName = board.Name;
                    revs.FileType = "BOARD_FILE";
                    revs.SourceAppVendor = "EDMD";
                    revs.Units = clsECADRevisions.IDFUnits.UNITS_TENTH_MIL;
                    rev = revs.Revisions[0];

                    rev.EDMDChangedBy = GetCreator();
                    rev.EDMDChangedDate = new FileInfo(fileName).LastWriteTime;
                    rev.EDMDChangeSystem = parent.Header.CreatorSystem;
                    if (rev.EDMDChangeSystem == "SOLIDWORKS") rev.Owner = clsRevision.RevisionOwner.MCAD;
                    rev.EDMDChangeFile = Path.GetFileName(fileName);
                }
                else
                {
                    // The earlier revision is looked up by the board version id first, then by
                    // transaction id. A revision found by transaction that is already ACCEPTED is
                    // dropped, so a new revision gets added instead.
                    existingRev2 = revs.GetRevisionById(boardInfo.GetVersionAsLong(), false);

                    if (existingRev2 == null)
                    {
                        if (TransactionIDs != null)
                        {
                            existingRev2 = revs.GetRevisionByTransactionId(TransactionIDs);

                            if (existingRev2 != null)
                            {
                                if (existingRev2.GetRevisionStatus(false) == clsRevision.RevisionStatus.ACCEPTED)
                                {
                                    existingRev2 = null;
                                }
                            }
                        }
                    }

                    // Three outcomes follow. With no earlier revision, a new one is added. If
                    // revStatus is already set, the earlier revision is replaced in place by a
                    // fresh one that keeps its id, timestamp and layers. Otherwise only the
                    // earlier revision's metadata and notes are refreshed and the method returns.
                    if (existingRev2 == null)
                    {
                        rev = revs.AddRevision();
                    }
                    else if (revStatus != clsRevision.RevisionStatus.UNINITIALIZED)
                    {
                        rev = new clsRevision();
                        rev.RevisionID = existingRev2.RevisionID;
                        rev.Timestamp = existingRev2.Timestamp;
                        rev.objECAD.Layers = existingRev2.objECAD.Layers;
                        rev.objECAD.nLayers = existingRev2.objECAD.nLayers;
                        rev.ECADFilePath = fileName;
                        // the following hack seems necessary since there is no set method for revisions
                        revs.Revisions[revs.GetRevisionPosition(existingRev2)] = rev;
                    }
                    else
                    {
                        // EDMDChangedDate etc not updated so update here.
                        if (board.Instances == null)
                        {
                            board.Instances = existingRev2.objECAD.Boards[0].Instances;
                        }

                        existingRev2.EDMDChangedBy = GetCreator();
                        // The timestamp comes from the change set when it has one, else from the
                        // file's last write time. If neither is available, the stored change date
                        // is left as it was.
                        if (changes != null) isDateDefined = changes.GetTimeStamp(out myDate);
                        if (!isDateDefined)
                        {
                            // try to get it from the file.
                            if (File.Exists(fileName))
                            {
                                myDate = new FileInfo(fileName).LastWriteTime;
                                isDateDefined = true;
                            }
                        }
                        if (isDateDefined) existingRev2.EDMDChangedDate = myDate;
                        existingRev2.EDMDChangeSystem = this.parent.Header.CreatorSystem;
                        existingRev2.EDMDChangeFile = Path.GetFileName(fileName);

                        // Set all note data items to rev.
                        clsBaseComponent[] comp = null;
                        // Notes are pushed in this order: keepouts, parts, non-plated holes,
                        // plated holes. The new board itself is not attached to any revision on
                        // this path.
                        comp = keepouts;
                        SetNotesToRev(comp, existingRev2);
                        comp = comps;
                        SetNotesToRev(comp, existingRev2);
                        comp = board.NonPlatedHoles;
                        SetNotesToRev(comp, existingRev2);
                        comp = board.PlatedHoles;
                        SetNotesToRev(comp, existingRev2);

                        return revs; // no relevant changes
                    }
                }

                // Without a change set, none of the change or response metadata below is written.
                if (changes != null)
                {
                    isDateDefined = changes.GetTimeStamp(out myDate);
                    if (!isDateDefined)
                    {
                        // try to get it from the file.
                        if (File.Exists(fileName))
                        {
                            myDate = new FileInfo(fileName).LastWriteTime;
                            isDateDefined = true;
                        }
                    }

                    // In the replacement case, the change metadata carries over from the earlier
                    // revision and this file is recorded as the response to it.
                    if (existingRev2 != null)
                    {
                        rev.EDMDChangedBy = existingRev2.EDMDChangedBy;
                        rev.EDMDChangedDate = existingRev2.EDMDChangedDate;
                        rev.EDMDChangeSystem = existingRev2.EDMDChangeSystem;
                        rev.EDMDChangeFile = existingRev2.EDMDChangeFile;

                        rev.EDMDResponseBy = GetCreator();
                        if (isDateDefined) rev.EDMDResponseDate = myDate;
                        rev.EDMDResponseSystem = this.parent.Header.CreatorSystem;
                        rev.EDMDResponseFile = Path.GetFileName(fileName);

                        if (board.Instances == null)
                        {
                            board.Instances = existingRev2.objECAD.Boards[0].Instances;
                        }
                    }
                    else
                    {
                        // For a brand-new revision, the same creator, date, system and file go
                        // either to the response fields or to the change fields, depending on
                        // IsResponse().
                        if (IsResponse())
                        {
                            rev.EDMDResponseBy = GetCreator();
                            if (isDateDefined) rev.EDMDResponseDate = myDate;
                            rev.EDMDResponseSystem = this.parent.Header.CreatorSystem;
                            rev.EDMDResponseFile = Path.GetFileName(fileName);
                        }
                        else
                        {
                            rev.EDMDChangedBy = GetCreator();
                            if (isDateDefined) rev.EDMDChangedDate = myDate;
                            rev.EDMDChangeSystem = this.parent.Header.CreatorSystem;
                            rev.EDMDChangeFile = Path.GetFileName(fileName);
                        }
                    }
                }

                // The board is attached before the keepouts, parts and notes are added to it
                // below. Owner comes from the system id first and may be replaced by the first
                // change's Actor a few lines down.
                rev.ECADFilePath = fileName;
                rev.objECAD.AddExistingBoard(ref board);
                rev.RevisionID = boardInfo.GetVersionAsLong();
                rev.Owner = GetUDTOwner(this.System.id);
                // Transaction ids are written only when the revision has none yet, so ids already
                // stored on it are kept.
                if (rev.TransactionIDS == null) rev.TransactionIDS = TransactionIDs;

                // UDT changes
                if (changes != null)
                {
                    rev.EDMDChangeObject = changes; // now referencing changes object that comes in with batch.
                    // Only the first abstract change decides the owner. For example, an Actor
                    // containing "mcad" in any case gives MCAD, through GetUDTOwner's
                    // upper-casing.
                    if (changes.AbstractChanges != null && !string.IsNullOrEmpty(changes.AbstractChanges[0].Actor))
                    {
                        rev.Owner = GetUDTOwner(changes.AbstractChanges[0].Actor);
                    }
                }

                // add the items to the revision :
                if (keepouts != null)
                {
                    // Each non-null entry is passed by ref to the board's add method; null slots
                    // from the converters are skipped.
                    for (int p = 0; p < keepouts.Length; p++)
                    {
                        if (keepouts[p] != null)
                        {
                            board.AddExistingKeepout(ref keepouts[p]);
                        }
                    }
                }
                if (comps != null)
                {
                    for (int p = 0; p < comps.Length; p++)
                    {
                        if (comps[p] != null)
                        {
                            board.AddExistingComponent(ref comps[p]);
                        }
                    }
                }
                if (notes != null)
                {
                    for (int p = 0; p < notes.Length; p++)
                    {
                        if (notes[p] != null)
                        {
                            board.AddExistingNote(ref notes[p]);
                        }
                    }
                }
            }
            // rev stays null only when the board conversion returned null, and then revs comes
            // back unchanged, null included if it arrived null.
            if (rev == null)
            {
                return revs;
            }
            // For the creator system named here, the integer part of PostProcessorVersion replaces
            // the default: "27.3" becomes "27" and then 27.0. If TryParse fails, it sets
            // exportVersion to 0, not 26.
            double exportVersion = 26.0; // so that we don't break older level S versions prior to interconnect update supporting IDX_LAYER_STACKUP_INDEX_NUM
            if ("SOLIDWORKS" == this.parent.Header.CreatorSystem)
            {
                string pv = this.parent.Header.PostProcessorVersion;
                int dotPos = pv.IndexOf(".");
                if (dotPos >= 0) pv = pv.Substring(0, dotPos);

                double.TryParse(pv, out exportVersion);
            }
            // Layers and vias are converted into the revision's ECAD object after the board has
            // been attached, using the layer count found by the board conversion.
            ToUDTLayers(rev.objECAD, dLayerCount, fileName, exportVersion);
            ToUDTVias(rev.objECAD, fileName, exportVersion);

            // When no earlier revision was found, existingRev2 is null and this call returns at
            // once.
            GetNotesFromExistingRev(rev, existingRev2);

            // For an MCAD-owned revision, the status field is overwritten from hasRejections; for
            // ECAD ownership, whatever revStatus already held is applied. The field keeps the new
            // value for later calls on this object.
            if (rev.Owner == clsRevision.RevisionOwner.MCAD)
            {
                if (hasRejections)
                {
                    revStatus = clsRevision.RevisionStatus.REJECTED;
                }
                else
                {
                    revStatus = clsRevision.RevisionStatus.ACCEPTED;
                }
            }

            rev.SetRevisionStatus(revStatus, false, false);

            // if we have statuses AND are from ECAD we should accept or reject
            if (mChanges != null)
            {
                if (rev.GetRevisionStatus(false) != clsRevision.RevisionStatus.UNINITIALIZED)
                {
                    revs.AcceptRejectRevision(revs.GetRevisionPosition(rev),
                        (revStatus == clsRevision.RevisionStatus.ACCEPTED), // rev accepted if mainStatus==accepted
                        false, // revisionIsECAD
                        false, // rejectedByMCAD
                        true, // reflectChangeAPI
                        false, // isRestoreRejectionAction
                        false, // isNeedsResponseAction
                        ""); // layerpath
                }
                else if (rev.Owner == clsRevision.RevisionOwner.MCAD)
                {
                    revs.AcceptRejectRevision(revs.GetRevisionPosition(rev),
                        true, // rev accepted
                        true, // revisionIsECAD
                        false, // rejectedByMCAD
                        false, // reflectChangeAPI
                        false, // isRestoreRejectionAction
                        false, // isNeedsResponseAction
                        ""); // layerpath
                }
            }

            // Each native path is filled only while it is still ""; GetFileLocation also yields ""
            // when no external source on that side exists.
            if (revs.MCADNativeFilePath == "")
            {
                // I know nativeFile does not really exist for mechanical but I need it to determine initiator and nothing more
                revs.MCADNativeFilePath = GetFileLocation(true);
            }

            if (revs.ECADNativeFilePath == "")
            {
                revs.ECADNativeFilePath = GetFileLocation(false);
            }

            // A revision counts as synchronised once it has a status or is owned by MCAD.
            if (rev.GetRevisionStatus(false) != clsRevision.RevisionStatus.UNINITIALIZED || rev.Owner == clsRevision.RevisionOwner.MCAD)
            {
                rev.synchronised = true;
            }
            return revs;
        }

        /// <summary>
        /// Copies only the system, unit length, schema version and composite-curve setting from
        /// template. All other members keep their initializer values, and the lazy caches refill
        /// from this object's own children.
        /// </summary>
        public EDMDDataSetBody(EDMDDataSetBody template)
        {
            this.System = template.System;
            this.UnitLength = template.UnitLength;
            this.version = template.version;
            this.useCompositeCurves = template.useCompositeCurves;
        }

        /// <summary>
        /// Leaves every member at its initializer value; mUnits starts as Metric and hasResponses
        /// as -1.
        /// </summary>
        public EDMDDataSetBody()
        {
        }
    }
}
