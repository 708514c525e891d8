/*
 * Converts between the board model (clsUDTDEF, clsLayer, clsRevision) and the EDMD data set body.
 * FromUDT builds a body from a revision, setting its units, system list, revision status and
 * previous changes, and then hands the board to FromUDTBoard. FromUDTLayers turns the layer stack
 * into strata. AddObjectFromCompositeCurve_New sorts one curve into a pad, trace or filled area on
 * the first board. Accessors such as Items() and Stratums() scan the body once for objects of one
 * type and cache them in member fields. The note helpers match components and instances between
 * two revisions so that change and response notes carry across.
 */
using cwOPTDEF;
using cwUDTDEF;
using System;
using System.IO;
using System.Security.Cryptography;
using System.Windows.Forms;
using System.Xml.Serialization;

namespace EDMD3X
{
    public partial class EDMDDataSetBody : EDMDBase
    {
        /// <summary>
        /// Routes one composite curve to a board object by checking, in order, the layer, a CUTOUT
        /// tag, pad tag or pads layer, trace tag or trace layer with width, and filled-area tag or
        /// no width. Because the pad test comes first, a curve on a pads layer becomes a pad even
        /// when it has a line width. The else branch returns null only when hasLineWidth is true
        /// and no tag or layer test matched.
        /// </summary>
        public cwUDTDEF.clsBaseComponent AddObjectFromCompositeCurve_New(clsUDTDEF udtObj, EDMDCompositeCurve curve, clsLayer layer, ref bool clearBoardGeometry, clsBaseComponent prevObj, EDMDStratum stratum, ref double centreX, ref double centreY, bool hasLineWidth)
        {
            string curveType = "";
            string geometry = "";
            if (curve.Curve != null)
            {
                // Only the first entry of curve.Curve is read as the type tag. With a null list
                // the tag stays empty, so only the stratum tests and hasLineWidth choose the
                // branch.
                curveType = curve.Curve[0];
            }

            // A missing or dielectric layer maps the curve to the board itself rather than to a
            // feature on a layer.
            if (layer == null || layer.type == clsLayer.layerType.Dielectric)
            {
                // clearBoardGeometry is passed by ref, so resetting it here means only the first
                // such curve in a run wipes the board's extrusions. Later curves add to the board
                // instead of clearing it again.
                if (clearBoardGeometry == true)
                {
                    udtObj.Boards[0].Shape.Extrusions = null;
                    udtObj.Boards[0].Shape.nExtrusions = 0;
                    clearBoardGeometry = false;
                }
                return udtObj.Boards[0];
            }
            //The board/pcb outer edge extrusion
            if (curveType.ToUpper().Contains("CUTOUT"))
            {
                //The interface datafile generator need to pass the boundary information with "CUTOUT" string.
                return prevObj;//Not supported yet
            }
            else if (curveType.ToUpper().StartsWith("PAD") || stratum.IsPadsLayer())
            {
                //Each and every PADS made are added in PADS to UDT structure.
                clsPad p = null;
                // GetPointsFromCurve also returns the geometry string through its out parameter,
                // and both are passed to GetObjectFromPoints. When that call yields no pad, a
                // fresh pad is added to the first board.
                EDMDCartesianPoint[] ps = GetPointsFromCurve(curve, out geometry);
                p = (clsPad)GetObjectFromPoints(clsBaseComponent.ComponentType.PAD, udtObj, ps, geometry);
                if (p == null)
                {
                    p = udtObj.Boards[0].AddPad();
                }
                // The pad's name comes from the stratum's shape element description when there is
                // one, and falls back to the curve tag only when that leaves it null or empty.
                if (stratum.ShapeElementObj != null)
                {
                    p.Name = stratum.ShapeElementObj.Description;
                }
                if (String.IsNullOrEmpty(p.Name))
                {
                    p.Name = curveType;
                }
                if( p.Name != "" && p.Name.Contains("PIN_NUMBER") )
                {
                    // The start index skips the 10 characters of "PIN_NUMBER" plus one separator,
                    // and then all quote characters are removed. For example, a name of
                    // PIN_NUMBER="U1.3" gives the index 0, the substring "U1.3" with its quotes,
                    // and then U1.3.
                    p.AssPinID = p.Name.Substring(p.Name.IndexOf("PIN_NUMBER") + 11).Replace("\"", "");
                    // The part before the last dot is the instance name, so "U1.3" looks up "U1".
                    // If the pin ID has no dot, no instance is looked up.
                    int dotIdx = p.AssPinID.LastIndexOf(".");
                    EDMDItemInstance inst = (dotIdx < 0) ? null : GetItemInstanceByName(p.AssPinID.Substring(0, dotIdx), Items());
                    if (inst != null)
                    {
                        // A matched instance supplies the pad's rotation in degrees. The ref
                        // centre values are then replaced by the instance position, converted from
                        // this body's mUnits to metric.
                        p.Shape.Rotation = inst.GetRotation(AngularUnitsEnum.Degs);
                        //Override whatever the UDT object generator generated.
                        centreX = inst.GetX(mUnits, UnitsEnum.Metric);
                        centreY = inst.GetY(mUnits, UnitsEnum.Metric);
                    }
                }
                // The pad is registered with the layer passed in. OnTop is false only for layer
                // number 0 and true for every other layer number.
                layer.AddExistingPad(p);
                p.OnTop = (layer.number == 0) ? false : true;
                return p;
            }
            else if (curveType.ToUpper().StartsWith("TRACE") || stratum.IsTraceLayer() & hasLineWidth)
            {
                clsTrace t = null;
                // Unlike pads, no existing trace is looked up: each matching curve adds a new
                // trace to the first board.
                t = udtObj.Boards[0].AddTrace();
                if (stratum.ShapeElementObj != null)
                {
                    t.Name = stratum.ShapeElementObj.Description;
                }
                if (String.IsNullOrEmpty(t.Name))
                {
                    t.Name = curveType;
                }
                t.OnTop = (layer.number == 0) ? false : true;
                layer.AddExistingTrace(t);
                return t;
            }
            else if (curveType.ToUpper().StartsWith("FILLEDAREA") || !hasLineWidth)
            {
                clsFilledArea f = null;
                f = udtObj.Boards[0].AddFilledArea();
                f.Name = curveType;
                f.OnTop = (layer.number == 0) ? false : true;
                layer.AddExistingFilledArea(f);
                return f;
            }
            else
            {
                //Ignore until such time we need to support these.
                return null;
            }
        }

        /// <summary>
        /// Builds the layer thicknesses as a running sum. thickness1 is the bottom of layer i and
        /// thickness2 is its top, both converted from metric into units. With heights 0.035 and 1.6
        /// mm and metric output, layer 0 spans 0 to 0.035 and layer 1 spans 0.035 to 1.635.
        /// </summary>
        public EDMDStratum[] FromUDTLayers(clsLayer[] udtLayers, UnitsEnum units, bool baseLine, Namespaces.EDMDSchemaVersion version)
        {
            double thickness1 = 0;
            double thickness2 = 0;
            int nLayers = 0;

            if (udtLayers != null)
            {
                // nLayers holds the last index, not the count, and it is what the stratum
                // factories receive. Layers that are neither dielectric nor conductor still add
                // their height to the stack but produce no stratum.
                nLayers = udtLayers.Length - 1;
                for (int i = 0; i <= nLayers; i++)
                {
                    thickness1 = thickness2;
                    thickness2 += EDMDBase.ConvertUnits(udtLayers[i].height, UnitsEnum.Metric, units);
                    if (udtLayers[i].type == clsLayer.layerType.Dielectric)
                    {
                        AddStratum(EDMDStratum.CreateDielectricStratum("LAYER_" + i.ToString(), i, nLayers,
                            thickness1, thickness2, units, udtLayers[i].name));
                    }
                    else if (udtLayers[i].type == clsLayer.layerType.Conductor)
                    {
                        AddStratum(EDMDStratum.CreateConductiveStratum("LAYER_" + i.ToString(), i, nLayers,
                            thickness1, thickness2, units, udtLayers[i].name));
                    }
                }
            }
            // The result comes from the cached Stratums() accessor rather than a list built in
            // this loop, and it is null when udtLayers is null and no strata already exist.
            return Stratums();
        }

        /// <summary>
        /// Static factory whose ref arguments boardId and changes are handed on to FromUDTBoard, so
        /// callers read their results after it returns. The System array holds COMMON and
        /// MCADSYSTEM entries, plus an ECADSYSTEM entry in the third slot when this is not a
        /// baseline.
        /// </summary>
        public static EDMDDataSetBody FromUDT(string boardName, clsRevision objRev, UnitsEnum units, AngularUnitsEnum angUnits, bool baseLine,
            Namespaces.EDMDSchemaVersion version, string scope, ref string boardId, ref EDMDChanges changes, string msgType = "")
        {
            EDMDDataSetBody dsb = new EDMDDataSetBody();
            dsb.version = version;
            dsb.SetUnits(units);
            // Array.Resize on a null reference allocates a new array whose slots are all null.
            // Slots 0 and 1 are filled just below.
            dsb.System = null;
            if (baseLine)
            {
                Array.Resize(ref dsb.System, 2);
            }
            else
            {
                Array.Resize(ref dsb.System, 3);
            }
            // A person record carrying the Windows user name is attached only when the global
            // option for the new project format is on.
            if (clsOptions.Instance.UseNewIDX3Project)
            {
                dsb.Person = new EDMDPerson();
                dsb.Person.id = Environment.UserName;
            }
            dsb.System[0] = new EDMDSystem("COMMON", "");
            dsb.System[1] = new EDMDSystem("MCADSYSTEM", "SOLIDWORKS");
            if (!baseLine)
            {
                // The ECAD system is detected from the revision's change system name, either by
                // exact name or by a case-insensitive substring. A detected name is stored in the
                // static ECADSystemName, and later calls whose revision names neither system reuse
                // it. If no branch matches, the third slot is left null.
                if (objRev.EDMDChangeSystem == "CADENCE_ALLEGRO" || objRev.EDMDChangeSystem.ToLower().Contains("allegro"))
                {
                    dsb.System[2] = new EDMDSystem("ECADSYSTEM", "ALG");
                    ECADSystemName = "ALG";
                }
                else if (objRev.EDMDChangeSystem == "Expedition" || objRev.EDMDChangeSystem.ToLower().Contains("expedition"))
                {
                    dsb.System[2] = new EDMDSystem("ECADSYSTEM", "EXPEDITION");
                    ECADSystemName = "EXPEDITION";
                }
                else if (ECADSystemName == "ALG")
                {
                    dsb.System[2] = new EDMDSystem("ECADSYSTEM", "ALG");
                }
                else if (ECADSystemName == "Expedition")
                {
                    dsb.System[2] = new EDMDSystem("ECADSYSTEM", "EXPEDITION");
                }
            }
            // GetRevisionStatus is called with false here.
            dsb.revStatus = objRev.GetRevisionStatus(false);
            if (objRev.EDMDChangeObject != null)
            {
                // A previous change object stored on the revision is kept as an EDMDChanges, and
                // this cast assumes that is its type.
                dsb.mPreviousChanges = (EDMDChanges)objRev.EDMDChangeObject;
            }
            // Errors from FromUDTBoard are shown in a message box and not rethrown. The caller
            // still receives the body, filled up to the point of failure.
            try
            {
                dsb.FromUDTBoard(boardName, objRev, units, angUnits, baseLine, version, scope, ref boardId, ref changes, msgType);
            }
            catch (Exception ex)
            {
                MessageBox.Show("FromUDT error: " + ex.ToString());
            }
            if (changes != null)
            {
                // The actor is set on changes only if FromUDTBoard or the caller left a change
                // object in the ref argument.
                changes.SetActor(objRev.Owner);
            }
            return dsb;
        }

        public void SetUnits(UnitsEnum units)
        {
            // mUnits is the unit system used for later conversions, such as pad centres and note
            // positions.
            mUnits = units;
        }
        /// <summary>
        /// Lazy accessor pattern shared by the methods below: on first use the body is scanned for
        /// objects of one array type, and the result is copied into a cached field. When the scan
        /// finds nothing, the field stays null, so the next call scans again. Once filled, the
        /// cache is returned as is, even if the body changes later.
        /// </summary>
        public EDMDItem[] Items()
        {
            if (mItems == null)
            {
                Object[] arr = EDMD.Common.GetObjectsOfType(new EDMDItem[1].GetType(), this);
                if (arr != null && arr.Length > 0)
                {
                    Array.Resize(ref mItems, arr.Length);
                    Array.Copy(arr, mItems, arr.Length);
                }
            }
            return mItems;
        }
        public EDMDExternalSource[] ExternalSources()
        {
            if (mExtSources == null)
            {
                // External sources are read the same way. SetFileLocation and GetFileLocation rely
                // on this cached list.
                Object[] arr = EDMD.Common.GetObjectsOfType(new EDMDExternalSource[1].GetType(), this);
                if (arr != null && arr.Length > 0)
                {
                    Array.Resize(ref mExtSources, arr.Length);
                    Array.Copy(arr, mExtSources, arr.Length);
                }
            }
            return mExtSources;
        }
        public EDMDStratum[] Stratums()
        {
            if (mStratums == null)
            {
                Object[] arr = EDMD.Common.GetObjectsOfType(new EDMDStratum[1].GetType(), this);
                if (arr != null && arr.Length > 0)
                {
                    Array.Resize(ref mStratums, arr.Length);
                    Array.Copy(arr, mStratums, arr.Length);
                }
            }
            return mStratums;
        }
        public EDMDShapeElement[] ShapeElements()
        {
            if (mShapes == null)
            {
                Object[] arr = EDMD.Common.GetObjectsOfType(new EDMDShapeElement[1].GetType(), this);
                if (arr != null && arr.Length > 0)
                {
                    Array.Resize(ref mShapes, arr.Length);
                    Array.Copy(arr, mShapes, arr.Length);
                }
            }
            return mShapes;
        }
        public EDMDCurveSet2d[] CurveSet2ds()
        {
            if (mCurveSets == null)
            {
                // Curve sets are gathered from three types into one cache. The base type is copied
                // first, and EDMDCurveSet2d4 and EDMDCurveSet2d6 objects are then appended one by
                // one through EDMD.Common.AddItem.
                Object[] arr = EDMD.Common.GetObjectsOfType(new EDMDCurveSet2d[1].GetType(), this);
                if (arr != null && arr.Length > 0)
                {
                    Array.Resize(ref mCurveSets, arr.Length);
                    Array.Copy(arr, mCurveSets, arr.Length);
                }
                arr = EDMD.Common.GetObjectsOfType(new EDMDCurveSet2d4[1].GetType(), this);
                if (arr != null)
                {
                    foreach (EDMDCurveSet2d4 cs in arr)
                    {
                        EDMD.Common.AddItem(ref mCurveSets, cs, "", false);
                    }
                }
                arr = EDMD.Common.GetObjectsOfType(new EDMDCurveSet2d6[1].GetType(), this);
                if (arr != null)
                {
                    foreach (EDMDCurveSet2d6 cs in arr)
                    {
                        EDMD.Common.AddItem(ref mCurveSets, cs, "", false);
                    }
                }
            }
            return mCurveSets;
        }
        public EDMDCartesianPoint[] CartesianPoints()
        {
            if (mPoints == null)
            {
                // Cartesian points are also what ToUDTNotes passes to each text when converting it
                // to a note.
                Object[] arr = EDMD.Common.GetObjectsOfType(new EDMDCartesianPoint[1].GetType(), this);
                if (arr != null && arr.Length > 0)
                {
                    Array.Resize(ref mPoints, arr.Length);
                    Array.Copy(arr, mPoints, arr.Length);
                }
            }
            return mPoints;
        }
        public EDMDPolyLine[] PolyLines()
        {
            if (mPolyLines == null)
            {
                Object[] arr = EDMD.Common.GetObjectsOfType(new EDMDPolyLine[1].GetType(), this);
                if (arr != null && arr.Length > 0)
                {
                    Array.Resize(ref mPolyLines, arr.Length);
                    Array.Copy(arr, mPolyLines, arr.Length);
                }
            }
            return mPolyLines;
        }
        public EDMDCompositeCurve[] CompositeCurves()
        {
            if (mCurves == null)
            {
                Object[] arr = EDMD.Common.GetObjectsOfType(new EDMDCompositeCurve[1].GetType(), this);
                if (arr != null && arr.Length > 0)
                {
                    Array.Resize(ref mCurves, arr.Length);
                    Array.Copy(arr, mCurves, arr.Length);
                }
            }
            return mCurves;
        }
        public EDMDKeepIn[] KeepIns()
        {
            if (mKeepIns == null)
            {
                Object[] arr = EDMD.Common.GetObjectsOfType(new EDMDKeepIn[1].GetType(), this);
                if (arr != null && arr.Length > 0)
                {
                    Array.Resize(ref mKeepIns, arr.Length);
                    Array.Copy(arr, mKeepIns, arr.Length);
                }
            }
            return mKeepIns;
        }
        public EDMDKeepOut[] KeepOuts()
        {
            if (mKeepOuts == null)
            {
                Object[] arr = EDMD.Common.GetObjectsOfType(new EDMDKeepOut[1].GetType(), this);
                if (arr != null && arr.Length > 0)
                {
                    Array.Resize(ref mKeepOuts, arr.Length);
                    Array.Copy(arr, mKeepOuts, arr.Length);
                }
            }
            return mKeepOuts;
        }
        /// <summary>
        /// Unlike the other accessors, this one rescans on every call. If a scan finds nothing, it
        /// returns whatever the previous successful scan left in mRoomKeepOuts.
        /// </summary>
        public EDMDFunctionalItemShape[] RoomKeepouts()
        {
            Object[] arr = EDMD.Common.GetObjectsOfType(new EDMDFunctionalItemShape[1].GetType(), this);
            if (arr != null && arr.Length > 0)
            {
                Array.Resize(ref mRoomKeepOuts, arr.Length);
                Array.Copy(arr, mRoomKeepOuts, arr.Length);
            }
            return mRoomKeepOuts;
        }
        public EDMDInterStratumFeature[] InterStratumFeatures()
        {
            if (mIntStratumFeats == null)
            {
                Object[] arr = EDMD.Common.GetObjectsOfType(new EDMDInterStratumFeature[1].GetType(), this);
                if (arr != null && arr.Length > 0)
                {
                    Array.Resize(ref mIntStratumFeats, arr.Length);
                    Array.Copy(arr, mIntStratumFeats, arr.Length);
                }
            }
            return mIntStratumFeats;
        }
        public EDMDAssemblyComponent[] AssemblyComponents()
        {
            if (mAssyComponents == null)
            {
                Object[] arr = EDMD.Common.GetObjectsOfType(new EDMDAssemblyComponent[1].GetType(), this);
                if (arr != null && arr.Length > 0)
                {
                    Array.Resize(ref mAssyComponents, arr.Length);
                    Array.Copy(arr, mAssyComponents, arr.Length);
                }
            }
            return mAssyComponents;
        }
        public EDMDCircleCenter[] CircleCentres()
        {
            if (mCircleCentres == null)
            {
                Object[] arr = EDMD.Common.GetObjectsOfType(new EDMDCircleCenter[1].GetType(), this);
                if (arr != null && arr.Length > 0)
                {
                    Array.Resize(ref mCircleCentres, arr.Length);
                    Array.Copy(arr, mCircleCentres, arr.Length);
                }
            }
            return mCircleCentres;
        }
        public string GetScopeString(bool isMCAD)
        {
            // Maps the MCAD or ECAD side to the scope string written onto external sources.
            return isMCAD ? "MCADSYSTEM" : "ECADSYSTEM";
        }

        /// <summary>
        /// Resolves an owner string to an owner enum. A null or empty owner gives ECAD. An owner
        /// matching a System id (ignoring case) is decided by that system's GlobalName: SOLIDWORKS
        /// gives MCAD, an empty name gives UNDEFINED, and anything else gives ECAD.
        /// </summary>
        public clsInstance.InstanceOwner GetUDTOwner(string owner)
        {
            clsInstance.InstanceOwner retOwner = clsInstance.InstanceOwner.ECAD;
            if (owner != "" && owner != null)
            {
                if (this.System != null)
                {
                    for (int i = 0; i < this.System.Length; i++)
                    {
                        if (System[i].id.Equals(owner, StringComparison.InvariantCultureIgnoreCase))
                        {
                            if (System[i].GlobalName.Equals("SOLIDWORKS", StringComparison.InvariantCultureIgnoreCase))
                            {
                                return clsInstance.InstanceOwner.MCAD;
                            }
                            else if (System[i].GlobalName.Equals("", StringComparison.InvariantCultureIgnoreCase))
                            {
                                return clsInstance.InstanceOwner.UNDEFINED;
                            }
                            else
                                return clsInstance.InstanceOwner.ECAD;
                        }
                    }
                }
                // This fallback runs when no System id matches. The MCAD test comes first, so
                // "MCADSYSTEM" gives MCAD, a string containing both tags also gives MCAD, and a
                // string with neither gives UNDEFINED.
                if (owner.ToUpper().Contains("MCAD"))
                {
                    return clsInstance.InstanceOwner.MCAD;
                }
                else if (owner.ToUpper().Contains("ECAD"))
                {
                    return clsInstance.InstanceOwner.ECAD;
                }
                else
                    return clsInstance.InstanceOwner.UNDEFINED;
            }
            return retOwner;
        }

        public string UDTOwnerToString(clsInstance.InstanceOwner owner)
        {
            // Only ECAD maps to ECADSYSTEM. MCAD, UNDEFINED and any other value all map to
            // MCADSYSTEM.
            switch (owner)
            {
                case clsInstance.InstanceOwner.ECAD:
                    return "ECADSYSTEM";
                case clsInstance.InstanceOwner.MCAD:
                default:
                    return "MCADSYSTEM";
            }
        }

        /// <summary>
        /// Every external source on the requested side gets the new location, not just the first
        /// one. cnt counts them so that the fallback below runs only when none matched or no
        /// sources exist.
        /// </summary>
        public void SetFileLocation(string fileName, bool isMCAD)
        {
            int cnt = 0;
            if (ExternalSources() != null)
            {
                //Do we have the correct mcad/ecad definition
                foreach (EDMDExternalSource s in ExternalSources())
                {
                    if (s.IsMCAD() == isMCAD)
                    {
                        s.SetLocation(fileName, this.GetScopeString(isMCAD));
                        cnt++;
                    }
                }
            }
            if (cnt == 0)
            {   //Else we need to set this up or we won't know where to write the
                //desgin summary export
                EDMD.Common.AddItem(ref this.ExternalSource5,
                    EDMDExternalSource.GetDefault("DESIGNSUMMARY", "IDX_DESIGN_SUMMARY", fileName, mUnits, this.GetScopeString(isMCAD)), "DESIGNSUMMARY", true);
            }
        }

        /// <summary>
        /// Returns the path of the first external source on the requested side, or an empty string
        /// when there is none.
        /// </summary>
        public string GetFileLocation(bool isMCAD)
        {
            if (ExternalSources() != null)
            {
                //Do we have the correct mcad/ecad definition
                foreach (EDMDExternalSource s in ExternalSources())
                {
                    if (s.IsMCAD() == isMCAD)
                    {
                        return s.GetExternalPath();
                    }
                }
            }
            return "";
        }

        /// <summary>
        /// Each simple text becomes a note, positioned using the body's point table and mUnits. The
        /// result is null when there are no texts.
        /// </summary>
        public clsNote[] ToUDTNotes()
        {
            clsNote[] notes = null;
            if (this.SimpleTexts != null)
            {
                foreach (EDMDSimpleText st in this.SimpleTexts)
                {
                    EDMD.Common.AddItem(ref notes, st.ToUDTNote(CartesianPoints(), mUnits), "", false);
                }
            }
            return notes;
        }

        /// <summary>
        /// Collects the IDX_TRANSACTION_ID user property from the first change of each transaction
        /// whose Change is set, in transaction order. Empty values are skipped, and null is
        /// returned when none are found.
        /// </summary>
        public string[] GetTransactionIds(EDMDChanges changes)
        {
            string[] transIds = null;
            string propData = "";
            if (changes != null && changes.AbstractChanges != null)
            {
                foreach (EDMDTransaction t in changes.AbstractChanges)
                {
                    if (t.Change != null)
                    {
                        propData = GetPropertyValueByName("IDX_TRANSACTION_ID", t.GetFirstChange().UserProperty);
                        if (!string.IsNullOrEmpty(propData))
                        {
                            EDMD.Common.AddItem(ref transIds, propData, "", false);
                        }
                    }
                }
            }
            return transIds;
        }

        /// <summary>
        /// The header's Creator takes precedence. If it is empty, the login of the latest history
        /// record is used, and otherwise an empty string is returned.
        /// </summary>
        public string GetCreator()
        {
            if (!string.IsNullOrEmpty(parent.Header.Creator))
            {
                return parent.Header.Creator;
            }
            EDMDHistoryRecord hr = parent.Header.GetLatestHistoryRecord();
            if (hr != null)
            {
                return hr.Login;
            }
            return "";
        }



        /// <summary>
        /// Returns the first instance that matches. When instToFind has a RefDes, only RefDes is
        /// compared and ID is ignored. Otherwise IDs are compared, and a null ID never matches.
        /// </summary>
        public clsInstance FindInstance(clsInstance instToFind, clsInstance[] instances)
        {
            if (instToFind == null || instances == null)
            {
                return null;
            }
            foreach (clsInstance inst in instances)
            {
                if (!string.IsNullOrEmpty(instToFind.RefDes))
                {
                    if (instToFind.RefDes == inst.RefDes)
                    {
                        return inst;
                    }
                }
                else if (instToFind.ID == inst.ID && instToFind.ID != null)
                {
                    return inst;
                }
            }
            return null;
        }

        /// <summary>
        /// Copies change notes from an older revision into the new one. Only the first board of the
        /// new revision is walked: the board itself first, then each listed keep-in, keep-out, hole
        /// and component collection that is not null. Each item goes to the per-component overload.
        /// </summary>
        public void GetNotesFromExistingRev(clsRevision newRev, clsRevision existingRev)
        {
            if (newRev == null || existingRev == null)
            {
                return;
            }
            if (newRev.objECAD == null)
            {
                return;
            }
            if (newRev.objECAD.Boards == null)
            {
                return;
            }

            GetNotesFromExistingRev(newRev.objECAD.Boards[0], existingRev);
            if (newRev.objECAD.Boards[0].CompKeepOuts != null)
            {
                foreach (var kpt in newRev.objECAD.Boards[0].CompKeepOuts)
                {
                    GetNotesFromExistingRev(kpt, existingRev);
                }
            }
            if (newRev.objECAD.Boards[0].CompKeepIns != null)
            {
                foreach (var kpt in newRev.objECAD.Boards[0].CompKeepIns)
                {
                    GetNotesFromExistingRev(kpt, existingRev);
                }
            }
            if (newRev.objECAD.Boards[0].HoleKeepOuts != null)
            {
                foreach (var kpt in newRev.objECAD.Boards[0].HoleKeepOuts)
                {
                    GetNotesFromExistingRev(kpt, existingRev);
                }
            }
            if (newRev.objECAD.Boards[0].RouteKeepOuts != null)
            {
                foreach (var kpt in newRev.objECAD.Boards[0].RouteKeepOuts)
                {
                    GetNotesFromExistingRev(kpt, existingRev);
                }
            }
            if (newRev.objECAD.Boards[0].RouteKeepIns != null)
            {
                foreach (var kpt in newRev.objECAD.Boards[0].RouteKeepIns)
                {
                    GetNotesFromExistingRev(kpt, existingRev);
                }
            }
            if (newRev.objECAD.Boards[0].SilkKeepOuts != null)
            {
                foreach (var kpt in newRev.objECAD.Boards[0].SilkKeepOuts)
                {
                    GetNotesFromExistingRev(kpt, existingRev);
                }
            }
            if (newRev.objECAD.Boards[0].TestPKeepOuts != null)
            {
                foreach (var kpt in newRev.objECAD.Boards[0].TestPKeepOuts)
                {
                    GetNotesFromExistingRev(kpt, existingRev);
                }
            }
            if (newRev.objECAD.Boards[0].TraceKeepOuts != null)
            {
                foreach (var kpt in newRev.objECAD.Boards[0].TraceKeepOuts)
                {
                    GetNotesFromExistingRev(kpt, existingRev);
                }
            }
            if (newRev.objECAD.Boards[0].ViaKeepOuts != null)
            {
                foreach (var kpt in newRev.objECAD.Boards[0].ViaKeepOuts)
                {
                    GetNotesFromExistingRev(kpt, existingRev);
                }
            }
            if (newRev.objECAD.Boards[0].NonPlatedHoles != null)
            {
                foreach (var kpt in newRev.objECAD.Boards[0].NonPlatedHoles)
                {
                    GetNotesFromExistingRev(kpt, existingRev);
                }
            }
            if (newRev.objECAD.Boards[0].PlatedHoles != null)
            {
                foreach (var kpt in newRev.objECAD.Boards[0].PlatedHoles)
                {
                    GetNotesFromExistingRev(kpt, existingRev);
                }
            }
            if (newRev.objECAD.Boards[0].Components != null)
            {
                foreach (var kpt in newRev.objECAD.Boards[0].Components)
                {
                    GetNotesFromExistingRev(kpt, existingRev);
                }
            }
        }

        /// <summary>
        /// Looks a component up in the matching collection of the revision's first board. Only the
        /// types listed in the switch are searched: BOARD returns the board directly, and every
        /// other type returns null.
        /// </summary>
        public clsBaseComponent FindComponentInRev(clsBaseComponent comp, clsRevision rev)
        {
            clsBaseComponent[] components = null;
            clsBaseComponent retComp = null;
            if (comp == null || rev == null)
            {
                return null;
            }
            if (rev.objECAD.Boards == null)
            {
                return null;
            }
            switch (comp.Type)
            {
                case clsBaseComponent.ComponentType.BOARD:
                    return rev.objECAD.Boards[0];
                case clsBaseComponent.ComponentType.ComponentKeepIn:
                    components = rev.objECAD.Boards[0].CompKeepIns;
                    break;
                case clsBaseComponent.ComponentType.COMPONENTKEEPOUT:
                    components = rev.objECAD.Boards[0].CompKeepOuts;
                    break;
                case clsBaseComponent.ComponentType.CAPACITOR:
                case clsBaseComponent.ComponentType.INDUCTOR:
                    components = rev.objECAD.Boards[0].Components;
                    break;
                case clsBaseComponent.ComponentType.HoleKeepOut:
                    components = rev.objECAD.Boards[0].HoleKeepOuts;
                    break;
                case clsBaseComponent.ComponentType.HOLENONPLATED:
                    components = rev.objECAD.Boards[0].NonPlatedHoles;
                    break;
                case clsBaseComponent.ComponentType.OtherOutline:
                    components = rev.objECAD.Boards[0].OtherOutlines;
                    break;
                case clsBaseComponent.ComponentType.PLATEDHOLE:
                    components = rev.objECAD.Boards[0].PlatedHoles;
                    break;
                case clsBaseComponent.ComponentType.RouteKeepIn:
                    components = rev.objECAD.Boards[0].RouteKeepIns;
                    break;
                case clsBaseComponent.ComponentType.RouteKeepOut:
                    components = rev.objECAD.Boards[0].RouteKeepOuts;
                    break;
                case clsBaseComponent.ComponentType.SilkKeepOut:
                    components = rev.objECAD.Boards[0].SilkKeepOuts;
                    break;
                case clsBaseComponent.ComponentType.TestPointKeepOut:
                    components = rev.objECAD.Boards[0].TestPKeepOuts;
                    break;
                case clsBaseComponent.ComponentType.TraceKeepOut:
                    components = rev.objECAD.Boards[0].TraceKeepOuts;
                    break;
                case clsBaseComponent.ComponentType.ViaKeepOut:
                    components = rev.objECAD.Boards[0].ViaKeepOuts;
                    break;

            }
            if (components != null)
            {
                // Within each element, the ID test runs before the name test. An earlier element
                // that matches by name therefore wins over a later one that matches by ID. A name
                // match also needs equal part numbers when the component has one; for example, two
                // "R1" entries are told apart by part number.
                foreach (clsBaseComponent c in components)
                {
                    if (c.ID == comp.ID && !string.IsNullOrEmpty(comp.ID))
                    {
                        retComp = c;
                        break;
                    }
                    if (comp.Name == c.Name && !string.IsNullOrEmpty(comp.Name))
                    {
                        if (!string.IsNullOrEmpty(comp.PartNumber))
                        {
                            if (comp.PartNumber == c.PartNumber)
                            {
                                retComp = c;
                                break;
                            }
                        }
                        else
                        {
                            retComp = c;
                            break;
                        }
                    }
                }
            }
            return retComp;
        }


        /// <summary>
        /// Copies notes in the other direction to GetNotesFromExistingRev: from comps onto the
        /// matching instances in rev. Only non-empty change and response notes are written, so
        /// empty values never erase existing notes. Components with no match or no instances are
        /// skipped.
        /// </summary>
        public void SetNotesToRev(clsBaseComponent[] comps, clsRevision rev)
        {
            clsBaseComponent comp = null;
            clsInstance instance = null;
            if (comps == null)
                return;
            foreach (clsBaseComponent s in comps)
            {
                comp = FindComponentInRev(s, rev);
                if (comp == null)
                {
                    continue;
                }
                if (s.Instances == null)
                {
                    continue;
                }
                foreach (clsInstance inst in s.Instances)
                {
                    instance = FindInstance(inst, comp.Instances);
                    if (instance != null)
                    {
                        if (!string.IsNullOrEmpty(inst.EDMDChangeNote))
                        {
                            instance.EDMDChangeNote = inst.EDMDChangeNote;
                        }
                        if (!string.IsNullOrEmpty(inst.EDMDResponseNote))
                        {
                            instance.EDMDResponseNote = inst.EDMDResponseNote;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Pulls change notes from the matching component in existingRev onto newComp's instances.
        /// The response note is not copied here.
        /// </summary>
        public void GetNotesFromExistingRev(clsBaseComponent newComp, clsRevision existingRev)
        {
            clsBaseComponent comp = null;
            clsInstance instance = null;
            if (newComp == null || existingRev == null)
            {
                return;
            }
            comp = FindComponentInRev(newComp, existingRev);
            if (comp != null)
            {
                // Only the first instance is copied for a board, without instance matching. Both
                // instance arrays must be non-null, and they are assumed to hold at least one
                // entry.
                if (comp.Type == clsBaseComponent.ComponentType.BOARD)
                {
                    if (newComp.Instances != null && comp.Instances != null)
                    {
                        newComp.Instances[0].EDMDChangeNote = comp.Instances[0].EDMDChangeNote;
                    }
                    return;
                }
                if (newComp.Instances != null)
                {
                    foreach (clsInstance inst in newComp.Instances)
                    {
                        instance = FindInstance(inst, comp.Instances);
                        if (instance != null)
                        {
                            // The old note is copied even when it is null or empty, so it replaces
                            // whatever the new instance held.
                            inst.EDMDChangeNote = instance.EDMDChangeNote;
                        }
                    }
                }
            }
        }


        /// <summary>
        /// Maps the schema version to a source format. Any version other than v12, v20 or v30 is
        /// treated as V5_20.
        /// </summary>
        private clsECADRevisions.eSourceFormat GetSourceFormat()
        {
            switch (version)
            {
                case Namespaces.EDMDSchemaVersion.v12:
                    return clsECADRevisions.eSourceFormat.SOURCE_FORMAT_V5_12;
                case Namespaces.EDMDSchemaVersion.v20:
                    return clsECADRevisions.eSourceFormat.SOURCE_FORMAT_V5_20;
                case Namespaces.EDMDSchemaVersion.v30:
                    return clsECADRevisions.eSourceFormat.SOURCE_FORMAT_V5_30;
                default:
                    return clsECADRevisions.eSourceFormat.SOURCE_FORMAT_V5_20;
            }
        }

        /// <summary>
        /// Returns false if the file does not exist. Otherwise it reads line by line and stops at
        /// the first line containing className, using a case-sensitive comparison.
        /// </summary>
        private bool CheckForAltiumFile(string FilenameIn, string className)
        {

            if (!File.Exists(FilenameIn))
            {
                return false;
            }
            StreamReader reader = new StreamReader(FilenameIn);
            string t = "";
            bool isAltium = false;
            while (!reader.EndOfStream)
            {
                t = reader.ReadLine();
                if (t != "")
                {
                    if (t.Contains(className))
                    {
                        isAltium = true;
                        break;
                    }
                }
            }
            reader.Close();
            reader.Dispose();
            return isAltium;
        }
        /// <summary>
        /// Same scan as CheckForAltiumFile, except that systemName is matched ignoring case.
        /// </summary>
        private bool CheckForMentorFile(string FilenameIn, string systemName)
        {
            if (!File.Exists(FilenameIn))
            {
                return false;
            }
            StreamReader reader = new StreamReader(FilenameIn);
            string t = "";
            bool isMentor = false;
            while (!reader.EndOfStream)
            {
                t = reader.ReadLine();
                if (t != "")
                {
                    if (-1 != t.IndexOf(systemName, StringComparison.InvariantCultureIgnoreCase))
                    {
                        isMentor = true;
                        break;
                    }
                }
            }
            reader.Close();
            reader.Dispose();
            return isMentor;
        }
    }
}
