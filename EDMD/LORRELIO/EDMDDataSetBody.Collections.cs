/*
 * Converts between the EDMD data set body and the application's board and revision model.
 * AddObjectFromCompositeCurve_New sorts an imported composite curve into the board outline, a pad,
 * a trace or a filled area on a layer, while FromUDT and FromUDTLayers build an outgoing body with
 * its system entries, strata and board data. A family of accessors gathers typed objects from the
 * body through EDMD.Common.GetObjectsOfType on first use and caches them in private arrays, so
 * later calls reuse what the first call found. Owner and scope helpers map system ids to MCAD,
 * ECAD or COMMON, and the note-transfer methods match components by type, then by ID or name and
 * part number, and match instances by RefDes or ID to copy change and response notes between
 * revisions.
 */
using belbeLor;
using cwLanguage;
using cwOPTDEF;
using cwUDTDEF;
using EDMD;
using System;
using System.ComponentModel;
using System.IO;
using System.Windows.Forms;
using System.Xml.Serialization;

namespace LORRELIO
{
    public partial class EDMDDataSetBody : EDMDBase
    {
        #region DEFINITIONS
        /// <summary>
        /// Add an object from a composite curve
        /// </summary>
        /// <param name="udtObj"></param>
        /// <param name="curve"></param>
        /// <param name="layer"></param>
        /// <param name="clearBoardGeometry"></param>
        /// <param name="prevObj"></param>
        /// <returns></returns>
        public clsBaseComponent AddObjectFromCompositeCurve_New(clsUDTDEF udtObj, EDMDCompositeCurve curve, clsLayer layer, ref bool clearBoardGeometry, clsBaseComponent prevObj,
            EDMDStratum stratum, ref double centreX, ref double centreY, bool hasLineWidth)
        {
            // Both strings start empty, so when curve.Curve is null the upper-case prefix tests
            // below simply fail and only the stratum checks and hasLineWidth decide which branch
            // is taken.
            string symbolTypeStr = "";
            string layerName = "";
            // Get the curve type
            if (curve.Curve != null)
            {
                // Only the first entry of the curve's Curve array is used as the type name, for
                // example "PAD_12" selects the pad branch and "TRACE_3" the trace branch.
                symbolTypeStr = curve.Curve[0];
            }
            // If this is the board outline, there's no need to add it
            if ((layer is null || layer.type == clsLayer.layerType.Dielectric))
            {
                // A missing layer or a dielectric layer means the curve belongs to the board
                // outline. Because clearBoardGeometry is passed by ref and set to false here, only
                // the first outline curve in a pass wipes the board's extrusions, and callers
                // reusing the same flag skip the clear afterwards.
                if (clearBoardGeometry)
                {
                    udtObj.Boards[0].Shape.Extrusions = null;
                    udtObj.Boards[0].Shape.nExtrusions = 0;
                    clearBoardGeometry = false;
                }
                // The board itself is returned as the owner of the curve, so the caller attaches
                // outline geometry to the first board.
                return udtObj.Boards[0];
            }
            // a cutout would otherwise be read as a pad due to the StartsWith logic
            if (symbolTypeStr.ToUpper().Contains("CUTOUT"))
            {
                // A cutout should not be a pad, it should be an extrusion. BREP Bottom and BREP Top
                return prevObj;
            }
            // Handle Pads
            if (symbolTypeStr.ToUpper().StartsWith("PAD") || stratum.IsPadsLayer())
            {
                // The pad branch runs when the type name starts with PAD in any case or the
                // stratum is a pads layer, whatever hasLineWidth says. It first tries to reuse an
                // existing pad found from the curve's points and only adds a new pad to the first
                // board when that lookup returns null.
                clsPad newObj = null;
                EDMDCartesianPoint[] points = GetPointsFromCurve(curve, out layerName);
                // The result for ComponentType.PAD is cast to clsPad, and layerName is filled from
                // the curve as an out value before the lookup uses it.
                newObj = (clsPad)GetObjectFromPoints(clsBaseComponent.ComponentType.PAD, udtObj, points, layerName);
                if (newObj is null)
                {
                    newObj = udtObj.Boards[0].AddPad();
                }
                //Set name from stratum's connection back to the ProE or EDMD file
                //EDMD likes to add Traces, Pads and FilledAreas to the "something like LAYER_0" either
                //ODB and sponsor cad formats (SE) have a layer name to use. Use it. Otherwise defult back to the symbol name.
                if (stratum.ShapeElementObj != null)
                {
                    // The shape element's description takes priority as the name; the symbol type
                    // string is used only when that leaves the name null or empty.
                    newObj.Name = stratum.ShapeElementObj.Description;
                }
                if (string.IsNullOrEmpty(newObj.Name))
                {
                    newObj.Name = symbolTypeStr;
                }

                // Best locations for pads are available at the shape element's "PIN_NUMBER" entry. Use the original Instance's location for X and Y
                if (newObj.Name != "" && newObj.Name.Contains("PIN_NUMBER"))
                {
                    // The text after the 10-character marker plus one separator character is kept
                    // and quotes are stripped. For example, a name of PIN_NUMBER="U1.3" yields
                    // "U1.3" from index 11 and then U1.3 after Replace.
                    newObj.AssPinID = newObj.Name.Substring(newObj.Name.IndexOf("PIN_NUMBER") + 11).Replace("\"", "");
                    // Everything before the last dot names the item instance, so U1.3 looks up U1
                    // among Items(). A pin id without a dot skips the lookup and leaves iInstance
                    // null.
                    EDMDItemInstance iInstance = newObj.AssPinID.LastIndexOf(".") < 0 ? null : GetItemInstanceByName(
                        newObj.AssPinID.Substring(0, newObj.AssPinID.LastIndexOf(".")), Items());

                    // When the instance is found, its rotation in degrees and its metric X and Y
                    // replace the centre values passed by ref. Otherwise the caller's centre
                    // values are left as they were.
                    if (iInstance != null)
                    {
                        // Rotation
                        newObj.Shape.Rotation = iInstance.GetRotation(AngularUnitsEnum.Degs);
                        // Coordinates
                        centreX = iInstance.GetX(mUnits, UnitsEnum.Metric);
                        centreY = iInstance.GetY(mUnits, UnitsEnum.Metric);
                    }
                }
                // The surface (i.e. layer) may have already been created, so find it
                layer.AddExistingPad(newObj);
                // Any layer number other than 0 marks the object as on top, so only layer 0 gives
                // a bottom-side pad. The trace and filled-area branches use the same rule.
                newObj.OnTop = layer.number != 0;
                return newObj;
            }
            // Handle Traces
            if ((symbolTypeStr.ToUpper().StartsWith("TRACE") || (stratum.IsTraceLayer() && hasLineWidth)))
            {
                clsTrace newObj = null;
                // The trace branch runs for names starting with TRACE, or for curves on a trace
                // layer that carry a line width. Unlike pads, it always creates a new trace on the
                // first board and never looks up an existing one.
                newObj = udtObj.Boards[0].AddTrace();
                //Set name from stratum's connection back to the ProE or EDMD file
                //EDMD likes to add Traces, Pads and FilledAreas to the "something like LAYER_0" either
                //ODB and sponsor cad formats (SE) have a layer name to use. Use it. Otherwise defult back to the symbol name.
                if (stratum.ShapeElementObj != null)
                {
                    newObj.Name = stratum.ShapeElementObj.Description;
                }

                // Same fallback as for pads: the symbol type string is used only when the shape
                // element gives no description.
                if (string.IsNullOrEmpty(newObj.Name))
                {
                    newObj.Name = symbolTypeStr;
                }
                newObj.OnTop = layer.number != 0;
                // The surface (i.e. layer) may have already been created, so find it
                layer.AddExistingTrace(newObj);
                return newObj;
            }
            // Handle FilledAreas
            if ((symbolTypeStr.ToUpper().StartsWith("FILLEDAREA") || (!hasLineWidth)))
            {
                // The filled-area branch takes names starting with FILLEDAREA and every remaining
                // curve without a line width, including width-less curves on a trace layer. It is
                // named from the symbol type string alone.
                clsFilledArea newObj = null;
                newObj = udtObj.Boards[0].AddFilledArea();
                newObj.Name = symbolTypeStr;

                newObj.OnTop = layer.number != 0;
                // The surface (i.e. layer) may have already been created, so find it
                layer.AddExistingFilledArea(newObj);
                return newObj;
            }
            // Reached only when the curve has a line width, its stratum is neither a pads nor a
            // trace layer, and its type name starts with none of PAD, TRACE or FILLEDAREA.
            return null;
        }
        #endregion

        #region FUNCTIONS (PUBLIC)

        /// <summary>
        /// Converts a set of UDT layers to the EDMD representation
        /// </summary>
        /// <param name="udtLayers"></param>
        /// <param name="units"></param>
        /// <param name="bBaseLine"></param>
        /// <returns></returns>
        public EDMDStratum[] FromUDTLayers(clsLayer[] udtLayers, UnitsEnum units, bool baseLine, Namespaces.EDMDSchemaVersion version)
        {
            // Heights are accumulated from zero so that each stratum receives its lower and upper
            // bound in the target units. For example, metric heights 0.035 then 1.5 give layer 0
            // the range 0 to 0.035 and layer 1 the range 0.035 to 1.535 when the units stay
            // metric.
            double currentHeight = 0.0;
            double prevHeight = 0.0;
            int maxLayerIndex = 0;

            if (udtLayers != null)
            {
                maxLayerIndex = udtLayers.Length - 1;
                for (int i = 0; i <= maxLayerIndex; i += 1)
                {
                    // prevHeight is taken before adding the current layer, so each layer's lower
                    // bound equals the previous layer's upper bound and the strata stack without
                    // gaps.
                    prevHeight = currentHeight;
                    currentHeight += ConvertUnits(udtLayers[i].height, UnitsEnum.Metric, units);
                    // Layers that are neither dielectric nor conductor still add their height to
                    // the running total but produce no stratum, which shifts the bounds of every
                    // layer above them.
                    if (udtLayers[i].type == clsLayer.layerType.Dielectric)
                    {
                        // Stratum ids are built from the array index, for example "LAYER_2", and
                        // the index and maximum index are passed along with the layer's own name.
                        AddStratum(EDMDStratum.CreateDielectricStratum("LAYER_" + i, i, maxLayerIndex, prevHeight, currentHeight, units, udtLayers[i].name));
                    }
                    else if (udtLayers[i].type == clsLayer.layerType.Conductor)
                    {
                        AddStratum(EDMDStratum.CreateConductiveStratum("LAYER_" + i, i, maxLayerIndex, prevHeight, currentHeight, units, udtLayers[i].name));
                    }
                }
            }

            // The returned array comes from the cached Stratums() accessor, not from a list built
            // in this loop.
            return Stratums();
        }

        /// <summary>
        /// Returns a new dataset from the specified UDT Rev
        /// </summary>
        /// <param name="objRev"></param>
        /// <param name="bBaseLine"></param>
        /// <returns></returns>
        public static EDMDDataSetBody FromUDT(string boardName, clsRevision objRev, UnitsEnum units, AngularUnitsEnum angUnits,
            bool baseLine, Namespaces.EDMDSchemaVersion version, string scope, ref string boardId,
            ref EDMDChanges changes, string msgType = "", bool ignoreBoardExtrusions = false)
        {
            // A new body is built, and its units are set before any board data is converted so
            // that later conversions use them.
            EDMDDataSetBody body = new EDMDDataSetBody();
            body.version = version;
            body.SetUnits(units);
            body.System = null;

            // The system array holds COMMON and MCADSYSTEM for a baseline, and one extra slot for
            // the ECADSYSTEM entry otherwise.
            if (baseLine)
                Array.Resize<EDMDSystem>(ref body.System, 2);
            else
                Array.Resize<EDMDSystem>(ref body.System, 3);

            #region ported from IDX3_Base projects
            // Upsert
            if (clsOptions.Instance.UseNewIDX3Project)// have option to use new project layout from IDX3_Base. Old layout already in production to make this change, IDX v5 will use new layout.
            {
                // The person id is the current Windows user name and is set only when the option
                // for the new project layout is on.
                body.Person = new EDMDPerson();
                body.Person.id = Environment.UserName;

                // for Change messages the files do not have the Data Source property with "EXPEDITION (9.6)" value
                if (msgType == "Change")
                {
                    // ECADSYSTEM name is assigned inside this static method, so it is static state
                    // shared by every body and kept between calls.
                    ECADSystemName = "ALG"; // "Cadence ALLEGRO (16.6)" is used for the Data Source property
                }
            }
            #endregion

            // COMMON gets an empty global name and MCADSYSTEM gets SOLIDWORKS; GetUDTOwner relies
            // on exactly these values to map an id back to COMMON or MCAD.
            body.System[0] = new EDMDSystem("COMMON", "");
            body.System[1] = new EDMDSystem("MCADSYSTEM", "SOLIDWORKS");
            // For non-baseline bodies the revision's change system is checked first: Allegro
            // matches exactly or by a case-insensitive contains, Expedition only by an exact
            // match. If neither matches, the remembered static ECADSYSTEM name is used, and if
            // that matches nothing either, System[2] stays null.
            if (!baseLine)
            {
                //determine we havethe correct osfware, either EXPEDITION or ALLEGRO for download notes from ECAD
                if (objRev.EDMDChangeSystem == "CADENCE_ALLEGRO" || objRev.EDMDChangeSystem.ToLower().Contains("allegro"))
                {
                    body.System[2] = new EDMDSystem("ECADSYSTEM", "ALG");
                    ECADSystemName = "ALG";
                }
                else
                if (objRev.EDMDChangeSystem == "Expedition")
                {
                    body.System[2] = new EDMDSystem("ECADSYSTEM", "EXPEDITION");
                    ECADSystemName = "EXPEDITION";
                }
                else
                if (ECADSystemName == "ALG")
                {
                    // The fallback reuses the ECAD system remembered from an earlier call without
                    // changing it.
                    body.System[2] = new EDMDSystem("ECADSYSTEM", "ALG");
                }
                else
                if (ECADSystemName == "Expedition")
                {
                    body.System[2] = new EDMDSystem("ECADSYSTEM", "EXPEDITION");
                }
            }

            body.revStatus = objRev.GetRevisionStatus(false);

            //prepare previous change comments
            if (objRev.EDMDChangeObject != null)
            {
                // Previous change comments are taken from the revision's change object by a cast,
                // so they can be carried into this body.
                body.mPreviousChanges = (EDMDChanges)objRev.EDMDChangeObject;
            }
            // Any exception from FromUDTBoard is shown to the user in a message box and swallowed,
            // so a partly filled body is still returned to the caller.
            try
            {

                // The second Approval and third Approve preceding Ready to build, caused the Error message box "Persistent manager not instantiated"
                // Updated condition statement in new method "FromUDTBoard(...)", so that it does not create Mechanical data object from an already existing one.
                body.FromUDTBoard(boardName, objRev, units, angUnits, baseLine, version, scope, ref boardId, ref changes, msgType, ignoreBoardExtrusions);
            }
            catch (Exception ex)
            {
                MessageBox.Show("FromUDT error: " + ex.ToString());
            }
            // changes is passed by ref to FromUDTBoard, so it is checked only after that call;
            // when present, its actor is set from the revision owner.
            if (changes != null)
            {
                changes.SetActor(objRev.Owner);
            }
            return body;
        }

        /// <summary>
        /// Sets the dataset's units - shortcut
        /// </summary>
        /// <param name="units"></param>
        public void SetUnits(UnitsEnum units)
        {
            this.mUnits = units;
        }

        /// <summary>
        /// Gets the items
        /// </summary>
        /// <returns></returns>
        public EDMDItem[] Items()
        {
            // The scan runs only while mItems is null. If it finds nothing, mItems stays null, so
            // the next call scans again and null is returned. Once filled, the cache is returned
            // unchanged even if the body changes later.
            if (this.mItems == null)
            {
                // The one-element array exists only to supply the array type EDMDItem[] that the
                // reflection search looks for.
                var objs = EDMD.Common.GetObjectsOfType((new EDMDItem[1]).GetType(), this);
                if (objs != null)
                {
                    if ((objs.Length > 0))
                    {
                        // Array.Resize on a null reference creates a new array of the requested
                        // length, which Array.Copy then fills.
                        Array.Resize<EDMDItem>(ref mItems, objs.Length);
                        Array.Copy(objs, mItems, objs.Length);
                    }
                }
            }
            return this.mItems;
        }

        /// <summary>
        /// Gets the external sources
        /// </summary>
        /// <returns></returns>
        public EDMDExternalSource[] ExternalSources()
        {
            // Same lazy cache as Items(). SetFileLocation and GetFileLocation read external
            // sources through this accessor.
            if (mExtSources == null)
            {
                var objs = EDMD.Common.GetObjectsOfType((new EDMDExternalSource[1]).GetType(), this);
                if (objs != null)
                {
                    if ((objs.Length > 0))
                    {
                        Array.Resize<EDMDExternalSource>(ref this.mExtSources, objs.Length);
                        Array.Copy(objs, this.mExtSources, objs.Length);
                    }
                }
            }
            return this.mExtSources;
        }

        /// <summary>
        /// Gets the stratums
        /// </summary>
        /// <returns></returns>
        public EDMDStratum[] Stratums()
        {
            // Same lazy cache pattern for strata; FromUDTLayers returns its result through this
            // method.
            if (this.mStratums == null)
            {
                var objs = EDMD.Common.GetObjectsOfType((new EDMDStratum[1]).GetType(), this);
                if (objs != null)
                {
                    if ((objs.Length > 0))
                    {
                        Array.Resize<EDMDStratum>(ref this.mStratums, objs.Length);
                        Array.Copy(objs, this.mStratums, objs.Length);
                    }
                }
            }
            return this.mStratums;
        }

        /// <summary>
        /// Gets the shape elements
        /// </summary>
        /// <returns></returns>
        public EDMDShapeElement[] ShapeElements()
        {
            // Same lazy cache pattern, applied to shape elements.
            if (this.mShapes == null)
            {
                var objs = EDMD.Common.GetObjectsOfType((new EDMDShapeElement[1]).GetType(), this);
                if (objs != null)
                {
                    if ((objs.Length > 0))
                    {
                        Array.Resize<EDMDShapeElement>(ref this.mShapes, objs.Length);
                        Array.Copy(objs, this.mShapes, objs.Length);
                    }
                }
            }
            return this.mShapes;
        }

        /// <summary>
        /// Gets the curve set 2ds
        /// </summary>
        /// <returns></returns>
        public EDMDCurveSet2d[] CurveSet2ds()
        {
            // Base curve sets are gathered first, then EDMDCurveSet2d4 and EDMDCurveSet2d6 objects
            // are appended one by one. For example, two base sets and one 2d4 set give a cached
            // array of three, and the cache is non-null whenever any of the three kinds exists.
            if (this.mCurveSets == null)
            {
                var objs = EDMD.Common.GetObjectsOfType((new EDMDCurveSet2d[1]).GetType(), this);
                if (objs != null)
                {
                    if ((objs.Length > 0))
                    {
                        Array.Resize<EDMDCurveSet2d>(ref this.mCurveSets, objs.Length);
                        Array.Copy(objs, this.mCurveSets, objs.Length);
                    }
                }

                objs = EDMD.Common.GetObjectsOfType((new EDMDCurveSet2d4[1]).GetType(), this);
                if (objs != null)
                {
                    foreach (EDMDCurveSet2d4 newObj in objs)
                    {
                        // Each derived curve set is added as an EDMDCurveSet2d, so callers see a
                        // single array type no matter which kind it came from.
                        EDMD.Common.AddItem<EDMDCurveSet2d>(ref this.mCurveSets, newObj);
                    }
                }
                objs = EDMD.Common.GetObjectsOfType((new EDMDCurveSet2d6[1]).GetType(), this);
                if (objs != null)
                {
                    foreach (EDMDCurveSet2d6 newObj in objs)
                    {
                        EDMD.Common.AddItem<EDMDCurveSet2d>(ref this.mCurveSets, newObj);
                    }
                }
            }
            return this.mCurveSets;
        }

        /// <summary>
        /// Gets the cartesian points
        /// </summary>
        /// <returns></returns>
        public EDMDCartesianPoint[] CartesianPoints()
        {
            // Same lazy cache pattern. ToUDTNotes passes this array to each note conversion.
            if (this.mPoints == null)
            {
                var objs = EDMD.Common.GetObjectsOfType((new EDMDCartesianPoint[1]).GetType(), this);
                if (objs != null)
                {
                    if ((objs.Length > 0))
                    {
                        Array.Resize<EDMDCartesianPoint>(ref this.mPoints, objs.Length);
                        Array.Copy(objs, this.mPoints, objs.Length);
                    }
                }
            }
            return this.mPoints;
        }

        /// <summary>
        /// Gets the polylines
        /// </summary>
        /// <returns></returns>
        public EDMDPolyLine[] PolyLines()
        {
            // Same lazy cache pattern, applied to polylines.
            if (this.mPolyLines == null)
            {
                var objs = EDMD.Common.GetObjectsOfType((new EDMDPolyLine[1]).GetType(), this);
                if (objs != null)
                {
                    if ((objs.Length > 0))
                    {
                        Array.Resize<EDMDPolyLine>(ref this.mPolyLines, objs.Length);
                        Array.Copy(objs, this.mPolyLines, objs.Length);
                    }
                }
            }
            return this.mPolyLines;
        }

        /// <summary>
        /// Gets the composite curves
        /// </summary>
        /// <returns></returns>
        public EDMDCompositeCurve[] CompositeCurves()
        {
            // Same lazy cache pattern, applied to composite curves.
            if (this.mCurves == null)
            {
                var objs = EDMD.Common.GetObjectsOfType((new EDMDCompositeCurve[1]).GetType(), this);
                if (objs != null)
                {
                    if ((objs.Length > 0))
                    {
                        Array.Resize<EDMDCompositeCurve>(ref this.mCurves, objs.Length);
                        Array.Copy(objs, this.mCurves, objs.Length);
                    }
                }
            }
            return this.mCurves;
        }

        /// <summary>
        /// Gets the keepins
        /// </summary>
        /// <returns></returns>
        public EDMDKeepIn[] KeepIns()
        {
            // Same lazy cache pattern, applied to keep-ins.
            if (this.mKeepIns == null)
            {
                var objs = EDMD.Common.GetObjectsOfType((new EDMDKeepIn[1]).GetType(), this);
                if (objs != null)
                {
                    if ((objs.Length > 0))
                    {
                        Array.Resize<EDMDKeepIn>(ref this.mKeepIns, objs.Length);
                        Array.Copy(objs, this.mKeepIns, objs.Length);
                    }
                }
            }
            return this.mKeepIns;
        }

        /// <summary>
        /// Gets the keepouts
        /// </summary>
        /// <returns></returns>
        public EDMDKeepOut[] KeepOuts()
        {
            // Same lazy cache pattern, applied to keep-outs.
            if (this.mKeepOuts == null)
            {
                var objs = EDMD.Common.GetObjectsOfType((new EDMDKeepOut[1]).GetType(), this);
                if (objs != null)
                {
                    if ((objs.Length > 0))
                    {
                        Array.Resize<EDMDKeepOut>(ref this.mKeepOuts, objs.Length);
                        Array.Copy(objs, this.mKeepOuts, objs.Length);
                    }
                }
            }
            return this.mKeepOuts;
        }

        /// <summary>
        /// Gets the room keepouts
        /// </summary>
        /// <returns></returns>
        public EDMDFunctionalItemShape[] RoomKeepouts()
        {
            // Unlike the other accessors, this one rescans on every call and copies into
            // mRoomKeepOuts. When a scan finds nothing, whatever the array held before is
            // returned.
            var objs = EDMD.Common.GetObjectsOfType((new EDMDFunctionalItemShape[1]).GetType(), this);
            if (objs != null)
            {
                if ((objs.Length > 0))
                {
                    Array.Resize<EDMDFunctionalItemShape>(ref this.mRoomKeepOuts, objs.Length);
                    Array.Copy(objs, this.mRoomKeepOuts, objs.Length);
                }
            }
            return this.mRoomKeepOuts;
        }

        /// <summary>
        /// Gets the inter stratum features
        /// </summary>
        /// <returns></returns>
        public EDMDInterStratumFeature[] InterStratumFeatures()
        {
            // Same lazy cache pattern, applied to inter-stratum features.
            if (this.mIntStratumFeats == null)
            {
                var objs = EDMD.Common.GetObjectsOfType((new EDMDInterStratumFeature[1]).GetType(), this);
                if (objs != null)
                {
                    if ((objs.Length > 0))
                    {
                        Array.Resize<EDMDInterStratumFeature>(ref this.mIntStratumFeats, objs.Length);
                        Array.Copy(objs, this.mIntStratumFeats, objs.Length);
                    }
                }
            }
            return this.mIntStratumFeats;
        }

        /// <summary>
        /// Gets the assembly components
        /// </summary>
        /// <returns></returns>
        public EDMDAssemblyComponent[] AssemblyComponents()
        {
            // Same lazy cache pattern, applied to assembly components.
            if (this.mAssyComponents == null)
            {
                var objs = EDMD.Common.GetObjectsOfType((new EDMDAssemblyComponent[1]).GetType(), this);
                if (objs != null)
                {
                    if ((objs.Length > 0))
                    {
                        Array.Resize<EDMDAssemblyComponent>(ref this.mAssyComponents, objs.Length);
                        Array.Copy(objs, this.mAssyComponents, objs.Length);
                    }
                }
            }
            return this.mAssyComponents;
        }

        /// <summary>
        /// Gets the circle centre
        /// </summary>
        /// <returns></returns>
        public EDMDCircleCenter[] CircleCentres()
        {
            // Same lazy cache pattern, applied to circle centres.
            if (this.mCircleCentres == null)
            {
                var objs = EDMD.Common.GetObjectsOfType((new EDMDCircleCenter[1]).GetType(), this);
                if (objs != null)
                {
                    if ((objs.Length > 0))
                    {
                        Array.Resize<EDMDCircleCenter>(ref this.mCircleCentres, objs.Length);
                        Array.Copy(objs, this.mCircleCentres, objs.Length);
                    }
                }
            }
            return this.mCircleCentres;
        }

        /// <summary>
        /// Returns the scope attribute values used for properties
        /// </summary>
        /// <param name="isMCAD"></param>
        /// <returns></returns>
        public string GetScopeString(bool isMCAD)
        {
            // These strings match the ids given to the system entries in FromUDT, so a scope
            // written with them resolves back through GetUDTOwner.
            if (isMCAD)
            {
                return "MCADSYSTEM";
            }
            else
            {
                return "ECADSYSTEM";
            }
        }

        /// <summary>
        /// Gets an owner from the system id
        /// </summary>
        /// <param name="owner"></param>
        /// <returns></returns>
        public clsInstance.InstanceOwner GetUDTOwner(string owner)
        {
            // A null or empty owner is treated as ECAD. Otherwise the first system whose id
            // matches case-insensitively decides the result from its global name.
            if (owner != "" && owner != null)
            {
                if (this.System != null)
                {
                    // Iterate through the systems
                    for (int i = 0; i < this.System.Length; i++)
                    {
                        // If there's a match with the identifier
                        if (this.System[i].id.Equals(owner, StringComparison.InvariantCultureIgnoreCase))
                        {
                            // Compare the name of the object to MCAD or ECAD
                            if (this.System[i].GlobalName.Equals("SOLIDWORKS", StringComparison.InvariantCultureIgnoreCase))
                            {
                                // For example, "mcadsystem" matches the MCADSYSTEM entry created
                                // in FromUDT, whose global name SOLIDWORKS maps to MCAD, while
                                // "COMMON" matches the entry with an empty global name.
                                return clsInstance.InstanceOwner.MCAD;
                            }
                            else if (this.System[i].GlobalName.Equals("", StringComparison.InvariantCultureIgnoreCase))
                            {
                                return clsInstance.InstanceOwner.COMMON;
                            }
                            else
                            {
                                // Any other global name, such as ALG or EXPEDITION on the
                                // ECADSYSTEM entry, maps to ECAD.
                                return clsInstance.InstanceOwner.ECAD;
                            }
                        }
                    }
                }
                // Otherwise revert to the explicit scope strings if there were no matches
                if (owner.ToUpper().Contains("MCAD"))
                {
                    return clsInstance.InstanceOwner.MCAD;
                }
                else if (owner.ToUpper().Contains("ECAD"))
                {
                    return clsInstance.InstanceOwner.ECAD;
                }
                else
                {
                    return clsInstance.InstanceOwner.COMMON;
                }
            }
            else
            {
                return clsInstance.InstanceOwner.ECAD;
            }
        }

        /// <summary>
        /// Converts an owner to string
        /// </summary>
        /// <param name="owner"></param>
        /// <returns></returns>
        public string UDTOwnerToString(clsInstance.InstanceOwner owner)
        {
            // Only ECAD maps to ECADSYSTEM; both MCAD and COMMON map to MCADSYSTEM, so COMMON does
            // not survive a round trip through GetUDTOwner.
            if (owner == clsInstance.InstanceOwner.ECAD)
            {
                return "ECADSYSTEM";
            }
            else
            {
                return "MCADSYSTEM";
            }
        }

        /// <summary>
        /// Sets the file location of a mechanical or ecad file
        /// </summary>
        /// <param name="fileName"></param>
        /// <param name="?"></param>
        public void SetFileLocation(string fileName, bool isMCAD, string title = "", string engReleaseAssemID = "")
        {
            // Every external source on the requested MCAD or ECAD side gets the new location and
            // is counted. A new design summary source is added only when none matched.
            int numFound = 0;
            if (ExternalSources() != null)
            {
                foreach (EDMDExternalSource extSrc in ExternalSources())
                {
                    if (extSrc.IsMCAD() == isMCAD)
                    {
                        extSrc.SetLocation(fileName, this.GetScopeString(isMCAD));
                        numFound += 1;
                    }
                }
            }
            if (numFound == 0)
            {
                // The default source is built from the file name, the body's units, the side's
                // scope string and the optional title and release id, then added to
                // ExternalSource5 under the DESIGNSUMMARY key.
                EDMD.Common.AddItem<EDMDExternalSource>(
                ref this.ExternalSource5,
                    EDMDExternalSource.GetDefault("DESIGNSUMMARY", "IDX_DESIGN_SUMMARY", fileName, this.mUnits, this.GetScopeString(isMCAD), title, engReleaseAssemID),
                    "DESIGNSUMMARY", true);
            }
        }

        /// <summary>
        /// Gets a file location of a mechanical file
        /// </summary>
        /// <param name="isMCAD"></param>
        /// <returns></returns>
        public string GetFileLocation(bool isMCAD)
        {
            // Returns the path of the first external source on the requested side, or an empty
            // string when there are no sources or none on that side.
            if (ExternalSources() != null)
            {
                foreach (EDMDExternalSource extSrc in ExternalSources())
                {
                    if (extSrc.IsMCAD() == isMCAD)
                    {
                        return extSrc.GetExternalPath();
                    }
                }
            }
            return "";
        }

        /// <summary>
        /// Sees if there are notes to send to Improved Design Exchange clsNote structures
        /// </summary>
        public clsNote[] ToUDTNotes()
        {
            // The result stays null when there are no simple texts. Otherwise each note is
            // converted using the body's cartesian points and units and then appended.
            clsNote[] ret = null;
            if (SimpleTexts != null)
            {
                foreach (EDMDSimpleText note in SimpleTexts)
                {
                    EDMD.Common.AddItem<clsNote>(ref ret, note.ToUDTNote(this.CartesianPoints(), this.mUnits));
                }
            }
            return ret;
        }

        //get transaction ids
        public string[] GetTransactionIds(EDMDChanges changes)
        {
            // Collects the IDX_TRANSACTION_ID user property from the first change of each
            // transaction that has changes. Empty values are skipped, and null is returned when
            // nothing is found.
            string[] ret = null;
            string pValue = "";
            if (changes != null && changes.AbstractChanges != null)
            {
                foreach (EDMDTransaction trans in changes.AbstractChanges)
                {
                    if (trans.Change != null)
                    {
                        pValue = this.GetPropertyValueByName("IDX_TRANSACTION_ID", trans.GetFirstChange().UserProperty);
                        if (!string.IsNullOrEmpty(pValue))
                        {
                            EDMD.Common.AddItem<string>(ref ret, pValue);
                        }
                    }
                }
            }
            return ret;
        }

        /// <summary>
        /// Returns the file creator if there is one in the document properties
        /// </summary>
        /// <returns></returns>
        public string GetCreator()
        {
            // The header's Creator is preferred; otherwise the login of the latest history record
            // is used, and an empty string is returned when neither exists.
            if (!string.IsNullOrEmpty(this.parent.Header.Creator))
            {
                return this.parent.Header.Creator;
            }
            else
            {
                EDMDHistoryRecord histry = this.parent.Header.GetLatestHistoryRecord();
                if (histry != null)
                {
                    return histry.Login;
                }
            }
            return "";
        }
        #endregion

        #region FUNCTIONS (NON PUBLIC)
        /// <summary>
        /// Returns the first instance that matches, or null when either argument is null or nothing
        /// matches.
        /// </summary>
        public clsInstance FindInstance(clsInstance instToFind, clsInstance[] instances)
        {
            if (instToFind == null)
            {
                return null;
            }
            if (instances == null)
            {
                return null;
            }
            foreach (clsInstance inst in instances)
            {
                #region EDMD_INC_0_035
                // A non-empty RefDes is the only key used. The ID is compared only when the
                // searched instance has no RefDes, so an instance with RefDes "" and ID "42"
                // matches any instance whose ID is "42".
                if (!string.IsNullOrEmpty(instToFind.RefDes))
                {
                    if (instToFind.RefDes == inst.RefDes)
                    {
                        return inst;
                    }
                }
                else
                {
                    if (instToFind.ID == inst.ID)
                    {
                        // Two null IDs compare equal, so this check stops an instance without an
                        // ID from matching another instance that also lacks one.
                        if (instToFind.ID != null)
                        {
                            return inst;
                        }

                    }
                }
                #endregion
            }
            return null;
        }

        /// <summary>
        /// Updates a component's notes from the existing rev
        /// </summary>
        /// <param name="newRev"></param>
        /// <param name="existingRev"></param>
        public void GetNotesFromExistingRev(clsRevision newRev, clsRevision existingRev)
        {
            // Notes are pulled into the first board of the new revision. The board is handled
            // first, then every keep-out and keep-in collection, both hole collections and the
            // components, each through the component overload.
            if (newRev is null || existingRev is null)
            {
                return;
            }
            if (newRev.objECAD is null)
            {
                return;
            }
            if (newRev.objECAD.Boards is null)
            {
                return;
            }
            // The board goes through the same overload, where a BOARD type copies only the first
            // instance's change note.
            this.GetNotesFromExistingRev(newRev.objECAD.Boards[0], existingRev); //ASM board
            if (newRev.objECAD.Boards[0].CompKeepOuts != null)
            {
                foreach (var keepout in newRev.objECAD.Boards[0].CompKeepOuts)
                {
                    this.GetNotesFromExistingRev(keepout, existingRev);
                }
            }
            if (newRev.objECAD.Boards[0].CompKeepIns != null)
            {
                foreach (var keepout in newRev.objECAD.Boards[0].CompKeepIns)
                {
                    this.GetNotesFromExistingRev(keepout, existingRev);
                }
            }
            if (newRev.objECAD.Boards[0].HoleKeepOuts != null)
            {
                foreach (var keepout in newRev.objECAD.Boards[0].HoleKeepOuts)
                {
                    this.GetNotesFromExistingRev(keepout, existingRev);
                }
            }
            if (newRev.objECAD.Boards[0].RouteKeepOuts != null)
            {
                foreach (var keepout in newRev.objECAD.Boards[0].RouteKeepOuts)
                {
                    this.GetNotesFromExistingRev(keepout, existingRev);
                }
            }
            if (newRev.objECAD.Boards[0].RouteKeepIns != null)
            {
                foreach (var keepout in newRev.objECAD.Boards[0].RouteKeepIns)
                {
                    this.GetNotesFromExistingRev(keepout, existingRev);
                }
            }
            if (newRev.objECAD.Boards[0].SilkKeepOuts != null)
            {
                foreach (var keepout in newRev.objECAD.Boards[0].SilkKeepOuts)
                {
                    this.GetNotesFromExistingRev(keepout, existingRev);
                }
            }
            if (newRev.objECAD.Boards[0].TestPKeepOuts != null)
            {
                foreach (var keepout in newRev.objECAD.Boards[0].TestPKeepOuts)
                {
                    this.GetNotesFromExistingRev(keepout, existingRev);
                }
            }
            if (newRev.objECAD.Boards[0].TraceKeepOuts != null)
            {
                foreach (var keepout in newRev.objECAD.Boards[0].TraceKeepOuts)
                {
                    this.GetNotesFromExistingRev(keepout, existingRev);
                }
            }

            if (newRev.objECAD.Boards[0].ViaKeepOuts != null)
            {
                foreach (var keepout in newRev.objECAD.Boards[0].ViaKeepOuts)
                {
                    this.GetNotesFromExistingRev(keepout, existingRev);
                }
            }
            if (newRev.objECAD.Boards[0].NonPlatedHoles != null)
            {
                foreach (clsHole newObj in newRev.objECAD.Boards[0].NonPlatedHoles)
                {
                    this.GetNotesFromExistingRev(newObj, existingRev);
                }
            }
            if (newRev.objECAD.Boards[0].PlatedHoles != null)
            {
                foreach (clsHole newObj in newRev.objECAD.Boards[0].PlatedHoles)
                {
                    this.GetNotesFromExistingRev(newObj, existingRev);
                }
            }
            if (newRev.objECAD.Boards[0].Components != null)
            {
                foreach (clsComponent comp in newRev.objECAD.Boards[0].Components)
                {
                    this.GetNotesFromExistingRev(comp, existingRev);
                }
            }
        }

        /// <summary>
        /// Finds a component in a rev
        /// </summary>
        /// <param name="comp"></param>
        /// <param name="rev"></param>
        /// <returns></returns>
        public clsBaseComponent FindComponentInRev(clsBaseComponent comp, clsRevision rev)
        {
            // The component type selects which collection on the first board of rev is searched.
            // Types without a case leave the table null, so the method returns null for them.
            clsBaseComponent[] tableOfComps = null;
            clsBaseComponent ret = null;
            if (comp is null || rev is null)
            {
                return null;
            }
            if (rev.objECAD.Boards is null)
            {
                return null;
            }
            switch (comp.Type)
            {
                case clsBaseComponent.ComponentType.BOARD: //2
                    // A board needs no search, because each revision here is treated as having its
                    // board at index 0.
                    return rev.objECAD.Boards[0];
                case clsBaseComponent.ComponentType.CompKeepIn: //6
                    tableOfComps = rev.objECAD.Boards[0].CompKeepIns;
                    break;
                case clsBaseComponent.ComponentType.CompKeepOut: //8
                    tableOfComps = rev.objECAD.Boards[0].CompKeepOuts;
                    break;
                case clsBaseComponent.ComponentType.BSurface: //3
                case clsBaseComponent.ComponentType.TSurface: //4
                    // Bottom- and top-surface components are both looked up in the same Components
                    // collection.
                    tableOfComps = rev.objECAD.Boards[0].Components;
                    break;
                case clsBaseComponent.ComponentType.HoleKeepOut:  //13
                    tableOfComps = rev.objECAD.Boards[0].HoleKeepOuts;
                    break;
                case clsBaseComponent.ComponentType.NonPlatedHole:  //18
                    tableOfComps = rev.objECAD.Boards[0].NonPlatedHoles;
                    break;
                case clsBaseComponent.ComponentType.OtherOutline: //14
                    tableOfComps = rev.objECAD.Boards[0].OtherOutlines;
                    break;
                case clsBaseComponent.ComponentType.PHole: //19
                    tableOfComps = rev.objECAD.Boards[0].PlatedHoles;
                    break;
                case clsBaseComponent.ComponentType.RouteKeepIn: //5
                    tableOfComps = rev.objECAD.Boards[0].RouteKeepIns;
                    break;
                case clsBaseComponent.ComponentType.RouteKeepOut: //7
                    tableOfComps = rev.objECAD.Boards[0].RouteKeepOuts;
                    break;
                case clsBaseComponent.ComponentType.SilkKeepOut: //12
                    tableOfComps = rev.objECAD.Boards[0].SilkKeepOuts;
                    break;
                case clsBaseComponent.ComponentType.TestPKeepOut: //11
                    tableOfComps = rev.objECAD.Boards[0].TestPKeepOuts;
                    break;
                case clsBaseComponent.ComponentType.TraceKeepOut: //10
                    tableOfComps = rev.objECAD.Boards[0].TraceKeepOuts;
                    break;
                case clsBaseComponent.ComponentType.ViaKeepOut:
                    tableOfComps = rev.objECAD.Boards[0].ViaKeepOuts;
                    break;
            }
            // Each element is tested for an ID match and then for a name match within the same
            // iteration, so the first element that matches either way wins. For example, searching
            // for ID "A" and name "R1" in [ID "B" named "R1", ID "A"] returns the first element.
            if (tableOfComps != null)
            {
                foreach (clsBaseComponent newComp in tableOfComps)
                {
                    // Match on the ID first
                    if (newComp.ID == comp.ID && !string.IsNullOrEmpty(comp.ID))
                    {
                        ret = newComp;
                        break;
                    }
                    // Otherwise match on the name, and the part number if there is one
                    if (comp.Name == newComp.Name && !string.IsNullOrEmpty(comp.Name))
                    {
                        // When the searched component has a part number, a name match with a
                        // different part number is skipped and the scan continues. Without a part
                        // number, the name alone is enough.
                        if (!string.IsNullOrEmpty(comp.PartNumber))
                        {
                            if (comp.PartNumber != newComp.PartNumber)
                            {
                                continue;
                            }
                        }
                        ret = newComp;
                        break;
                    }
                }
            }
            return ret;
        }

        /// <summary>
        /// Updates the notes on a rev
        /// </summary>
        /// <param name="comp"></param>
        /// <param name="rev"></param>
        /// <returns></returns>
        public void SetNotesToRev(clsBaseComponent[] comps, clsRevision rev)
        {
            // Notes are pushed from comps into the matching instances of rev. Only non-empty
            // change and response notes overwrite, so an empty note in the source keeps the
            // revision's existing text.
            clsBaseComponent existingComp = null;
            clsInstance matchingInst = null;
            if (comps != null)
            {
                foreach (clsBaseComponent comp in comps)
                {
                    existingComp = this.FindComponentInRev(comp, rev);
                    if (existingComp != null)
                    {
                        if (comp.Instances != null)
                        {
                            foreach (clsInstance inst in comp.Instances)
                            {
                                matchingInst = this.FindInstance(inst, existingComp.Instances);
                                if (matchingInst != null)
                                {
                                    if (!string.IsNullOrEmpty(inst.EDMDChangeNote))
                                    {
                                        matchingInst.EDMDChangeNote = inst.EDMDChangeNote;
                                    }
                                    // Mechanical Response Note
                                    if (!string.IsNullOrEmpty(inst.EDMDResponseNote))
                                    {
                                        matchingInst.EDMDResponseNote = inst.EDMDResponseNote;
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Updates a component's notes from the existing rev
        /// </summary>
        /// <param name="comp"></param>
        /// <param name="existingRev"></param>
        /// <returns></returns>
        public void GetNotesFromExistingRev(clsBaseComponent newComp, clsRevision existingRev)
        {
            // This is the opposite direction to SetNotesToRev: the existing revision's change note
            // is copied onto the new component's matching instances, even when that note is empty,
            // and response notes are not copied.
            clsBaseComponent existingComp = null;
            clsInstance matchingInst = null;
            if (newComp is null || existingRev is null)
            {
                return;
            }
            existingComp = this.FindComponentInRev(newComp, existingRev);
            if (existingComp != null)
            {
                // Boards are not matched instance by instance; only the first instance's change
                // note is carried over, and the method returns right after.
                if (existingComp.Type == clsBaseComponent.ComponentType.BOARD)
                {
                    if ((newComp.Instances != null && existingComp.Instances is not null))
                    {
                        newComp.Instances[0].EDMDChangeNote = existingComp.Instances[0].EDMDChangeNote;
                    }
                    return;
                }
                if (newComp.Instances != null)
                {
                    foreach (clsInstance newInst in newComp.Instances)
                    {
                        matchingInst = this.FindInstance(newInst, existingComp.Instances);
                        if (matchingInst != null)
                        {
                            newInst.EDMDChangeNote = matchingInst.EDMDChangeNote;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Maps the body's schema version to a source format. Any version without its own case
        /// falls back to UDT_V70, the same as v20.
        /// </summary>
        private clsECADRevisions.eSourceFormat GetSourceFormat()
        {
            switch (version)
            {
                case Namespaces.EDMDSchemaVersion.v12: return clsECADRevisions.eSourceFormat.UDT_V600;
                case Namespaces.EDMDSchemaVersion.v20: return clsECADRevisions.eSourceFormat.UDT_V70;
                case Namespaces.EDMDSchemaVersion.v30: return clsECADRevisions.eSourceFormat.UDT_V80;
                default: return clsECADRevisions.eSourceFormat.UDT_V70;
            }
        }

        /// <summary>
        /// Reads the file line by line and stops at the first line containing className, compared
        /// case-sensitively. A missing file returns false without opening anything.
        /// </summary>
        private bool CheckForAltiumFile(string FilenameIn, string className)
        {
            if (!File.Exists(FilenameIn))
            { return false; }

            StreamReader srTarget = new System.IO.StreamReader(FilenameIn);
            string line = "";
            bool ret = false;
            while (!srTarget.EndOfStream)
            {
                line = srTarget.ReadLine();
                // Empty lines are skipped before the substring test.
                if (line != "")
                {
                    if (line.Contains(className))
                    {
                        ret = true;
                        break;
                    }
                }
            }
            srTarget.Close();
            srTarget.Dispose();
            return ret;
        }
        /// <summary>
        /// Same line scan as CheckForAltiumFile, except that systemName is matched
        /// case-insensitively.
        /// </summary>
        private bool CheckForMentorFile(string FilenameIn, string systemName)
        {
            if (!File.Exists(FilenameIn))
            { return false; }

            StreamReader srTarget = new System.IO.StreamReader(FilenameIn);
            string line = "";
            bool ret = false;
            while (!srTarget.EndOfStream)
            {
                line = srTarget.ReadLine();
                if (line != "")
                {
                    if (line.IndexOf(systemName, StringComparison.InvariantCultureIgnoreCase) != -1)
                    {
                        ret = true;
                        break;
                    }
                }
            }
            srTarget.Close();
            srTarget.Dispose();
            return ret;
        }

        #endregion
    }
}
