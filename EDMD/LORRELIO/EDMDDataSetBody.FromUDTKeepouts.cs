/*
 * Turns the first board of a cwUDTDEF revision (or a board passed in) into EDMD items under a
 * board assembly item, for baseline or change messages. Each method walks one or more board
 * collections in a fixed order and skips entries that have no unfiltered instances. For each
 * remaining entry it picks an owner tag and hands the entry to AddItem or AddItem_New with a short
 * type tag. The cwOPTDEF UseNewIDX3Project option chooses between the two; only AddItem_New also
 * receives the layer schema, branch instance and child-item flag. In non-baseline runs an extra
 * item is emitted before the current one, and all calls share one EDMDChanges object that is
 * created on demand.
 */
using System.Xml.Serialization;
using System.Windows.Forms;

namespace LORRELIO
{
    public partial class EDMDDataSetBody : EDMDBase
    {
        /// <summary>
        /// Emits keep-ins and keep-outs for board 0 of objRev in this order: route keep-ins,
        /// component keep-ins, then route, component, via, trace, test-point and silk keep-outs.
        /// Each collection uses the same per-entry steps; only the type tag differs (RKI, CKI, RKO,
        /// CKO, VKO, TKO, TPKO, SKO, with an "OLD" prefix for the earlier item). msgType is
        /// compared with "Change" and "Response" by exact, case-sensitive string equality. Any
        /// other value, including the default "", turns off the response-only lookups.
        /// </summary>
        public void FromUDTKeepouts(ref cwUDTDEF.clsRevision objRev, EDMDItem brdAssyItem, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits, bool baseLine, string scope, ref EDMDChanges changes, string msgType = "")
        {
            // Stays 0 for baseline output unless the condition below raises it; the value is
            // passed to every current-item call as numAdd.
            int posNegMult = 0;

            // Only the first board is read, so Boards must hold at least one entry; any further
            // boards are ignored by this method.
            cwUDTDEF.clsBoard board = objRev.objECAD.Boards[0];
            // The non-short-circuit & still needs both sides true. In a baseline run a null
            // changes stays null and is passed on as null. A non-null changes is reused, so items
            // from earlier calls stay in it.
            if (changes == null & !baseLine) changes = new EDMDChanges();

            // Examples: baseLine=false gives 1 whatever the option or msgType. baseLine=true with
            // the new-project option on and msgType "Change" gives 1. baseLine=true with msgType
            // "Response" or "" gives 0.
            if (!baseLine || (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project && (msgType == "Change")))
                posNegMult = 1;

            // A null collection is skipped whole; an empty one simply runs no iterations.
            if (board.RouteKeepIns != null)
            {
                foreach (cwUDTDEF.clsKeepout routeKeepIn in board.RouteKeepIns)
                {
                    // Entries for which HasUnfilteredInstances is false produce no item at all,
                    // neither the current one nor the OLD one.
                    if (HasUnfilteredInstances(routeKeepIn.Instances))
                    {
                        string objOwner = "";
                        // Only the owner of the first instance is read; owners of later instances
                        // do not affect the tag. MCAD maps to "MCADSYSTEM", ECAD to "ECADSYSTEM",
                        // and any other owner value to "COMMON".
                        if (cwUDTDEF.clsInstance.InstanceOwner.MCAD == routeKeepIn.Instances[0].Owner)
                        {
                            objOwner = "MCADSYSTEM";
                        }
                        else if (routeKeepIn.Instances[0].Owner == cwUDTDEF.clsInstance.InstanceOwner.ECAD)
                        {
                            objOwner = "ECADSYSTEM";
                        }
                        else
                        {
                            objOwner = "COMMON";
                        }

                        // In baseline runs the caller's scope string replaces the owner computed
                        // above, so the owner branch only matters for non-baseline output.
                        if (baseLine) objOwner = scope;
                        // Stays "" unless this is a response about a keep-in marked NEW; for
                        // example, a response about a changed or unchanged keep-in still passes an
                        // empty ecadRef.
                        string changedId = "";
                        if (msgType == "Response")
                        {
                            if (routeKeepIn.Changed == cwUDTDEF.clsInstance.InstanceChanged.NEW)
                            {
                                changedId = GetTransactionIDFromChangesNode(objRev, routeKeepIn);
                            }
                        }
                        EDMDHistoryRecord[] prevHist = null;
                        // History records are looked up for every keepout in a response, whatever
                        // its Changed state; in all other message types prevHist stays null.
                        if (msgType == "Response")
                        {
                            prevHist = GetPreviousHistoryRecordsForKeepout(objRev, routeKeepIn);
                        }

                        // A fresh instance is made for each entry so that data isChildItem writes
                        // into it through ref cannot leak into the next entry.
                        cwUDTDEF.clsInstance branchInstance = new cwUDTDEF.clsInstance();
                        // The board is passed by ref, so isChildItem can replace the local board
                        // reference that the later loops in this method read.
                        bool childItem = isChildItem(ref board, routeKeepIn, ref branchInstance);

                        // The option is read again for every entry rather than once, so all
                        // entries follow whatever value the singleton holds at that moment.
                        if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                        {
                            // Only non-baseline runs emit the OLD-tagged item, and it is always
                            // emitted before the current item. That item gets no numAdd, ecadRef
                            // or prevHist, so it uses AddItem_New's own defaults for those.
                            if (baseLine == false)
                            {
                                AddItem_New(routeKeepIn, routeKeepIn, ref brdAssyItem, units, angUnits, baseLine, objOwner, "OLDRKI", changes: ref changes, schema: ref board.parentobjECAD.Layers, branchInstance: branchInstance, isChildItem: childItem);
                            }
                            // The current item gets posNegMult as numAdd, plus the transaction id
                            // and history gathered above. Both AddItem_New calls share the same
                            // branchInstance and child flag.
                            AddItem_New(routeKeepIn, routeKeepIn, ref brdAssyItem, units, angUnits, baseLine, objOwner, "RKI", changes: ref changes, numAdd: posNegMult, schema: ref board.parentobjECAD.Layers, ecadRef: changedId, prevHist: prevHist, branchInstance: branchInstance, isChildItem: childItem);
                        }
                        else
                        {
                            // The legacy path passes no layer schema, transaction id, history or
                            // branch data. Responses therefore carry none of these when the option
                            // is off.
                            if (baseLine == false)
                            {
                                AddItem(routeKeepIn, routeKeepIn, ref brdAssyItem, units, angUnits, baseLine, objOwner, "OLDRKI", changes: ref changes);
                            }
                            // numAdd is the only extra argument the legacy current-item call
                            // receives compared with its OLD counterpart.
                            AddItem(routeKeepIn, routeKeepIn, ref brdAssyItem, units, angUnits, baseLine, objOwner, "RKI", changes: ref changes, numAdd: posNegMult);
                        }

                    }

                }
            }
            // Component keep-ins follow the route keep-in steps with the tags CKI and OLDCKI.
            if (board.CompKeepIns != null)
            {
                foreach (cwUDTDEF.clsKeepout compKeepIn in board.CompKeepIns)
                {
                    if (HasUnfilteredInstances(compKeepIn.Instances))
                    {
                        string objOwner = "";
                        if (cwUDTDEF.clsInstance.InstanceOwner.MCAD == compKeepIn.Instances[0].Owner)
                        {
                            objOwner = "MCADSYSTEM";
                        }
                        else if (compKeepIn.Instances[0].Owner == cwUDTDEF.clsInstance.InstanceOwner.ECAD)
                        {
                            objOwner = "ECADSYSTEM";
                        }
                        else
                        {
                            objOwner = "COMMON";
                        }

                        if (baseLine) objOwner = scope;
                        string changedId = "";
                        if (msgType == "Response")
                        {
                            if (compKeepIn.Changed == cwUDTDEF.clsInstance.InstanceChanged.NEW)
                            {
                                changedId = GetTransactionIDFromChangesNode(objRev, compKeepIn);
                            }
                        }
                        EDMDHistoryRecord[] prevHist = null;
                        if (msgType == "Response")
                        {
                            prevHist = GetPreviousHistoryRecordsForKeepout(objRev, compKeepIn);
                        }

                        cwUDTDEF.clsInstance branchInstance = new cwUDTDEF.clsInstance();
                        bool childItem = isChildItem(ref board, compKeepIn, ref branchInstance);


                        if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                        {
                            if (baseLine == false)
                            {
                                // Unlike the other OLD calls in this method, this one passes
                                // numAdd: 0 explicitly.
                                AddItem_New(compKeepIn, compKeepIn, ref brdAssyItem, units, angUnits, baseLine, objOwner, "OLDCKI", changes: ref changes, schema: ref board.parentobjECAD.Layers, numAdd: 0, branchInstance: branchInstance, isChildItem: childItem);
                            }
                            AddItem_New(compKeepIn, compKeepIn, ref brdAssyItem, units, angUnits, baseLine, objOwner, "CKI", changes: ref changes, numAdd: posNegMult, schema: ref board.parentobjECAD.Layers, ecadRef: changedId, prevHist: prevHist, branchInstance: branchInstance, isChildItem: childItem);
                        }
                        else
                        {
                            if (baseLine == false)
                            {
                                AddItem(compKeepIn, compKeepIn, ref brdAssyItem, units, angUnits, baseLine, objOwner, "OLDCKI", changes: ref changes);
                            }
                            AddItem(compKeepIn, compKeepIn, ref brdAssyItem, units, angUnits, baseLine, objOwner, "CKI", changes: ref changes, numAdd: posNegMult);
                        }

                    }
                }
            }
            // Route keep-outs follow the same steps with the tags RKO and OLDRKO.
            if (board.RouteKeepOuts != null)
            {
                foreach (cwUDTDEF.clsKeepout routeKpOt in board.RouteKeepOuts)
                {
                    if (HasUnfilteredInstances(routeKpOt.Instances))
                    {
                        string objOwner = "";
                        if (cwUDTDEF.clsInstance.InstanceOwner.MCAD == routeKpOt.Instances[0].Owner)
                        {
                            objOwner = "MCADSYSTEM";
                        }
                        else if (routeKpOt.Instances[0].Owner == cwUDTDEF.clsInstance.InstanceOwner.ECAD)
                        {
                            objOwner = "ECADSYSTEM";
                        }
                        else
                        {
                            objOwner = "COMMON";
                        }

                        if (baseLine) objOwner = scope;
                        string changedId = "";
                        if (msgType == "Response")
                        {
                            if (routeKpOt.Changed == cwUDTDEF.clsInstance.InstanceChanged.NEW)
                            {
                                changedId = GetTransactionIDFromChangesNode(objRev, routeKpOt);
                            }
                        }
                        EDMDHistoryRecord[] prevHist = null;
                        if (msgType == "Response")
                        {
                            prevHist = GetPreviousHistoryRecordsForKeepout(objRev, routeKpOt);
                        }

                        cwUDTDEF.clsInstance branchInstance = new cwUDTDEF.clsInstance();
                        bool childItem = isChildItem(ref board, routeKpOt, ref branchInstance);

                        if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                        {
                            if (baseLine == false)
                            {
                                AddItem_New(routeKpOt, routeKpOt, ref brdAssyItem, units, angUnits, baseLine, objOwner, "OLDRKO", changes: ref changes, schema: ref board.parentobjECAD.Layers, branchInstance: branchInstance, isChildItem: childItem);
                            }
                            AddItem_New(routeKpOt, routeKpOt, ref brdAssyItem, units, angUnits, baseLine, objOwner, "RKO", changes: ref changes, numAdd: posNegMult, schema: ref board.parentobjECAD.Layers, ecadRef: changedId, prevHist: prevHist, branchInstance: branchInstance, isChildItem: childItem);
                        }
                        else
                        {
                            if (baseLine == false)
                            {
                                AddItem(routeKpOt, routeKpOt, ref brdAssyItem, units, angUnits, baseLine, objOwner, "OLDRKO", changes: ref changes);
                            }
                            AddItem(routeKpOt, routeKpOt, ref brdAssyItem, units, angUnits, baseLine, objOwner, "RKO", changes: ref changes, numAdd: posNegMult);
                        }
                    }
                }
            }
            // Component keep-outs follow the same steps with the tags CKO and OLDCKO.
            if (board.CompKeepOuts != null)
            {
                foreach (cwUDTDEF.clsKeepout compKpOt in board.CompKeepOuts)
                {
                    if (HasUnfilteredInstances(compKpOt.Instances))
                    {
                        string objOwner = "";
                        if (cwUDTDEF.clsInstance.InstanceOwner.MCAD == compKpOt.Instances[0].Owner)
                        {
                            objOwner = "MCADSYSTEM";
                        }
                        else if (compKpOt.Instances[0].Owner == cwUDTDEF.clsInstance.InstanceOwner.ECAD)
                        {
                            objOwner = "ECADSYSTEM";
                        }
                        else
                        {
                            objOwner = "COMMON";
                        }

                        if (baseLine) objOwner = scope;
                        string changedId = "";
                        if (msgType == "Response")
                        {
                            if (compKpOt.Changed == cwUDTDEF.clsInstance.InstanceChanged.NEW)
                            {
                                changedId = GetTransactionIDFromChangesNode(objRev, compKpOt);
                            }
                        }
                        EDMDHistoryRecord[] prevHist = null;
                        if (msgType == "Response")
                        {
                            prevHist = GetPreviousHistoryRecordsForKeepout(objRev, compKpOt);
                        }

                        cwUDTDEF.clsInstance branchInstance = new cwUDTDEF.clsInstance();
                        bool childItem = isChildItem(ref board, compKpOt, ref branchInstance);

                        if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                        {
                            if (baseLine == false)
                            {
                                AddItem_New(compKpOt, compKpOt, ref brdAssyItem, units, angUnits, baseLine, objOwner, "OLDCKO", changes: ref changes, schema: ref board.parentobjECAD.Layers, branchInstance: branchInstance, isChildItem: childItem);
                            }
                            AddItem_New(compKpOt, compKpOt, ref brdAssyItem, units, angUnits, baseLine, objOwner, "CKO", changes: ref changes, numAdd: posNegMult, schema: ref board.parentobjECAD.Layers, ecadRef: changedId, prevHist: prevHist, branchInstance: branchInstance, isChildItem: childItem);
                        }
                        else
                        {
                            if (baseLine == false)
                            {
                                AddItem(compKpOt, compKpOt, ref brdAssyItem, units, angUnits, baseLine, objOwner, "OLDCKO", changes: ref changes);
                            }
                            AddItem(compKpOt, compKpOt, ref brdAssyItem, units, angUnits, baseLine, objOwner, "CKO", changes: ref changes, numAdd: posNegMult);
                        }
                    }
                }
            }
            // Via keep-outs follow the same steps with the tags VKO and OLDVKO.
            if (board.ViaKeepOuts != null)
            {
                foreach (cwUDTDEF.clsKeepout viaKpOt in board.ViaKeepOuts)
                {
                    if (HasUnfilteredInstances(viaKpOt.Instances))
                    {
                        string objOwner = "";
                        if (cwUDTDEF.clsInstance.InstanceOwner.MCAD == viaKpOt.Instances[0].Owner)
                        {
                            objOwner = "MCADSYSTEM";
                        }
                        else if (viaKpOt.Instances[0].Owner == cwUDTDEF.clsInstance.InstanceOwner.ECAD)
                        {
                            objOwner = "ECADSYSTEM";
                        }
                        else
                        {
                            objOwner = "COMMON";
                        }

                        if (baseLine) objOwner = scope;
                        string changedId = "";
                        if (msgType == "Response")
                        {
                            if (viaKpOt.Changed == cwUDTDEF.clsInstance.InstanceChanged.NEW)
                            {
                                changedId = GetTransactionIDFromChangesNode(objRev, viaKpOt);
                            }
                        }
                        EDMDHistoryRecord[] prevHist = null;
                        if (msgType == "Response")
                        {
                            prevHist = GetPreviousHistoryRecordsForKeepout(objRev, viaKpOt);
                        }

                        cwUDTDEF.clsInstance branchInstance = new cwUDTDEF.clsInstance();
                        bool childItem = isChildItem(ref board, viaKpOt, ref branchInstance);

                        if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                        {
                            if (baseLine == false)
                            {
                                AddItem_New(viaKpOt, viaKpOt, ref brdAssyItem, units, angUnits, baseLine, objOwner, "OLDVKO", changes: ref changes, schema: ref board.parentobjECAD.Layers, branchInstance: branchInstance, isChildItem: childItem);
                            }
                            AddItem_New(viaKpOt, viaKpOt, ref brdAssyItem, units, angUnits, baseLine, objOwner, "VKO", changes: ref changes, numAdd: posNegMult, schema: ref board.parentobjECAD.Layers, ecadRef: changedId, prevHist: prevHist, branchInstance: branchInstance, isChildItem: childItem);
                        }
                        else
                        {
                            if (baseLine == false)
                            {
                                AddItem(viaKpOt, viaKpOt, ref brdAssyItem, units, angUnits, baseLine, objOwner, "OLDVKO", changes: ref changes);
                            }
                            AddItem(viaKpOt, viaKpOt, ref brdAssyItem, units, angUnits, baseLine, objOwner, "VKO", changes: ref changes, numAdd: posNegMult);
                        }

                    }
                }
            }
            // Trace keep-outs follow the same steps with the tags TKO and OLDTKO.
            if (board.TraceKeepOuts != null)
            {
                foreach (cwUDTDEF.clsKeepout traceKpOt in board.TraceKeepOuts)
                {
                    if (HasUnfilteredInstances(traceKpOt.Instances))
                    {
                        string objOwner = "";
                        if (cwUDTDEF.clsInstance.InstanceOwner.MCAD == traceKpOt.Instances[0].Owner)
                        {
                            objOwner = "MCADSYSTEM";
                        }
                        else if (traceKpOt.Instances[0].Owner == cwUDTDEF.clsInstance.InstanceOwner.ECAD)
                        {
                            objOwner = "ECADSYSTEM";
                        }
                        else
                        {
                            objOwner = "COMMON";
                        }

                        if (baseLine) objOwner = scope;
                        string changedId = "";
                        if (msgType == "Response")
                        {
                            if (traceKpOt.Changed == cwUDTDEF.clsInstance.InstanceChanged.NEW)
                            {
                                changedId = GetTransactionIDFromChangesNode(objRev, traceKpOt);
                            }
                        }
                        EDMDHistoryRecord[] prevHist = null;
                        if (msgType == "Response")
                        {
                            prevHist = GetPreviousHistoryRecordsForKeepout(objRev, traceKpOt);
                        }

                        cwUDTDEF.clsInstance branchInstance = new cwUDTDEF.clsInstance();
                        bool childItem = isChildItem(ref board, traceKpOt, ref branchInstance);

                        if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                        {
                            if (baseLine == false)
                            {
                                AddItem_New(traceKpOt, traceKpOt, ref brdAssyItem, units, angUnits, baseLine, objOwner, "OLDTKO", changes: ref changes, schema: ref board.parentobjECAD.Layers, branchInstance: branchInstance, isChildItem: childItem);
                            }
                            AddItem_New(traceKpOt, traceKpOt, ref brdAssyItem, units, angUnits, baseLine, objOwner, "TKO", changes: ref changes, numAdd: posNegMult, schema: ref board.parentobjECAD.Layers, ecadRef: changedId, prevHist: prevHist, branchInstance: branchInstance, isChildItem: childItem);
                        }
                        else
                        {
                            if (baseLine == false)
                            {
                                AddItem(traceKpOt, traceKpOt, ref brdAssyItem, units, angUnits, baseLine, objOwner, "OLDTKO", changes: ref changes);
                            }
                            AddItem(traceKpOt, traceKpOt, ref brdAssyItem, units, angUnits, baseLine, objOwner, "TKO", changes: ref changes, numAdd: posNegMult);
                        }


                    }
                }
            }
            // Test-point keep-outs follow the same steps with the tags TPKO and OLDTPKO.
            if (board.TestPKeepOuts != null)
            {
                foreach (cwUDTDEF.clsKeepout testpointKpOt in board.TestPKeepOuts)
                {
                    if (HasUnfilteredInstances(testpointKpOt.Instances))
                    {
                        string objOwner = "";
                        if (cwUDTDEF.clsInstance.InstanceOwner.MCAD == testpointKpOt.Instances[0].Owner)
                        {
                            objOwner = "MCADSYSTEM";
                        }
                        else if (testpointKpOt.Instances[0].Owner == cwUDTDEF.clsInstance.InstanceOwner.ECAD)
                        {
                            objOwner = "ECADSYSTEM";
                        }
                        else
                        {
                            objOwner = "COMMON";
                        }

                        if (baseLine) objOwner = scope;
                        string changedId = "";
                        if (msgType == "Response")
                        {
                            if (testpointKpOt.Changed == cwUDTDEF.clsInstance.InstanceChanged.NEW)
                            {
                                changedId = GetTransactionIDFromChangesNode(objRev, testpointKpOt);
                            }
                        }
                        EDMDHistoryRecord[] prevHist = null;
                        if (msgType == "Response")
                        {
                            prevHist = GetPreviousHistoryRecordsForKeepout(objRev, testpointKpOt);
                        }

                        cwUDTDEF.clsInstance branchInstance = new cwUDTDEF.clsInstance();
                        bool childItem = isChildItem(ref board, testpointKpOt, ref branchInstance);

                        if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                        {
                            if (baseLine == false)
                            {
                                AddItem_New(testpointKpOt, testpointKpOt, ref brdAssyItem, units, angUnits, baseLine, objOwner, "OLDTPKO", changes: ref changes, schema: ref board.parentobjECAD.Layers, branchInstance: branchInstance, isChildItem: childItem);
                            }
                            AddItem_New(testpointKpOt, testpointKpOt, ref brdAssyItem, units, angUnits, baseLine, objOwner, "TPKO", changes: ref changes, numAdd: posNegMult, schema: ref board.parentobjECAD.Layers, ecadRef: changedId, prevHist: prevHist, branchInstance: branchInstance, isChildItem: childItem);
                        }
                        else
                        {
                            if (baseLine == false)
                            {
                                AddItem(testpointKpOt, testpointKpOt, ref brdAssyItem, units, angUnits, baseLine, objOwner, "OLDTPKO", changes: ref changes);
                            }
                            AddItem(testpointKpOt, testpointKpOt, ref brdAssyItem, units, angUnits, baseLine, objOwner, "TPKO", changes: ref changes, numAdd: posNegMult);
                        }

                    }
                }
            }
            // Silk keep-outs come last, with the tags SKO and OLDSKO; their items are therefore
            // appended after all other keepout kinds.
            if (board.SilkKeepOuts != null)
            {
                foreach (cwUDTDEF.clsKeepout silkKpOt in board.SilkKeepOuts)
                {
                    if (HasUnfilteredInstances(silkKpOt.Instances))
                    {
                        string objOwner = "";
                        if (cwUDTDEF.clsInstance.InstanceOwner.MCAD == silkKpOt.Instances[0].Owner)
                        {
                            objOwner = "MCADSYSTEM";
                        }
                        else if (silkKpOt.Instances[0].Owner == cwUDTDEF.clsInstance.InstanceOwner.ECAD)
                        {
                            objOwner = "ECADSYSTEM";
                        }
                        else
                        {
                            objOwner = "COMMON";
                        }

                        if (baseLine) objOwner = scope;
                        string changedId = "";
                        if (msgType == "Response")
                        {
                            if (silkKpOt.Changed == cwUDTDEF.clsInstance.InstanceChanged.NEW)
                            {
                                changedId = GetTransactionIDFromChangesNode(objRev, silkKpOt);
                            }
                        }
                        EDMDHistoryRecord[] prevHist = null;
                        if (msgType == "Response")
                        {
                            prevHist = GetPreviousHistoryRecordsForKeepout(objRev, silkKpOt);
                        }

                        cwUDTDEF.clsInstance branchInstance = new cwUDTDEF.clsInstance();
                        bool childItem = isChildItem(ref board, silkKpOt, ref branchInstance);


                        if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                        {
                            if (baseLine == false)
                            {
                                AddItem_New(silkKpOt, silkKpOt, ref brdAssyItem, units, angUnits, baseLine, objOwner, "OLDSKO", changes: ref changes, schema: ref board.parentobjECAD.Layers, branchInstance: branchInstance, isChildItem: childItem);
                            }
                            AddItem_New(silkKpOt, silkKpOt, ref brdAssyItem, units, angUnits, baseLine, objOwner, "SKO", changes: ref changes, numAdd: posNegMult, schema: ref board.parentobjECAD.Layers, ecadRef: changedId, prevHist: prevHist, branchInstance: branchInstance, isChildItem: childItem);
                        }
                        else
                        {
                            if (baseLine == false)
                            {
                                AddItem(silkKpOt, silkKpOt, ref brdAssyItem, units, angUnits, baseLine, objOwner, "OLDSKO", changes: ref changes);
                            }
                            AddItem(silkKpOt, silkKpOt, ref brdAssyItem, units, angUnits, baseLine, objOwner, "SKO", changes: ref changes, numAdd: posNegMult);
                        }

                    }
                }
            }
        }
        /// <summary>
        /// Emits one placement-group-area item per component group of brd, plus a PGA item before
        /// it in non-baseline runs. Owner and transaction data are not derived here: scope is
        /// always passed as the owner. No msgType, history or branch data is used.
        /// </summary>
        public void ConvertUDTToPlacementGroupArea(cwUDTDEF.clsBoard brd, EDMDItem brdAssyItem, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits, bool baseLine, string scope, ref EDMDChanges changes)
        {
            int posNegMult = 0;

            // Same on-demand creation rule as in FromUDTKeepouts: changes is created only when it
            // is null and the run is not a baseline.
            if (changes == null & !baseLine) changes = new EDMDChanges();

            // posNegMult depends on baseLine alone, unlike FromUDTKeepouts where a baseline
            // "Change" can also raise it to 1.
            if (!baseLine) posNegMult = 1;

            if (brd.CompGroups != null)
            {
                // Component groups are iterated with the keepout type, so they go through the same
                // AddItem overloads as keepouts.
                foreach (cwUDTDEF.clsKeepout grpGroup in brd.CompGroups)
                {
                    if (HasUnfilteredInstances(grpGroup.Instances))
                    {
                        // The PGA item is emitted only for non-baseline runs, and it is emitted
                        // before the ID below is rewritten, so it sees the group's ID as it was on
                        // entry.
                        if (baseLine == false)
                        {
                            if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                            {
                                AddItem_New(grpGroup, grpGroup, ref brdAssyItem, units, angUnits, baseLine, scope, "PGA", changes: ref changes, schema: ref brd.parentobjECAD.Layers);
                            }
                            else
                            {
                                AddItem(grpGroup, grpGroup, ref brdAssyItem, units, angUnits, baseLine, scope, "PGA", changes: ref changes);
                            }


                        }
                        // The group's ID is overwritten in place, for example Name "G1" gives
                        // "PlacementGroupArea_G1". The change stays on the board object after the
                        // method returns, and a null Name gives "PlacementGroupArea_".
                        grpGroup.ID = "PlacementGroupArea_" + grpGroup.Name;


                        // Unlike the keepout path, neither call here passes branch or child-item
                        // data, even when the new-project option is on.
                        if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                            AddItem_New(grpGroup, grpGroup, ref brdAssyItem, units, angUnits, baseLine, scope, "PlacementGroupArea", changes: ref changes, numAdd: posNegMult, schema: ref brd.parentobjECAD.Layers);
                        else
                            AddItem(grpGroup, grpGroup, ref brdAssyItem, units, angUnits, baseLine, scope, "PlacementGroupArea", changes: ref changes, numAdd: posNegMult);

                    }
                }
            }
        }
        /// <summary>
        /// Emits one CMP item per component of brd, always through the legacy AddItem overload,
        /// whatever the UseNewIDX3Project option holds.
        /// </summary>
        public void FromUDTComponents(cwUDTDEF.clsBoard brd, EDMDItem brdAssyItem, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits, bool baseLine, string scope, ref EDMDChanges changes)
        {
            int posNegMult = 0;

            // Here posNegMult is set before changes is created; the two steps do not depend on
            // each other.
            if (!baseLine) posNegMult = 1;

            if (changes == null & !baseLine) changes = new EDMDChanges();

            // A null Components collection produces nothing; changes may still have been created
            // above.
            if (brd.Components != null)
            {
                foreach (cwUDTDEF.clsComponent comp in brd.Components)
                {
                    // Components with no unfiltered instances are skipped, as in the keepout
                    // loops.
                    if (HasUnfilteredInstances(comp.Instances))
                    {
                        string objOwner = "";
                        // Owner is again taken from the first instance only, using the same
                        // three-way mapping as the keepout loops.
                        if (cwUDTDEF.clsInstance.InstanceOwner.MCAD == comp.Instances[0].Owner)
                        {
                            objOwner = "MCADSYSTEM";
                        }
                        else if (comp.Instances[0].Owner == cwUDTDEF.clsInstance.InstanceOwner.ECAD)
                        {
                            objOwner = "ECADSYSTEM";
                        }
                        else
                        {
                            objOwner = "COMMON";
                        }

                        // Baseline runs tag components with the caller's scope instead of the
                        // computed owner.
                        if (baseLine) objOwner = scope;

                        // Non-baseline runs call AddItem twice with the same "CMP" tag. The first
                        // call has no numAdd; the second receives posNegMult.
                        if (baseLine == false)
                        {
                            AddItem(comp, comp, ref brdAssyItem, units, angUnits, baseLine, objOwner, "CMP", changes: ref changes);
                        }
                        // This call is the only one made in baseline runs, where posNegMult is 0.
                        AddItem(comp, comp, ref brdAssyItem, units, angUnits, baseLine, objOwner, "CMP", changes: ref changes, numAdd: posNegMult);

                    }
                }
            }
        }

    }
}
