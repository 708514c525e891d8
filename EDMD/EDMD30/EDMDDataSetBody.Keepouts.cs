using System;
using belbeLor;
using cwUDTDEF;

namespace EDMD30
{
    public partial class EDMDDataSetBody : EDMDBase
    {

        /// <summary>
        /// Exports every keepin and keepout list on the board. In a non-baseline export each entry
        /// is written twice: first into its OLD section with flag 0, then into its current section
        /// with the status flag.
        /// </summary>
        public void FromUDTKeepouts(cwUDTDEF.clsBoard brd,
                                    EDMDItem brdAssyItem, UnitsEnum units, AngularUnitsEnum angUnits,
                                    bool baseLine, string scope,
                                    ref EDMDChanges changes, EDMDMain.EDMDBoardInfo objBI) {
            // 0 is a baseline export. 1 marks instances as Apply Modified Reject or Apply Added.
            int flag = 0; // set the status flag for if the component instance is a modified Reject or
            // an Add

            if (changes == null && baseLine == false) {
                // A change record is only needed when tracking changes. A baseline export leaves a
                // null changes reference as it is.
                changes = new EDMDChanges();
            }
            if (baseLine == false) {
                flag = 1;   // Apply Modified Reject or Apply Added flag
            }

            // Each keepin/keepout list may be null and is then skipped. The same pattern repeats
            // for every list below, with only the section tag changing.
            if (brd.RouteKeepIns != null) {

                foreach (cwUDTDEF.clsKeepout cko in brd.RouteKeepIns) {
                    // only add keepins if they have instances. Some components contain dummy
                    // instances from instance filters and connector filters that are not actually instances
                    if (HasUnfilteredInstances(cko.Instances))
                    {
                        // If the flag is 0 then the UDT should export all Instances remaining in it.
                        // If the component has a Modified Reject, then the component will be
                        // exported with the flag = 1, When it is exported the remaining instances in the UDT
                        // are the modified rejected instances.
                        // When the Modified Reject instance is exported it must not be in the OLD section.
                        // The UDT has to be checked for all the removed instances and the instance names of
                        // these
                        // instances must be added to the OLD section in the component.
                        // This is becasue each instance will be changed after it has been added - as an EDMD
                        // instance with a status of Changed. As the Apply Modified Reject has not yet been
                        // applied.

                        // Need to add every component twice - once when it is a standard modified
                        // component to set all the INCHANGE sections to Changed in the EDMD Component
                        // and if the component has had a Modified reject then need to add the modified
                        // component instances to the correct part of the component.

                        if (baseLine == false)
                            AddItem(cko, cko, ref brdAssyItem, units, angUnits, baseLine, 
                                scope, "OLDRKI", objBI, 0, true, ref changes);

                        // Of all the lists, only route keepins pass the board info through. The
                        // other lists pass null.
                        AddItem(cko, cko, ref brdAssyItem, units, angUnits, baseLine, scope, 
                            "RKI", objBI, flag, ref changes);
                    }
                }
            }

            if (brd.CompKeepIns != null) {
                foreach (cwUDTDEF.clsKeepout cko in brd.CompKeepIns) {
                    // only add keepins if they have instances. Some components contain dummy
                    // instances from instance filters and connector filters that are not actually instances
                    if (HasUnfilteredInstances(cko.Instances))
                    {
                        // If the flag is 0 then the UDT should export all Instances remaining in it.
                        // If the component has a Modified Reject, then the component will be
                        // exported with the flag = 1, When it is exported the remaining instances in the UDT
                        // are the modified rejected instances.
                        // When the Modified Reject instance is exported it must not be in the OLD section.

                        // The UDT has to be checked for all the removed instances and the instance names of
                        // these instances must be added to the OLD section in the component. This is becasue
                        // each instance will be changed after it has been added - as an EDMD instance with
                        // a status of Changed. As the Apply Modified Reject has not yet been applied.

                        // Need to add every component twice - once when it is a standard modified component
                        // to set all the INCHANGE sections to Changed in the EDMD Component and if the
                        // component has had a Modified reject then need to add the modified component
                        // instances to the correct part of the component.

                        if (baseLine == false)
                            AddItem(cko, cko, ref brdAssyItem, units, angUnits, baseLine, scope, 
                                            "OLDCKI", null, 0, true, ref changes);

                        AddItem(cko, cko, ref brdAssyItem, units, angUnits, baseLine, scope, 
                            "CKI", null, flag, ref changes);
                    }
                }
            }

            if (brd.RouteKeepOuts != null) {
                foreach (cwUDTDEF.clsKeepout cko in brd.RouteKeepOuts) {
                    // only add keepouts if they have instances. Some components contain dummy
                    // instances from instance filters and connector filters that are not actually instances
                    if (HasUnfilteredInstances(cko.Instances))
                    {
                        // If the flag is 0 then the UDT should export all Instances remaining in it.
                        // If the component has a Modified Reject, then the component will be
                        // exported with the flag = 1, When it is exported the remaining instances in the UDT
                        // are the modified rejected instances.
                        // When the Modified Reject instance is exported it must not be in the OLD section.

                        // The UDT has to be checked for all the removed instances and the instance names of
                        // these instances must be added to the OLD section in the component. This is becasue
                        // each instance will be changed after it has been added - as an EDMD instance with
                        // a status of Changed. As the Apply Modified Reject has not yet been applied.

                        // Need to add every component twice - once when it is a standard modified component
                        // to set all the INCHANGE sections to Changed in the EDMD Component and if the
                        // component has had a Modified reject then need to add the modified component
                        // instances to the correct part of the component.

                        if (baseLine == false)
                            AddItem(cko, cko, ref brdAssyItem, units, angUnits, baseLine, scope, 
                                            "OLDRKO", null, 0, true, ref changes);

                        AddItem(cko, cko, ref brdAssyItem, units, angUnits, baseLine, scope, 
                            "RKO", null, flag, ref changes);
                    }
                }
            }

            if (brd.CompKeepOuts != null) {
                foreach (cwUDTDEF.clsKeepout cko in brd.CompKeepOuts) {
                    // only add keepouts if they have instances. Some components contain dummy
                    // instances from instance filters and connector filters that are not actually instances
                    if (HasUnfilteredInstances(cko.Instances))
                    {
                        // If the flag is 0 then the UDT should export all Instances remaining in it.
                        // If the component has a Modified Reject, then the component will be
                        // exported with the flag = 1, When it is exported the remaining instances in the UDT
                        // are the modified rejected instances.
                        // When the Modified Reject instance is exported it must not be in the OLD section.

                        // The UDT has to be checked for all the removed instances and the instance names of
                        // these instances must be added to the OLD section in the component. This is becasue
                        // each instance will be changed after it has been added - as an EDMD instance with
                        // a status of Changed. As the Apply Modified Reject has not yet been applied.

                        // Need to add every component twice - once when it is a standard modified component
                        // to set all the INCHANGE sections to Changed in the EDMD Component and if the
                        // component has had a Modified reject then need to add the modified component
                        // instances to the correct part of the component.

                        if (baseLine == false)
                            AddItem(cko, cko, ref brdAssyItem, units, angUnits, baseLine, scope, 
                                            "OLDCKO", null, 0, true, ref changes);

                        AddItem(cko, cko, ref brdAssyItem, units, angUnits, baseLine, scope,
                            "CKO", null, flag, ref changes);
                    }
                }
            }

            if (brd.ViaKeepOuts != null) {
                foreach (cwUDTDEF.clsKeepout cko in brd.ViaKeepOuts) {
                    // only add keepouts if they have instances. Some components contain dummy
                    // instances from instance filters and connector filters that are not actually instances
                    if (HasUnfilteredInstances(cko.Instances))
                    {
                        // If the flag is 0 then the UDT should export all Instances remaining in it.
                        // If the component has a Modified Reject, then the component will be
                        // exported with the flag = 1, When it is exported the remaining instances in the UDT
                        // are the modified rejected instances.
                        // When the Modified Reject instance is exported it must not be in the OLD section.

                        // The UDT has to be checked for all the removed instances and the instance names of
                        // these instances must be added to the OLD section in the component. This is becasue
                        // each instance will be changed after it has been added - as an EDMD instance with
                        // a status of Changed. As the Apply Modified Reject has not yet been applied.

                        // Need to add every component twice - once when it is a standard modified component
                        // to set all the INCHANGE sections to Changed in the EDMD Component and if the
                        // component has had a Modified reject then need to add the modified component
                        // instances to the correct part of the component.

                        if (baseLine == false)
                            AddItem(cko, cko, ref brdAssyItem, units, angUnits, baseLine, scope, 
                                            "OLDVKO", null, 0, true, ref changes);

                        AddItem(cko, cko, ref brdAssyItem, units, angUnits, baseLine, scope, 
                            "VKO", null, flag, ref changes);
                    }
                }
            }

            if (brd.TraceKeepOuts != null) {
                foreach (cwUDTDEF.clsKeepout cko in brd.TraceKeepOuts) {
                    // only add keepouts if they have instances. Some components contain dummy
                    // instances from instance filters and connector filters that are not actually instances
                    if (HasUnfilteredInstances(cko.Instances))
                    {
                        // If the flag is 0 then the UDT should export all Instances remaining in it.
                        // If the component has a Modified Reject, then the component will be
                        // exported with the flag = 1, When it is exported the remaining instances in the UDT
                        // are the modified rejected instances.
                        // When the Modified Reject instance is exported it must not be in the OLD section.

                        // The UDT has to be checked for all the removed instances and the instance names of
                        // these instances must be added to the OLD section in the component. This is becasue
                        // each instance will be changed after it has been added - as an EDMD instance with
                        // a status of Changed. As the Apply Modified Reject has not yet been applied.

                        // Need to add every component twice - once when it is a standard modified component
                        // to set all the INCHANGE sections to Changed in the EDMD Component and if the
                        // component has had a Modified reject then need to add the modified component
                        // instances to the correct part of the component.

                        if (baseLine == false)
                            AddItem(cko, cko, ref brdAssyItem, units, angUnits, baseLine, scope, 
                                            "OLDTKO", null, 0, true, ref changes);
                        AddItem(cko, cko, ref brdAssyItem, units, angUnits, baseLine, scope, 
                            "TKO", null, flag, ref changes);

                    }
                }
            }

            if (brd.TestPKeepOuts != null) {
                foreach (cwUDTDEF.clsKeepout cko in brd.TestPKeepOuts) {
                    // only add keepouts if they have instances. Some components contain dummy
                    // instances from instance filters and connector filters that are not actually instances
                    if (HasUnfilteredInstances(cko.Instances))
                    {
                        // If the flag is 0 then the UDT should export all Instances remaining in it.
                        // If the component has a Modified Reject, then the component will be
                        // exported with the flag = 1, When it is exported the remaining instances in the UDT
                        // are the modified rejected instances.
                        // When the Modified Reject instance is exported it must not be in the OLD section.

                        // The UDT has to be checked for all the removed instances and the instance names of
                        // these instances must be added to the OLD section in the component. This is becasue
                        // each instance will be changed after it has been added - as an EDMD instance with
                        // a status of Changed. As the Apply Modified Reject has not yet been applied.

                        // Need to add every component twice - once when it is a standard modified component
                        // to set all the INCHANGE sections to Changed in the EDMD Component and if the
                        // component has had a Modified reject then need to add the modified component
                        // instances to the correct part of the component.

                        if (baseLine == false)
                            AddItem(cko, cko, ref brdAssyItem, units, angUnits, baseLine, scope, 
                                            "OLDTPKO", null, 0, true, ref changes);

                        AddItem(cko, cko, ref brdAssyItem, units, angUnits, baseLine, scope, 
                            "TPKO", null, flag, ref changes);
                    }
                }
            }

            if (brd.SilkKeepOuts != null) {
                foreach (cwUDTDEF.clsKeepout cko in brd.SilkKeepOuts) {
                    // only add keepouts if they have instances. Some components contain dummy
                    // instances from instance filters and connector filters that are not actually instances
                    if (HasUnfilteredInstances(cko.Instances))
                    {
                        // If the flag is 0 then the UDT should export all Instances remaining in it.
                        // If the component has a Modified Reject, then the component will be
                        // exported with the flag = 1, When it is exported the remaining instances in the UDT
                        // are the modified rejected instances.
                        // When the Modified Reject instance is exported it must not be in the OLD section.

                        // The UDT has to be checked for all the removed instances and the instance names of
                        // these instances must be added to the OLD section in the component. This is becasue
                        // each instance will be changed after it has been added - as an EDMD instance with
                        // a status of Changed. As the Apply Modified Reject has not yet been applied.

                        // Need to add every component twice - once when it is a standard modified component
                        // to set all the INCHANGE sections to Changed in the EDMD Component and if the
                        // component has had a Modified reject then need to add the modified component
                        // instances to the correct part of the component.

                        if (baseLine == false)
                            AddItem(cko, cko, ref brdAssyItem, units, angUnits, baseLine, scope, 
                                            "OLDSKO", null, 0, true, ref changes);
                        AddItem(cko, cko, ref brdAssyItem, units, angUnits, baseLine, scope, 
                            "SKO", null, flag, ref changes);
                    }
                }
            }

        }

        /// <summary>
        /// Exports components. It uses the same two-pass rule as the keepouts, but both passes use
        /// the "CMP" tag; only the flag and the extra argument differ.
        /// </summary>
        public void FromUDTComponents(cwUDTDEF.clsBoard brd,
                                    EDMDItem brdAssyItem, UnitsEnum units, AngularUnitsEnum angUnits,
                                    bool baseLine, string scope,
                                    ref EDMDChanges changes) {
            int flag = 0; // set the status flag for if the component instance is a modified Reject or
            // an Add

            if (baseLine == false) {
                flag = 1; // Apply Modified Reject or Apply Added flag
            }

            // Created after the flag is set; the order does not matter, because neither step reads
            // the other.
            if (changes == null && baseLine == false) {
                changes = new EDMDChanges();
            }
            if (brd.Components != null) {
                foreach (cwUDTDEF.clsComponent cmp in brd.Components) {
                    // only add components if they have instances. Some components contain dummy
                    // instances from instance filters and connector filters that are not actually instances
                    if (HasUnfilteredInstances(cmp.Instances))
                    {
                        // If the flag is 0 then the UDT should export all Instances remaining in it. If the
                        // component has a Modified Reject, then the component will be exported with the
                        // flag = 1, When it is exported the remaining instances in the UDT are the modified
                        // rejected instances. When the Modified Reject instance is exported it must not be
                        // in the OLD section.
                        // The UDT has to be checked for all the removed instances and the instance names of
                        // these instances must be added to the OLD section in the component. This is becasue
                        // each instance will be changed after it has been added - as an EDMD instance with
                        // a status of Changed. As the Apply Modified Reject has not yet been applied.
                        // Need to add every component twice - once when it is a standard modified component
                        // to set all the INCHANGE sections to Changed in the EDMD Component and if the
                        // component has had a Modified reject then need to add the modified component
                        // instances to the correct part of the component.

                        if (baseLine == false)
                            AddItem(cmp, cmp, ref brdAssyItem, units, angUnits, baseLine, scope, 
                                        "CMP", null, 0, true, ref changes);
                        AddItem(cmp, cmp, ref brdAssyItem, units, angUnits, baseLine, scope, 
                            "CMP", null, flag, ref changes);
                    }
                }
            }
        }

        /// <summary>
        /// Builds keepin/keepout records from the dataset, marking each instance as added, changed
        /// or deleted against the previous revisions. Returns null when nothing qualifies.
        /// </summary>
        public cwUDTDEF.clsKeepout[] ToUDTKeepout(EDMDMain.EDMDBoardInfo boardInfo, cwUDTDEF.clsECADRevisions prevRevs, ref cwUDTDEF.clsImportError[] importErrs) {

            // The latest revisions of the items. A shape found only in the full item list belongs
            // to an item that has since been removed.
            EDMDItem[] items = GetLatestItems(mChanges == null, this.Items());

            EDMDItem item;
            EDMDCompositeCurve[] compCurves;
            EDMDCurveSet2d curveSet;
            EDMDItemInstance[] itemInstances;
            cwUDTDEF.clsKeepout keepout = null;
            cwUDTDEF.clsBaseGeometry prevShape = null;
            cwUDTDEF.clsKeepout[] keepouts = null;
            cwUDTDEF.clsInstance udtInstance;
            cwUDTDEF.clsInstance prevInstance;

            bool deleted = false;
            bool instanceDeleted;
            int cnt = 0;
            int inum = 0;

            if (KeepIns() != null) {
                foreach (EDMDKeepIn ki in KeepIns()) {
                    // Stays true unless a deleted item still has an instance that is not marked
                    // deleted. A record whose item is not deleted is therefore always kept.
                    instanceDeleted = true;
                    deleted = false;
                    item = GetItemByShapeId(ki.id, items);
                    // Not among the latest items: fall back to the full list and treat the item as
                    // deleted.
                    if (item == null) {
                        item = GetItemByShapeId(ki.id, this.Items());
                        deleted = true;
                    }

                    if (item != null) {
                        curveSet = GetDefiningShape(GetShapeById(ki.ShapeElement));
                        compCurves = GetCompositeCurves(curveSet);
                        itemInstances = GetItemInstancesByItemName(item.id, this.Items());
                        itemInstances = GetLatestInstances(itemInstances);

                        // The default name counts every keepin that has an item, e.g. "KeepIn 1",
                        // "KeepIn 2", even when it has no curves.
                        inum += 1;
                        if (compCurves != null) {
                            keepout = GetKeepoutFromCurves(compCurves, ki.ToUDTGeometryType(), ki.ToUDTKeepoutType(), "KeepIn " + inum.ToString(), false);

                            // Get the Min and Max from the first defining shape??
                            // it appears that although the min and max appear to be defined for every item,
                            // they are not they value is the same as defined in the first DS Shape for the item
                            // turns out the board outline item also has its min and max values
                            // defined inGEOM, it just doesn't say that it does.
                            keepout.Shape.Extrusions[0].zMax = EDMDBase.ConvertUnits(StringToDouble(curveSet.UpperBound.Value), mUnits, UnitsEnum.Metric);
                            // Bounds come from the defining curve set and are converted to metric,
                            // so later checks on these values see metric units.
                            keepout.Shape.Extrusions[0].zMin = EDMDBase.ConvertUnits(StringToDouble(curveSet.LowerBound.Value), mUnits, UnitsEnum.Metric);


                            // use module as owner if there is one
                            keepout.Owner = GetUDTOwner(item.Identifier.SystemScope);

                            if (itemInstances != null) {
                                foreach (EDMDItemInstance itemInstance in itemInstances) {
                                    // Set the OnTop property to match the setting of the shape?
                                    // this isn't necessary as cwBB ignores the Ontop flag for keepins
                                    // and sets on to the sign of the upperbounds, but to get the ReportType right its necessary
                                    udtInstance = keepout.AddInstance();
                                    // The sign of the upper bound decides top or bottom: 0 or
                                    // above counts as top.
                                    udtInstance.OnTop = StringToDouble(curveSet.UpperBound.Value) >= 0;

                                    udtInstance.ID = itemInstance.InstanceName.ObjectName;
                                    udtInstance.EDMDAssemblyID = GetItemByInstance(itemInstance, this.Items()).Identifier.Number;
                                    keepout.Name = udtInstance.ID;     // For EDMD - use the ID name as the name
                                    if (!string.IsNullOrEmpty(ki.Name))
                                        keepout.Name = ki.Name; // For EDMD - use the ID name as the name unless its been over ridden
                                    udtInstance.Status = itemInstance.GetStatus(this.Items(), ref hasRejections, mChanges);
                                    // Also fills prevShape when the instance was found in a
                                    // previous revision.
                                    prevInstance = FindInstanceInPreviousRevision(boardInfo, keepout.Type, udtInstance, prevRevs, ref prevShape);
                                    // Without previous revisions there is nothing to compare
                                    // against, so every instance is unchanged.
                                    if (prevRevs == null) {
                                        udtInstance.Changed = cwUDTDEF.clsInstance.InstanceChanged.chgNoChanged;
                                    }
                                    else {
                                        if (prevInstance == null) {
                                            udtInstance.Changed = cwUDTDEF.clsInstance.InstanceChanged.chgAdded;
                                        }
                                        else {
                                            if (IsInstanceDeleted(udtInstance))
                                                udtInstance.Changed = cwUDTDEF.clsInstance.InstanceChanged.chgDeleted;
                                            else {
                                                // A response copies the state recorded in the
                                                // previous revision instead of forcing Modified.
                                                if (IsResponse()) {
                                                    // when an export is a response, MODIFIED
                                                    // status should be equal to the responses STATUS,
                                                    // this will lead to an instance with checks review and change but not resolves being
                                                    // Changed, and one with checks review and change AND resolves being same,
                                                    // or one with checks review change `with resolves again being added etc
                                                    udtInstance.Changed = prevInstance.Changed;
                                                }
                                                else
                                                    udtInstance.Changed = cwUDTDEF.clsInstance.InstanceChanged.chgModified;
                                            }
                                        }
                                    }
                                    // if the item is deleted, only write it when all the instances
                                    // defined by the item are deleted
                                    if (deleted && udtInstance.Changed != cwUDTDEF.clsInstance.InstanceChanged.chgDeleted)
                                        instanceDeleted = false;


                                    // shape names should always
                                    // be the same for udt keepouts
                                    keepout.Shape.Extrusions[0].Name = udtInstance.ID;

                                    // Written on every pass. With several instances, the last
                                    // instance's ID and routing layer are the ones left on the
                                    // shared shape.
                                    keepout.Shape.Extrusions[0].ExtrudeType = cwUDTDEF.clsExtrusion.enmExtrudeType.ET_MEDIAN;

                                    keepout.RoutingLayerType = itemInstance.GetRoutingLayer();

                                    // Taken before the shape position is reset to zero below, so
                                    // the instance keeps the real offset.
                                    udtInstance.Xpos = keepout.Shape.Xpos;
                                    udtInstance.Ypos = keepout.Shape.Ypos;
                                    udtInstance.Owner = GetUDTOwner(item.Identifier.SystemScope);


                                    // Recorded in the class field. Only the last instance
                                    // processed leaves its value there.
                                    if (mChanges != null)
                                        revStatus = itemInstance.GetParent().GetRevisionStatus(this.Items());                    

                                    if (prevShape != null)
                                    {
                                        // An extrusion with no line segments borrows the previous
                                        // revision's geometry.
                                        if (keepout.Shape.Extrusions[0].nLineSegments == 0)
                                            keepout.Shape = prevShape;
                                        if (udtInstance.Changed == cwUDTDEF.clsInstance.InstanceChanged.chgModified) {
                                            // The offset is previous minus current. For example, a
                                            // previous X of 10 and a current X of 7 gives 3.
                                            udtInstance.dLocation.Xpos = prevInstance.Xpos - udtInstance.Xpos;
                                            udtInstance.dLocation.Ypos = prevInstance.Ypos - udtInstance.Ypos;
                                        }
                                    }

                                    // The layer is only set when the stratum name resolves.
                                    // Otherwise the instance keeps its default layer.
                                    EDMDStratum stratum = GetStratumFromName(itemInstance.GetStratumName());
                                    if (stratum != null)
                                        udtInstance.Location.layer = stratum.GetLayerNo();
                                }
                            }

                            // Always set Keepout X and Y pos to Zero
                            // For P-CAD this is ok as well, it doesnt have to reset the instances
                            // offsets. Actually all keepouts are at 0,0 anyway
                            keepout.Shape.Xpos = 0;
                            // The position now lives on the instances, so the shape itself sits at
                            // the origin.
                            keepout.Shape.Ypos = 0;

                        }// end if compCurves <> 0

                        // Keepin records are appended here, only when curves were found.
                        if (instanceDeleted && compCurves != null) // record must be added to the udt
                        {
                            cnt += 1;
                            // The array grows by one per record, so its length always equals cnt.
                            Array.Resize(ref keepouts, cnt);
                            keepouts[cnt - 1] = keepout;
                        }

                    }

                }
            }


            // Keepout numbering restarts, so the default names run "KeepOut 1", "KeepOut 2"
            // independently of the keepins.
            inum = 0; // if we do the keepins and keepouts zero will repeat
            if (KeepOuts() != null) {
                foreach (EDMDKeepOut ki in KeepOuts()) {
                    instanceDeleted = true;
                    deleted = false;
                    item = GetItemByShapeId(ki.id, items);
                    if (item == null) {
                        item = GetItemByShapeId(ki.id, this.Items());
                        deleted = true;
                    }
                    if (item != null) {
                        curveSet = GetDefiningShape(GetShapeById(ki.ShapeElement));
                        compCurves = GetCompositeCurves(curveSet);
                        itemInstances = GetItemInstancesByItemName(item.id, this.Items());
                        itemInstances = GetLatestInstances(itemInstances);
                        inum += 1;
                        if (compCurves != null) {

                            // Same rules as the keepins above. The differences are the OnTop
                            // handling and where the record is appended.
                            keepout = GetKeepoutFromCurves(compCurves, ki.ToUDTGeometryType(), ki.ToUDTKeepoutType(), "KeepOut " + inum.ToString(), false);

                            // Get the Min and Max from the first defining shape??
                            // it appears that although the min and max appear to be defined for every item,
                            // they are not they value is the same as defined in the first DS Shape for the item
                            // turns out the board outline item also has its min and max values
                            // defined in GEOM, it just doesn't say that it does.
                            keepout.Shape.Extrusions[0].zMax = EDMDBase.ConvertUnits(StringToDouble(curveSet.UpperBound.Value), mUnits, UnitsEnum.Metric);
                            keepout.Shape.Extrusions[0].zMin = EDMDBase.ConvertUnits(StringToDouble(curveSet.LowerBound.Value), mUnits, UnitsEnum.Metric);
                            keepout.Owner = GetUDTOwner(item.Identifier.SystemScope);


                            if (itemInstances != null) {
                                foreach (EDMDItemInstance itemInstance in itemInstances) {
                                    udtInstance = keepout.AddInstance();
                                    udtInstance.OnTop = StringToDouble(curveSet.UpperBound.Value) >= 0;
                                    udtInstance.ID = itemInstance.InstanceName.ObjectName;
                                    udtInstance.EDMDAssemblyID = GetItemByInstance(itemInstance, this.Items()).Identifier.Number;
                                    keepout.Name = udtInstance.ID;     // For EDMD - use the ID name as the name
                                    if (!string.IsNullOrEmpty(ki.Name))
                                        keepout.Name = ki.Name; // For EDMD - use the ID name as the name unless its been over ridden

                                    udtInstance.Status = itemInstance.GetStatus(this.Items(), ref hasRejections, mChanges);
                                    prevInstance = FindInstanceInPreviousRevision(boardInfo, keepout.Type, udtInstance, prevRevs, ref prevShape);
                                    if (prevRevs == null) {
                                        udtInstance.Changed = cwUDTDEF.clsInstance.InstanceChanged.chgNoChanged;
                                    }
                                    else {
                                        if (prevInstance == null) {
                                            udtInstance.Changed = cwUDTDEF.clsInstance.InstanceChanged.chgAdded;
                                        }
                                        else {
                                            if (IsInstanceDeleted(udtInstance))
                                                udtInstance.Changed = cwUDTDEF.clsInstance.InstanceChanged.chgDeleted;
                                            else {
                                                if (IsResponse()) {
                                                    // when an export is a response, MODIFIED
                                                    // status should be equal to the responses STATUS,
                                                    // this will lead to an instance with checks review and change but not resolves being
                                                    // Changed, and one with checks review and change AND resolves being same,
                                                    // or one with checks review change `with resolves again being added etc
                                                    udtInstance.Changed = prevInstance.Changed;
                                                }
                                                else
                                                    udtInstance.Changed = cwUDTDEF.clsInstance.InstanceChanged.chgModified;
                                            }
                                        }
                                    }
                                    // A deleted item is kept only when every one of its instances
                                    // ends up marked deleted.
                                    if (deleted && udtInstance.Changed != cwUDTDEF.clsInstance.InstanceChanged.chgDeleted)
                                        instanceDeleted = false;


                                    // shape names should always
                                    // be the same for udt keepouts
                                    keepout.Shape.Extrusions[0].Name = udtInstance.ID;

                                    keepout.Shape.Extrusions[0].ExtrudeType = cwUDTDEF.clsExtrusion.enmExtrudeType.ET_MEDIAN;

                                    keepout.RoutingLayerType = itemInstance.GetRoutingLayer();
                                    
                                    udtInstance.Xpos = keepout.Shape.Xpos;
                                    udtInstance.Ypos = keepout.Shape.Ypos;
                                    udtInstance.Owner = GetUDTOwner(item.Identifier.SystemScope);

                                    // cw cannot cope with reading back a location that is set to top
                                    // even if the CUSTOMTESET property is in dthe FROMUDT
                                    if (keepout.RoutingLayerType == cwUDTDEF.clsKeepout.RoutingLayers.KO_NON_INTERSECT)
                                        udtInstance.OnTop = false;
                                    else
                                        udtInstance.OnTop = true;

                                    if (mChanges != null)
                                        revStatus = itemInstance.GetParent().GetRevisionStatus(this.Items());

                                    if (prevShape != null)
                                    {
                                        if (keepout.Shape.Extrusions[0].nLineSegments == 0)
                                            keepout.Shape = prevShape;
                                        if (udtInstance.Changed == cwUDTDEF.clsInstance.InstanceChanged.chgModified) {
                                            udtInstance.dLocation.Xpos = prevInstance.Xpos - udtInstance.Xpos;
                                            udtInstance.dLocation.Ypos = prevInstance.Ypos - udtInstance.Ypos;
                                        }
                                    }
                                }

                            }
                            keepout.Shape.Xpos = 0;
                            keepout.Shape.Ypos = 0;
                            // Keepout records are only appended when curves were found.
                            if (instanceDeleted) // record must be added to the udt
                            {
                                cnt += 1;
                                Array.Resize(ref keepouts, cnt);
                                keepouts[cnt - 1] = keepout;
                            }
                        }



                    }


                }
            }

            return keepouts;
        }

        // eCAD cutouts
        private void ToUDTCutOuts(EDMDMain.EDMDBoardInfo boardInfo, cwUDTDEF.clsBoard brd, cwUDTDEF.clsECADRevisions prevRevs) {
            EDMDCurveSet2d curveSet;
            EDMDCompositeCurve[] compCurves;
            EDMDItem item;
            EDMDItemInstance[] itemInstances = null;

            double flocX = 0;
            double flocY = 0;

            cwUDTDEF.clsBaseGeometry prevShape = null;
            EDMDCircleCenter circle;
            EDMDCartesianPoint circleCenter;
            cwUDTDEF.clsInstance prevInstance = null;

            if (InterStratumFeatures() != null) {

                foreach (EDMDInterStratumFeature isf in InterStratumFeatures()) {
                    // Features with an empty type are ignored. The type comparison is
                    // case-insensitive.
                    if (isf.InterStratumFeatureType != "") {
                        cwUDTDEF.clsBaseComponent.ComponentType holeType;

                        if (isf.InterStratumFeatureType.ToUpper() == "CUTOUT") {
                            holeType = cwUDTDEF.clsBaseComponent.ComponentType.CT_ROUTECUTOUT;
                        }
                        else if (isf.InterStratumFeatureType.ToUpper() == "PLATEDCUTOUT") {
                            holeType = cwUDTDEF.clsBaseComponent.ComponentType.CT_ROUTEPLATEDCUTOUT;
                        }
                        else {
                            // not a cutout at all
                            continue;
                        }
                        item = GetItemByShapeId(isf.id, this.Items());
                        itemInstances = null;

                        if (item != null) {
                            itemInstances = GetItemInstancesByItemName(item.id, this.Items());
                            itemInstances = GetLatestInstances(itemInstances);
                        }

                        // This is null when the current feature has no item.
                        if (itemInstances != null) {
                            foreach (EDMDItemInstance itemInstance in itemInstances) {
                                // Read in metric. These values are also stored as the hole
                                // position below.
                                flocX = itemInstance.GetX(mUnits, UnitsEnum.Metric);
                                flocY = itemInstance.GetY(mUnits, UnitsEnum.Metric);

                                compCurves = null;
                                circle = null;
                                circleCenter = null;

                                if (mChanges != null)
                                    revStatus = itemInstance.GetParent().GetRevisionStatus(this.Items());

                                EDMDShapeElement shpEl = GetShapeById(isf.ShapeElement);
                                curveSet = GetDefiningShape(shpEl);

                                if (curveSet != null) {
                                    compCurves = GetCompositeCurves(curveSet);
                                    circle = GetCircleCentre(curveSet);
                                }

                                // A circle takes priority over composite curves when the curve set
                                // has both.
                                if ((compCurves != null) || (circle != null)) {
                                    if (circle != null)
                                        circleCenter = GetPointById(circle.Center, CartesianPoints());

                                    // The plated flag passed here must agree with the hole type
                                    // set below.
                                    cwUDTDEF.clsHole hole = brd.AddHole(holeType == cwUDTDEF.clsBaseComponent.ComponentType.CT_ROUTEPLATEDCUTOUT);
                                    cwUDTDEF.clsExtrusion extrude = hole.Shape.AddExtrusion();
                                    hole.Type = holeType;            // CutOuts can be CutOuts or Plated Cutouts
                                    extrude.ExtrudeType = cwUDTDEF.clsExtrusion.enmExtrudeType.ET_HOLE;
                                    // get custom name if it exists
                                    foreach (EDMDUserProperty prop in itemInstance.UserProperty) {
                                        // Only the first CustomName property is used.
                                        if (prop.Key.ObjectName == "CustomName") {
                                            hole.customName = prop.GetValue();
                                            break;
                                        }
                                    }

                                    if (circleCenter != null) {
                                        // fix cw bug which is, without setting Ypos and Xpos to 0 this is
                                        // naffed up
                                        circleCenter.ToLineSegment(extrude, circle, 0.0, 0.0, mUnits);
                                    }
                                    else {
                                        ShapeFromCompositeCurves(compCurves, extrude);
                                        double rotation = itemInstance.Transformation.GetRotation(AngularUnitsEnum.Degs);
                                        if (0 != rotation) {
                                            double cx, cy;
                                            cx = cy = 0;
                                            extrude.GetCentre(ref cx, ref cy);
                                            // Polygon cutouts are turned by the instance rotation,
                                            // in degrees, about their own centre. A rotation of
                                            // exactly 0 skips this.
                                            extrude.Rotate(rotation, cx, cy);
                                        }
                                    }

                                    hole.SetId(itemInstance.InstanceName.ObjectName);
                                    hole.Instances[0].ID = itemInstance.InstanceName.ObjectName;
                                    hole.Instances[0].EDMDAssemblyID = GetItemByInstance(itemInstance, this.Items()).Identifier.Number;
                                    hole.Instances[0].Owner = GetUDTOwner(itemInstance.InstanceName.SystemScope);
                                    hole.HoleOwner = hole.Instances[0].Owner;
                                    prevInstance = null;

                                    if (prevRevs == null) {
                                        hole.Instances[0].Changed = cwUDTDEF.clsInstance.InstanceChanged.chgNoChanged;
                                    }
                                    else {
                                        if (IsInstanceDeleted(hole.Instances[0]))
                                            hole.Instances[0].Changed = cwUDTDEF.clsInstance.InstanceChanged.chgDeleted;
                                        else {
                                            // Added is the default. Finding the instance in a
                                            // previous revision upgrades it to Modified below.
                                            hole.Instances[0].Changed = cwUDTDEF.clsInstance.InstanceChanged.chgAdded;
                                            prevInstance = FindInstanceInPreviousRevision(boardInfo, holeType, hole.Instances[0], prevRevs, ref prevShape);
                                        }
                                    }

                                    // prevInstance is reset for each hole and is only
                                    // assigned in the branch above.
                                    if (prevInstance != null) {
                                        hole.Instances[0].Changed = cwUDTDEF.clsInstance.InstanceChanged.chgModified;
                                        // The offset is the previous position minus the current
                                        // position.
                                        hole.Instances[0].dLocation.Xpos = prevInstance.Xpos - flocX;
                                        hole.Instances[0].dLocation.Ypos = prevInstance.Ypos - flocY;
                                    }

                                    hole.Instances[0].Xpos = flocX;
                                    hole.Instances[0].Ypos = flocY;

                                    // set status
                                    hole.Instances[0].Status = itemInstance.GetStatus(this.Items(), ref hasRejections, mChanges);

                                    // use part instead of sketch name.
                                    hole.AssociatedPart = itemInstance.AssociatedPart;
                                    hole.SWSketchId = isf.GetSketchId();

                                    if (mChanges != null) {
                                        // A change note goes out for normal exports and a response
                                        // note for responses. Nothing is written when there are no
                                        // changes.
                                        if (!IsResponse())
                                            // Inter stratum don't have status at instance level
                                            hole.Instances[0].EDMDChangeNote = itemInstance.GetChangeNote(this.Items(), mChanges, false);
                                        else
                                            hole.Instances[0].EDMDResponseNote = itemInstance.GetChangeNote(this.Items(), mChanges, true);
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Finds the board outline item by a TYPE property, falling back to an instance named
        /// BOARDOUTLINE. Returns null when neither is found.
        /// </summary>
        private EDMDItem GetBoardItemFromExpedition() {
            // get all the items that were designated as the board outline

            EDMDItem[] items = GetItemsByInstanceProperty("TYPE", "BOARDOUTLINE", this.Items());

            // there's only ever one item if theres a problem assume its the first one
            if (items == null) // the boardoutline for sd30 is defined by NAME not by TYPE
                items = GetItemsByInstanceName("BOARDOUTLINE", this.Items());

            if (items == null)
                return null;

            // Prefers the first item with a positive sequence number, because the extra items
            // carry sequence 0.
            foreach (EDMDItem item in items) {
                // the items added by flex reference designators dont have a Sequence number
                // 0 so test the sequence number as well
                if (item.Identifier.Sequence > 0)
                    return item;
            }

            // No item has a positive sequence, so the first one is used.
            return items[0];
        }

        /// <summary>
        /// Returns the first non-empty board name attribute found in the external sources. Returns
        /// "" when there is none.
        /// </summary>
        public string GetBoardNameProE() {
            string boardName = "";
            try {
                if (this.ExternalSources() != null) {
                    foreach (EDMDExternalSource extSrc in this.ExternalSources()) {
                        boardName = GetPropertyValueByName("ICMIDX_ATTRIBUTE_NAME", extSrc.UserProperty);
                        if (boardName != "")
                            break;
                    }
                }
            }
            catch { }
            return boardName;
        }

        /// <summary>
        /// Finds the board item by matching an instance Name property to the board name. Returns
        /// null when there is no name or no match.
        /// </summary>
        public EDMDItem GetBoardItemFromProE() {
            EDMDItem boardItem = null;

            string boardName = GetBoardNameProE();

            if (boardName != "") {
                boardItem = GetItemByInstanceProperty("Name", boardName, this.Items());
                if (boardItem != null)
                    this.GetItemById(boardItem.ItemInstance.Item, this.Items());
            }

            return boardItem;
        }

        /// <summary>
        /// Turns a ring of points into composite curves. Runs of plain points become one polyline,
        /// and an arc or circle on a point becomes its own curve. Returns null for null or empty
        /// input.
        /// </summary>
        public EDMDCompositeCurve[] CurvesFromPoints(EDMDCartesianPoint[] points, bool addToDataSet, string prefix,
            double thickness, UnitsEnum units, bool closeLoop, string name) {

            EDMDCompositeCurve[] retComp = null;
            EDMDCompositeCurve comp = null;

            EDMDPolyLine line = null;
            EDMDCartesianPoint currentPoint;
            EDMDCartesianPoint nextPoint;

            bool last = false;

            // An empty prefix falls back to the default "POLYLINE".
            if (prefix == "")
                prefix = "POLYLINE";

            if (points != null) {
                for (int i = 0; i < points.Length; i++) {
                    currentPoint = points[i];
                    if (i < points.Length - 1) {
                        nextPoint = points[i + 1];
                    }
                    else {
                        // The last point wraps to the first point, so the ring is walked as
                        // closed.
                        nextPoint = points[0];
                        last = true;
                    }

                    // Whether the segment is plain depends on the point it ends at, not the one it
                    // starts from.
                    if (nextPoint.GetEndArc() == null && nextPoint.GetCircle() == null) {
                        // normal segment between 2 points

                        if (line == null) {
                            line = new EDMDPolyLine();
                            line.AddPoint(currentPoint.id);
                            line.SetThickness(thickness, units);	// thickness (don't need name as parent composite will)

                            if (name != "")
                                line.Name = name;
                        }

                        // With closeLoop, the first point is repeated at the end. For example,
                        // four points give p0, p1, p2, p3, p0; without closeLoop they give p0
                        // through p3.
                        if (closeLoop || !last)
                            line.AddPoint(nextPoint.id);

                        if (last) {
                            // The polyline always goes into the dataset. The composite only goes
                            // in when addToDataSet is set, but it is always returned.
                            EDMD.Common.AddItem<EDMDPolyLine>(ref this.PolyLine5, line, prefix, true);
                            comp = new EDMDCompositeCurve("COMPOSITECURVE", line.id, name);
                            // End current line
                            line = null;
                            if (addToDataSet)
                                EDMD.Common.AddItem<EDMDCompositeCurve>(ref this.CompositeCurve5, comp, "COMPOSITECURVE", true);
                            EDMD.Common.AddItem<EDMDCompositeCurve>(ref retComp, comp, "", false);
                        }
                    }
                    else {
                        // could have an arc or a cicrcle defined on the point
                        // wrao up any existing lines

                        if (line != null) {
                            // An open polyline is closed off before the arc or circle, so the
                            // curves stay in point order.
                            EDMD.Common.AddItem<EDMDPolyLine>(ref this.PolyLine5, line, prefix, true);

                            comp = new EDMDCompositeCurve("COMPOSITECURVE", line.id, name);
                            // End current line
                            line = null;
                            if (addToDataSet)
                                EDMD.Common.AddItem<EDMDCompositeCurve>(ref this.CompositeCurve5, comp, "COMPOSITECURVE", true);

                            EDMD.Common.AddItem<EDMDCompositeCurve>(ref retComp, comp, "", false);
                        }

                        // flush line out to composite
                        if (nextPoint.GetEndArc() != null) {
                            comp = new EDMDCompositeCurve("COMPOSITECURVE", nextPoint.GetEndArc().id, name);
                            line = null;
                        }
                        else if (nextPoint.GetCircle() != null) {
                            // just wrap up any lines and add it to the composite curve
                            nextPoint.GetCircle().Name = name;
                            comp = new EDMDCompositeCurve("COMPOSITECURVE", nextPoint.GetCircle().id, name);
                            line = null;
                        }
                        if (addToDataSet)
                            EDMD.Common.AddItem<EDMDCompositeCurve>(ref this.CompositeCurve5, comp, "COMPOSITECURVE", true);

                        EDMD.Common.AddItem<EDMDCompositeCurve>(ref retComp, comp, "", false);
                    }
                }
            }

            return retComp;
        }

        /// <summary>
        /// Returns the board thickness from the THICKNESS property of the board outline item. It
        /// tries the first lookup and then the second. Returns 0 when no item or value is found.
        /// </summary>
        public double GetBoardHeight() {
            string boardThickness = "";
            double height = 0;
            EDMDItem item = GetBoardItemFromExpedition();

            if (item == null)
                item = GetBoardItemFromProE();

            if (item != null) {

                boardThickness = GetPropertyValueByName("THICKNESS", item.ItemInstance.UserProperty);
                if (boardThickness != "")
                    height = double.Parse(boardThickness, global::System.Globalization.CultureInfo.InvariantCulture);
            }

            return height;
        }

    }
}
