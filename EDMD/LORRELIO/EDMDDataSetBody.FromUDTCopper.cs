/*
 * Converts the board revision held in the UDT classes into EDMD items, shape elements, strata and
 * change records: board outline, cutouts, keepouts, placement area, components, notes, and then
 * traces, filled areas, vias and pads. The flag UseNewIDX3Project selects one of two parallel sets
 * of methods at every stage, the "_New" set or the older one. For a "Response" message the
 * previous changes are searched for a board outline modify request; when one is found, only the
 * outline and a matching response change are built and the method returns early. Vias on the older
 * path share a list of done positions so each position is emitted once.
 */
using System;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.Collections;
using cwUDTDEF;

namespace LORRELIO
{
	/// <summary>
	/// Summary description for EDMDDataSetBody.
	/// </summary>
	public partial class EDMDDataSetBody : EDMDBase
	{	
		/// <summary>
		/// Returns the board info built from the final board id, and writes the derived revision
		/// number and id back into the revision. The id and the change set are passed by reference,
		/// so the caller sees the id actually used and, for a baseline, a null change set on
		/// return.
		/// </summary>
		public EDMDMain.EDMDBoardInfo FromUDTBoard(string boardName,clsRevision objRev,
			UnitsEnum units, AngularUnitsEnum angUnits, bool baseLine,
			Namespaces.EDMDSchemaVersion version, string scope, ref string boardId,
			ref EDMDChanges changes, string msgType="", bool ignoreBoardExtrusions=false)
		{
			// Holds "x:y" keys of via positions already written; FromUDTVias adds to it and skips
			// repeats, while FromUDTVias_New does not consult it.
			ArrayList doneVias = new ArrayList();

			// Change messages need a container, since the Add calls below append their change
			// records to it.
			if(changes==null && !baseLine)
				changes = new EDMDChanges();

			// Passed as the instance count to the board item methods: 1 for a change message, 0
			// for a baseline.
			int instanceCount;
			if (!baseLine)
				instanceCount = 1;
			else
				instanceCount = 0;
			
			// Create Layers if necessary
			if ( cwOPTDEF.clsOptions.Instance.UseNewIDX3Project == false )
			{
				// Layers are only built here on the older path, and only when the revision has
				// more than one layer.
				if((objRev.objECAD.Layers != null) && (objRev.objECAD.nLayers>1))
					FromUDTLayers(objRev.objECAD.Layers,units,baseLine,version);
			}

			// With no id supplied, a default of the form "SW::<board name>::MM/dd/yy HH:mm:ss" is
			// made from the current time.
			if ((boardId==null)||(boardId==""))
				boardId = "SW::" + boardName + "::" + DateTime.Now.ToString("MM/dd/yy HH:mm:ss");

			// An empty board name falls back to the name stored on the first board.
			if ((objRev.objECAD.Boards[0].Name != "") && (boardName == ""))
				boardName = objRev.objECAD.Boards[0].Name;

			// A non-empty id stored on the first board wins over both the supplied and the
			// generated id.
			if ((objRev.objECAD.Boards[0] != null) && 
				(objRev.objECAD.Boards[0].ID != ""))
				boardId = objRev.objECAD.Boards[0].ID;
			
			// For a change message the text after the last "::" is replaced by the current time.
			// The separator is kept before the new stamp, so "SW::B::01/01/24 00:00:00"
			// becomes "SW::B::" followed by the time. An id without "::" keeps the whole id,
			// followed by "::" and the time.
			if (msgType == "Change")
				boardId = (boardId.LastIndexOf("::") >= 0 ? boardId.Substring(0, boardId.LastIndexOf("::") + 2) : boardId + "::") + DateTime.Now.ToString("MM/dd/yy HH:mm:ss");

			// Create the id for the board and assign it to the UDT
			EDMDMain.EDMDBoardInfo boardRev = new EDMDMain.EDMDBoardInfo(boardId);
			// The revision number comes from the version parsed by the board info, and the first
			// board keeps the final id so later exports reuse it.
			objRev.RevisionID = boardRev.GetVersionAsLong();
			objRev.objECAD.Boards[0].ID = boardId;

			EDMDItem boardItem=null;

			// Set when the previous changes ask to modify the board outline; this selects the
			// early-return response path below.
			bool bGeometryChangeDetected = false;
			// Set when the previous changes ask to modify a board cutout; on its own this does not
			// trigger the early return, and conversion proceeds along the normal path.
			bool bCutOutChangeDetected = false;
			// The change that matched, which the response answers.
			EDMDChange matchedChange = null;
			
			// Process changes if they exist
			if ( cwOPTDEF.clsOptions.Instance.UseNewIDX3Project == true )
			{
				// Only a "Response" message with earlier changes loaded is checked, and only when
				// the first transaction carries changes.
				if((!ignoreBoardExtrusions)&&(mPreviousChanges!=null)&&(msgType=="Response")&&
					(mPreviousChanges.AbstractChanges!=null)&&(mPreviousChanges.AbstractChanges[0].Change!=null))
				{
					foreach (EDMDTransaction trans in mPreviousChanges.AbstractChanges)
					{
						if(trans.Change!=null)
						{
							foreach (EDMDChange chg in trans.Change)
							{
								// The flags are reset for every change, so all three properties
								// must be found on the same change, in any order.
								bool bTransactionIsTypeChange = false;
								bool bTransactionIsSubTypeModify = false;
								bool bTransactionIsSubTypeBoardOutline = false;
								bool bTransactionIsSubTypeBoardCutout = false;
								// The flags are tested after each property, so the scan stops as
								// soon as the third required property has been seen.
								foreach (EDMDUserProperty prop in chg.UserProperty)
								{
									// Check property name
									EDMDName name1 = prop.Key;
									string value1 = prop.GetValue();

									if(name1.ObjectName.ToUpper()=="IDX_TRANSACTION_TYPE")
									{
										if(value1.ToUpper()=="IDX_TRANSACTION_TYPE_CHANGE")
											bTransactionIsTypeChange = true;
									}
									else if(name1.ObjectName.ToUpper()=="IDX_TRANSACTION_SUBTYPE1")
									{
										if(value1.ToUpper()=="IDX_TRANSACTION_TYPE_MODIFY")
											bTransactionIsSubTypeModify = true;
									}
									else if(name1.ObjectName.ToUpper()=="IDX_TRANSACTION_SUBTYPE2")
									{
										// An outline request counts only for a multi-layer
										// revision owned by Layout; otherwise the same property
										// value is not taken as a cutout either.
										if( (value1.ToUpper()=="IDX_OBJECT_BOARD_OUTLINE") && (objRev.objECAD.nLayers>1) && (objRev.Owner==clsRevision.RevisionOwner.Layout) )
											bTransactionIsSubTypeBoardOutline = true;
										else if(value1.ToUpper()=="IDX_OBJECT_BOARD_CUTOUT")
											bTransactionIsSubTypeBoardCutout = true;
									}

									// A single subtype2 property sets at most one of the outline
									// and cutout flags, so at most one of the two results can be
									// recorded here.
									if(bTransactionIsTypeChange && bTransactionIsSubTypeModify && bTransactionIsSubTypeBoardOutline)
									{
										bGeometryChangeDetected = true;
										break;
									}
									else if(bTransactionIsTypeChange && bTransactionIsSubTypeModify && bTransactionIsSubTypeBoardCutout)
									{
										bCutOutChangeDetected = true;
										break;
									}
								}

								// The first matching change ends both this loop and the
								// transaction loop, so later matches are ignored.
								if(bGeometryChangeDetected || bCutOutChangeDetected)
								{
									matchedChange = chg;
									break;
								}
							}
						}
						if(bGeometryChangeDetected || bCutOutChangeDetected)
							break;
					}
				}
			}

			// Create a board control item
			if(bGeometryChangeDetected)
			{
				// Item number and sequence are taken from the matching change.
				string old_itemNum = matchedChange.NewItem.Number;

				// This block runs only for an outline request; its item number and sequence give
				// the new outline the identity of the requested change.
				int old_seq = matchedChange.NewItem.Sequence;

				// Every board with extrusions is added as a board component under the matched
				// number and sequence.
				foreach (clsBoard board1 in objRev.objECAD.Boards)
				{
					if(board1.Shape.Extrusions != null)
						AddBoardComponent_New(ref objRev.objECAD, board1, ref boardItem, units, angUnits, "BRD", old_seq,
							old_itemNum, boardRev, ref changes);
				}

				// The new transaction id is the matching change's and replaces the copied id a few
				// lines below.
				string[] new_transIds = { GetPropertyValueByName("IDX_TRANSACTION_ID", matchedChange.UserProperty) };
				
				EDMDAbstractChange abc = null;
				if(mPreviousChanges!=null)
				{
					// AddChange creates the record; several of its fields are then overwritten,
					// and the id set on the next line is replaced by the transaction id further
					// down.
					abc = changes.AddChange("",global::System.Environment.UserName,
						new EDMDIdentifier(scope,matchedChange.id,1,0,1),null,false);
					abc.Change[0].id = matchedChange.id;
					abc.Change[0].Actor = global::System.Environment.UserName;
					abc.Change[0].PredecessorItem = null;
					abc.Change[0].NewItem = new EDMDIdentifier();
					abc.Change[0].NewItem.Name = matchedChange.NewItem.Name;
					// The new item keeps the matched name and number, with version 1 and revision
					// 0.
					abc.Change[0].NewItem.Description = "THIS IS THE NEW VERSION";
					abc.Change[0].NewItem.SystemScope = "Common";

					abc.Change[0].NewItem.Number = old_itemNum;
					abc.Change[0].NewItem.Version = 1;
					abc.Change[0].NewItem.Revision = 0;

					// The response carries the transaction id taken from the matched change, so it
					// can be paired with the request.
					abc.Change[0].id = new_transIds[0];

					EDMDHistoryRecord[] recs = null;
					if(bCutOutChangeDetected)
					{
						abc.Change[0].NewItem.Sequence = old_seq+1;
						recs = GetHistoryRecordsFromChangesById(matchedChange.NewItem.Number);
					}
					else
					{
						// The response keeps the sequence of the matched change, and its history
						// is looked up by the matched item's name.
						abc.Change[0].NewItem.Sequence = old_seq;
						recs = GetHistoryRecordsFromChangesById(matchedChange.NewItem.Name);
					}
					// Marks the change as an accepted board transaction and attaches the history
					// records found above.
					abc.Change[0].SetProperties(new_transIds[0],"ECADSYSTEM","SolidWorks","",
						"",EDMDChange.EDMDTransactionTypeEnum.IDX_OBJECT_BOARD,EDMDChange.EDMDTransactionStateEnum.Accept,
						recs,clsBaseComponent.ComponentType.NONE,false);

					// Set the sub type to modify board cutout
					if(bCutOutChangeDetected)
					{
						foreach (EDMDUserProperty prop in abc.Change[0].UserProperty)
						{
							EDMDName name1 = prop.Key;

							// Rewrites the subtype properties that SetProperties wrote, so the
							// response is reported as a cutout modification.
							if(name1.ObjectName.ToUpper()=="IDX_TRANSACTION_SUBTYPE1")
								prop.SetValue("IDX_TRANSACTION_TYPE_MODIFY");

							if(name1.ObjectName.ToUpper()=="IDX_TRANSACTION_SUBTYPE2")
								prop.SetValue("IDX_OBJECT_BOARD_CUTOUT");
						}
					}
				}
				// Returns without converting cutouts, keepouts, components, notes, traces, vias or
				// pads; noItems is not set and the change set is not cleared.
				return boardRev;
			}				
			
			// Normal path: each board that has an outline is added, by one of the two method
			// families.
			foreach (clsBoard board1 in objRev.objECAD.Boards)
			{
				if(board1.Shape.Extrusions != null)
				{
					if(cwOPTDEF.clsOptions.Instance.UseNewIDX3Project == true)
					{
						// Records whether a changed board item was written, which decides whether
						// the plain items below are also added.
						bool bBoardGeometryChangeFound = false;

						if(baseLine == false)
						{
							// A change item is written only for "Change" or "Response" messages on
							// a board with at least one extrusion.
							if( (msgType == "Change") || (msgType == "Response") )
							{
								if(board1.Shape.nExtrusions > 0)
								{
									bool bUseChangeForShape = true;
									// For a "Response" the shape is written without using changes;
									// for a "Change" it uses them.
									if((baseLine == false) && (msgType == "Response") )
									{
										bUseChangeForShape = false;
									}
									AddChangedBoardItem(board1,board1, 
										ref boardItem, 
										units, angUnits,
										bUseChangeForShape,
										scope, "BRD", boardRev,instanceCount,ref changes,
										ref objRev.objECAD.Layers);

									bBoardGeometryChangeFound = true;
								}
							}

							// A non-baseline board with no changed geometry still gets a plain
							// item, written without changes and with instance count 0.
							if(bBoardGeometryChangeFound == false)
							{
								AddItem_New(board1,board1, 
									ref boardItem, 
									units, angUnits,
									false,//useChanges,
									scope, "BRD", boardRev,0,ref changes,
									ref objRev.objECAD.Layers);
							}
						}

						// Whenever no changed item was written, a baseline item is added as well,
						// for baseline and change messages alike.
						if(bBoardGeometryChangeFound == false)
						{
							AddBaselineBoardItem(board1,board1, 
								ref boardItem, 
								units, angUnits,
								baseLine,
								scope, "BRD", boardRev,instanceCount,
								ref changes,
								ref objRev.objECAD.Layers);
						}
					}
					else
					{
						// On the older path a change message writes the item twice: first without
						// changes, then with baseLine as the change flag and the instance count
						// from above.
						if(!baseLine)
						{
							AddItem(board1,board1, 
								ref boardItem, 
								units, angUnits,
								false,//useChanges,
								scope, "BRD", boardRev,0,ref changes);
						}
						AddItem(board1,board1, 
							ref boardItem, 
							units, angUnits,
							baseLine,//useChanges,
							scope, "BRD", boardRev,instanceCount,ref changes);
					}
				}
			}

			// Without an outline a placeholder board assembly item is made, so the cutouts,
			// keepouts and components below still have a parent.
			if(boardItem==null)
				boardItem = new EDMDItem("ITEM","PCB","BOARD ASSEMBLY","assembly",
					new EDMDIdentifier(scope,boardRev.ToString(),1,0,0),"",baseLine);
			
			FromUDTCutOuts(ref objRev,boardItem,units, angUnits, baseLine, scope, ref changes, msgType);

			FromUDTKeepouts(ref objRev,boardItem,units, angUnits, baseLine, scope, ref changes, msgType);

			// The order of call for ConvertUDTToPlacementGroupArea needs to be before calling FromUDTComponents_New because
			// the components use the transformation for its placement so need to store the boards
			// placement bounds first in the board instance
			if ( cwOPTDEF.clsOptions.Instance.UseNewIDX3Project == true )
			{
				// Only the first board's placement area is converted.
				ConvertUDTToPlacementGroupArea(objRev.objECAD.Boards[0],boardItem,units, angUnits, 
					baseLine,scope,ref changes);
			}

			if(cwOPTDEF.clsOptions.Instance.UseNewIDX3Project == true)
			{
				FromUDTComponents_New(objRev,boardItem,units, angUnits, baseLine,
					scope,ref changes, msgType);
			}
			else
			{
				FromUDTComponents(objRev.objECAD.Boards[0],boardItem,units, angUnits, baseLine,
					scope,ref changes);
			}

			FromUDTNotes(objRev,units);

			// Uses the member count noInstances, not the local of the same name declared in
			// FromUDTPadsFilledAreas.
			boardRev.noItems = noInstances;

			// For a baseline, the trace, filled area, via and pad calls below receive a null
			// change set.
			if(baseLine)
				changes = null;
			
			// Go through all of the layers and add any traces or filled areas
			if(objRev.objECAD.Layers!=null)
			{
				// Traces and filled areas are taken per layer; vias and pads come only from the
				// first board, once, and all of these are skipped when the revision has no layers.
				foreach (clsLayer layer2 in objRev.objECAD.Layers)
				{
					if(layer2.Traces!=null)
					{
						if(cwOPTDEF.clsOptions.Instance.UseNewIDX3Project == true)
						{
							FromUDTTraces_New(ref objRev, layer2.Traces, boardItem, units, angUnits, baseLine, scope, version, ref changes);
						}
						else
						{
							FromUDTTraces(layer2.Traces,boardItem, units, angUnits, baseLine, scope, version, ref changes);
						}
					}

					if(layer2.FilledAreas!=null)
					{
						if(cwOPTDEF.clsOptions.Instance.UseNewIDX3Project == true)
						{
							FromUDTPadsFilledAreas_New(ref objRev, layer2.FilledAreas,
								boardItem, units, angUnits, baseLine, scope, version, 
								ref changes);
						}
						else
						{
							FromUDTPadsFilledAreas(layer2.FilledAreas,	boardItem, 
								units, angUnits, baseLine, scope, version, 
								ref changes, "FILLEDAREA_");
						}
					}
				}

				// Do the vias
				if(cwOPTDEF.clsOptions.Instance.UseNewIDX3Project == true)
				{
					FromUDTVias_New(objRev.objECAD.Boards[0].Vias, boardItem, units, angUnits, 
						baseLine, scope, version, ref changes, ref doneVias);
				}
				else
				{
					FromUDTVias(objRev.objECAD.Boards[0].Vias, boardItem, units, angUnits, 
						baseLine, scope, version, ref changes, ref doneVias);
				}

				// Now any pads
				if(cwOPTDEF.clsOptions.Instance.UseNewIDX3Project == true)
				{
					FromUDTPads_New(objRev.objECAD.Boards[0].Pads, boardItem, units, angUnits, 
						baseLine, scope, version, ref changes);
				}
				else
				{
					FromUDTPadsFilledAreas(objRev.objECAD.Boards[0].Pads, boardItem, units, angUnits, 
						baseLine, scope, version, ref changes,"PAD_");
				}
			}

			return boardRev; // return the board info
		}

		/// <summary>
		/// For each via, every extrusion spanning two different known strata becomes an
		/// inter-stratum feature whose curve set receives the via outline at the via position. When
		/// the via has a hole, the hole outline is then added to the last feature's curve set.
		/// </summary>
		public void FromUDTVias(clsVia[] vias, EDMDItem brdAssemblyItem,
			UnitsEnum units, AngularUnitsEnum angUnits, bool baseline,
			string scope, Namespaces.EDMDSchemaVersion version, ref EDMDChanges changes,
			ref ArrayList doneVias)
		{
			EDMDStratum curStratum=null,nextStratum=null;

			EDMDInterStratumFeature curFeature = null;

			EDMDCurveSet2d curve = null;

			clsVia viaHole=null;
			
			if(vias!=null)
			{
				foreach (clsVia via1 in vias)
				{
					if(via1.IsFilteredOut())
						continue;

					if(doneVias!=null)
					{
						// The key rounds both coordinates to RoundAccuracy digits, so two vias
						// that round to the same point are treated as one. With 3 digits, x values
						// 10.0001 and 10.0004 both round to 10, and the second via is skipped.
						if( doneVias.Contains(Math.Round(via1.Xpos,EDMDMain.RoundAccuracy).ToString()+":"+Math.Round(via1.Ypos,EDMDMain.RoundAccuracy).ToString()) || via1.IsFilteredOut() )
							continue;
						else
							doneVias.Add(Math.Round(via1.Xpos,EDMDMain.RoundAccuracy).ToString()+":"+Math.Round(via1.Ypos,EDMDMain.RoundAccuracy).ToString());
					}

					if(via1.Shape.Extrusions!=null)
					{
						// Its result decides the kind of feature created below (with or without a
						// hole) and whether a hole outline is written.
						viaHole = via1.GetViaHole(true);
						curve = null;
						foreach (clsExtrusion extru1 in via1.Shape.Extrusions)
						{
							if(extru1.ExtrudeType==clsExtrusion.enmExtrudeType.Extrusion)
							{
								// The extrusion's bottom and top layers are mapped to strata; a
								// feature is made only when both exist and differ.
								curStratum = GetStratumFromLayerNo(extru1.zMinLayer);

								nextStratum = GetStratumFromLayerNo(extru1.zMaxLayer);

								// don't bother with extrusions that pertain to internal vias (in 
								// the future, we will have to deal with them if we create layers)									
								if((curStratum!=nextStratum)&&(curStratum!=null)&&(nextStratum!=null))
								{
									curFeature = EDMDInterStratumFeature.CreateViaFeature(viaHole==null,curStratum,nextStratum,units);
								
									if(curFeature!=null)
									{
										AddInterStratumFeature(curFeature);
									}

									// Points at the newest feature's curve set, so the hole added
									// after the loop lands in the last one.
									curve = curFeature.ShapeElementObj.DefiningShapeCurveSetObj;

									// Writes the extrusion outline, offset by the via position,
									// into that feature's curve set.
									UDTExtrusionToCurveSet(extru1,ref curve,units,angUnits,
										via1.Xpos,via1.Ypos, "VIACURVE_",false,true,
										via1.Name,false);

								}
							}
						}

						// The hole outline is appended to the curve set of the last feature. If no
						// extrusion of this via produced a feature, the hole is not written.
						if((viaHole!=null)&&(curve!=null))
						{
							UDTExtrusionToCurveSet(viaHole.Shape.Extrusions[0],ref curve,
								units,angUnits,
								via1.Xpos,via1.Ypos, "VIACURVE_",false,true,
								via1.Name,false);
						}
					}
				}
			}
		}

		/// <summary>
		/// For every via extrusion, builds a shape element with a bounded curve set, a stratum and
		/// a via inter-stratum feature, and registers the curve set, shape element, stratum and
		/// feature in the class collections. It also builds a package item and an assembly item
		/// that place the via by its position. Duplicate positions are not filtered here.
		/// </summary>
		public void FromUDTVias_New(clsVia[] vias, EDMDItem brdAssemblyItem,
			UnitsEnum units, AngularUnitsEnum angUnits, bool baseline,
			string scope, Namespaces.EDMDSchemaVersion version, ref EDMDChanges changes,
			ref ArrayList doneVias)
		{
			EDMDInterStratumFeature curFeature = null;
			int shapeElementIDCounter = 0;

			if (vias != null)
			{
				foreach (clsVia via1 in vias)
				{
					if (via1.IsFilteredOut())
						continue;

					if (via1.Shape.Extrusions != null)
					{
						via1.GetViaHole(true);
						foreach (clsExtrusion extru1 in via1.Shape.Extrusions)
						{
							if (extru1.ExtrudeType == clsExtrusion.enmExtrudeType.Extrusion)
							{
								#region Create the ShapeElement
								EDMDShapeElement shpElem = new EDMDShapeElement();
								shpElem.id = "SHAPEVIA" + shapeElementIDCounter.ToString();
								shpElem.ShapeElementType = "PartMountingFeature";
								shpElem.Inverted = false;

								shpElem.DefiningShapeCurveSetObj = new EDMDCurveSet2d();

								// The outline is written relative to the via position, with the
								// "VIACURVE_" prefix.
								UDTExtrusionToCurveSet(extru1, ref shpElem.DefiningShapeCurveSetObj, units, angUnits,
									via1.Xpos, via1.Ypos, "VIACURVE_", false, true,
									via1.Name, false);

								// The z range comes straight from the extrusion's zMin and zMax,
								// converted to the output units.
								shpElem.DefiningShapeCurveSetObj.LowerBound = new EDMDLengthProperty(extru1.zMin, units);
								shpElem.DefiningShapeCurveSetObj.UpperBound = new EDMDLengthProperty(extru1.zMax, units);
								EDMD.Common.AddItem(ref CurveSet2d5, shpElem.DefiningShapeCurveSetObj, "CURVESETVIA", true); 
								// The shape element refers to the curve set by its id as it stands
								// after registration.
								shpElem.DefiningShape = shpElem.DefiningShapeCurveSetObj.id;

								EDMD.Common.AddItem(ref ShapeElement, shpElem, "SHAPEVIA", true);
								#endregion

								#region Create the Stratum
								// The stratum refers to the shape element by id, and the feature
								// below refers to both.
								EDMDStratum stm = new EDMDStratum("VIASTM", shpElem.id, "DesignLayerStratum", "PrimarySurface");

								EDMD.Common.AddItem(ref Stratum5, stm, "VIASTM", true);

								curFeature = new EDMDInterStratumFeature();
								curFeature.InterStratumFeatureType = "Via";
								curFeature.Stratum = new string[] { stm.id };
								curFeature.ShapeElement = shpElem.id;
								curFeature.ShapeElementObj = shpElem;

								EDMD.Common.AddItem(ref InterStratumFeature5, curFeature, "ISFVIA", true);
								#endregion

								#region Create PackageResuable Item
								// The reusable item is named after the via's Name, while the
								// instance below uses the via's ID.
								EDMDItem pkg = new EDMDItem("ITEM", "VIA", "Reusable Padstack", "single",
									new EDMDIdentifier("ECADSYSTEM", via1.Name, 1, 0, 1), shpElem.id, true);
								pkg.BaseLine = null;
								pkg.PackageName = new EDMDName();
								pkg.PackageName.SystemScope = "ECADSYSTEM";
								pkg.PackageName.ObjectName = via1.Name;
								#endregion

								#region Create the Board Assembly
								EDMDItem brd = new EDMDItem("ITEM", "PCB", "NEW VIA DESCRIPTION", "assembly",
									new EDMDIdentifier("ECADSYSTEM", via1.ID, 1, 0, 1), "", true);
								brd.BaseLine = new EDMDLogicProperty();
								brd.BaseLine.Value = "true";
								brd.ItemInstance = new EDMDItemInstance();
								brd.ItemInstance.Item = pkg.id;
								brd.ItemInstance.InstanceName = new EDMDName();
								brd.ItemInstance.InstanceName.SystemScope = "ECADSYSTEM";
								brd.ItemInstance.InstanceName.ObjectName = via1.ID;
								EDMDLengthProperty trnsX = new EDMDLengthProperty();
								trnsX.Value = via1.Xpos.ToString();
								EDMDLengthProperty trnsY = new EDMDLengthProperty();
								trnsY.Value = via1.Ypos.ToString();
								EDMDLengthProperty trnsZ = new EDMDLengthProperty();
								trnsZ.Value = "0";
								// Identity rotation; the translation is the via's x and y
								// position, with z of 0.
								brd.ItemInstance.Transformation = new EDMDTransformation("1", "0", "0",
								"0", "1", "0", "0", "0", "1", trnsX, trnsY, trnsZ);
								#endregion
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Older path for pads and filled areas: each extrusion is written into the shape element
		/// of its layer's stratum. Pads whose envelopes have the same width and height share one
		/// defining shape, which is recorded in extPads under a size key the first time a clsPad is
		/// written.
		/// </summary>
		public void FromUDTPadsFilledAreas(clsBaseComponent[] udtComps, EDMDItem brdAssemblyItem,
			UnitsEnum units, AngularUnitsEnum angUnits, bool baseline,
			string scope, Namespaces.EDMDSchemaVersion version, ref EDMDChanges changes, string prefix)
		{
			EDMDStratum stratum=null;

			bool usedPad;
			
			int noInstances=0;
			
			int n=0;

			string extraPre="";

			Hashtable extPads = null;

			double min_x=0,min_y=0,max_x=0,max_y=0;
			int rot=0;

			String key = "";
			String shpId = "";

			if(udtComps!=null)
			{
				extPads = new Hashtable(udtComps.Length);
				
				foreach (clsBaseComponent comp1 in udtComps)
				{
					if(comp1.IsFilteredOut())
						continue;

					n++;

					key = "";
					usedPad = false;
					ArrayList compStrata = new ArrayList();
					if(comp1.Shape.Extrusions!=null)
					{
						if(comp1.Shape.GetEnvelopeSize(ref min_x,ref min_y,ref max_x,ref max_y,ref rot))
						{
							// The envelope is turned into width and height and anchored at 0,0, so
							// only the size enters the key. For example, a min of (2,3) and a max
							// of (5,7) give the key "0.000,0.000,3.000,4.000".
							max_x = max_x - min_x;
							max_y = max_y - min_y;
			 
							min_x = 0;
							min_y = 0;
			 
							key = min_x.ToString("F3") + "," + min_y.ToString("F3") + "," +
								max_x.ToString("F3") + "," + max_y.ToString("F3");
							// An earlier pad of the same size supplies its shape id; otherwise
							// shpId stays empty and a new curve set is made.
							if(extPads.ContainsKey(key))
								shpId = (String)extPads[key];
							else
								shpId = "";
						}
						else
						{
							key = "";
							shpId = "";
						}

						foreach (clsExtrusion extru1 in comp1.Shape.Extrusions)
						{
							stratum = GetStratumFromLayerNo(extru1.zMinLayer);

							// A layer without a stratum, or with a dielectric stratum, is skipped.
							if((stratum==null)||stratum.IsDielectric())
								continue;

							// Only extrusions and cutouts are handled; cutouts get the "_CUTOUT"
							// suffix on the curve prefix.
							if( (extru1.ExtrudeType == clsExtrusion.enmExtrudeType.Extrusion) ||
								(extru1.ExtrudeType == clsExtrusion.enmExtrudeType.Cutout) )
							{
								if(extru1.ExtrudeType==clsExtrusion.enmExtrudeType.Cutout)
									extraPre="_CUTOUT";
								else						
								{
									// Once a CutOut component has written an extrusion, its next
									// Extrusion-type extrusion ends the loop, while cutout
									// extrusions go on being written.
									if(usedPad)
										break;
									
									extraPre="";
								}
							
								if(comp1.Type == clsBaseComponent.ComponentType.CutOut)
									usedPad = true;

								// A shape element is added once per stratum of the component. It gets
								// a new curve set only when no matching pad shape was found.
								if((stratum!=null)&&!compStrata.Contains(stratum))
								{
									stratum.AddShapeElement(this,units,comp1,string.IsNullOrEmpty(shpId));
									compStrata.Add(stratum);
								}
								
								// With a curve set present, the outline is written into it;
								// without one, the shared shape id is reused and its curve set is
								// looked up from the existing curve sets.
								if(stratum.ShapeElementObj!=null)
								{
									if(stratum.ShapeElementObj.DefiningShapeCurveSetObj!=null)
									{
										
										try
										{
											UDTExtrusionToCurveSet(extru1,
												ref stratum.ShapeElementObj.DefiningShapeCurveSetObj,
												units,angUnits,
												comp1.Xpos+comp1.Shape.Xpos,comp1.Ypos+comp1.Shape.Ypos, prefix+extraPre,
												false,true,comp1.Name,true);

											// Only an object whose type is exactly clsPad
											// registers its shape, and only the first pad with a
											// given key does.
											if ( (comp1.GetType() == typeof(clsPad)) && 
												!extPads.ContainsKey(key) )
											{
												extPads.Add(key, stratum.ShapeElementObj.DefiningShape);
											}
										}
										catch(Exception ex)
										{
											// A failure is shown to the user and conversion
											// continues with the next extrusion.
											MessageBox.Show(ex.ToString());
										}
									}
									else
									{
										stratum.ShapeElementObj.DefiningShape = shpId;
										stratum.ShapeElementObj.GetDefiningShapeCurveSet(CurveSet2ds());
									}
								}

								// Placed at the component position plus the shape offset plus the
								// start of the first segment of the first extrusion, converted
								// from metric; the first argument is true for any layer other than
								// 0.
								if(stratum.ShapeElementObj!=null)
									stratum.ShapeElementObj.ShapeDescriptionTransformation = 
									new EDMDTransformation(extru1.zMinLayer!=0,
									EDMDBase.ConvertUnits(comp1.Xpos+comp1.Shape.Xpos+comp1.Shape.Extrusions[0].LineSegments[0].x1,UnitsEnum.Metric,units),
									EDMDBase.ConvertUnits(comp1.Ypos+comp1.Shape.Ypos+comp1.Shape.Extrusions[0].LineSegments[0].y1,UnitsEnum.Metric,units),0,
									AngularUnitsEnum.Degs);
							}
							if(!usedPad)
								noInstances++;
						}
					}
					else
						noInstances++;
				}
			}
		}

		/// <summary>
		/// Older path for traces: each extrusion of a trace asks the stratum of its bottom layer
		/// for a shape element and writes the outline into that element's curve set with the
		/// "TRACE_" prefix.
		/// </summary>
		public void FromUDTTraces(clsTrace[] udtTraces, EDMDItem brdAssemblyItem,
			UnitsEnum units, AngularUnitsEnum angUnits, bool baseline,
			string scope, Namespaces.EDMDSchemaVersion version, ref EDMDChanges changes)
		{
			EDMDStratum stratum;
			if(udtTraces!=null)
			{
				foreach (clsTrace trace1 in udtTraces)
				{
					if(trace1.IsFilteredOut())
						continue;

					if(trace1.Shape.Extrusions!=null)
					{
						foreach (clsExtrusion extru1 in trace1.Shape.Extrusions)
						{
							stratum = GetStratumFromLayerNo(extru1.zMinLayer);
							// AddShapeElement is called for every extrusion, with the
							// new-curve-set flag set to true.
							if(stratum!=null)
								stratum.AddShapeElement(this,units,trace1,true);
							
							// When the layer has no stratum, the extrusion is skipped.
							if((stratum!=null)&&(stratum.ShapeElementObj!=null)&&
								(stratum.ShapeElementObj.DefiningShapeCurveSetObj!=null))
							{
								UDTExtrusionToCurveSet(extru1,ref stratum.ShapeElementObj.DefiningShapeCurveSetObj,units,angUnits,
									trace1.Xpos,trace1.Ypos,"TRACE_",false,false,
									trace1.Name,false);
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// For each trace extrusion, builds a shape element with a curve set bounded by the layer
		/// heights, a stratum technology, a stratum, an item, and an assembly item that instances
		/// it with the line width as thickness. The caller checks that the trace array is not null
		/// before calling.
		/// </summary>
		public void FromUDTTraces_New(ref clsRevision objRev, clsTrace[] udtTraces, EDMDItem brdAssemblyItem,
			UnitsEnum units, AngularUnitsEnum angUnits, bool baseline,
			string scope, Namespaces.EDMDSchemaVersion version, ref EDMDChanges changes)
		{
			int shapeElementIDCounter = 0;

			foreach (clsTrace trce in udtTraces)
			{
				if(trce.IsFilteredOut())
					continue;

				if(trce.Shape.Extrusions!=null)
				{
					foreach (clsExtrusion extru1 in trce.Shape.Extrusions)
					{
						if(extru1.ExtrudeType==clsExtrusion.enmExtrudeType.Extrusion)
						{
							// Works on a copy, so making the z definitions absolute leaves the
							// trace's own extrusion unchanged.
							clsExtrusion extru1copy = extru1.Copy();
							extru1copy.zMaxDef = clsExtrusion.enmZdefinition.absolute;
							extru1copy.zMinDef = clsExtrusion.enmZdefinition.absolute;

							#region Create the ShapeElement
							EDMDShapeElement shpElem = new EDMDShapeElement();
							shpElem.id = "SHAPETRACE" + shapeElementIDCounter.ToString();
							shpElem.ShapeElementType = "FeatureShapeElement";
							shpElem.Inverted = false;

							shpElem.DefiningShapeCurveSetObj = new EDMDCurveSet2d();
							shpElem.Description = trce.ID;

							bool bClosedPolygon = false;
							// Closed means the first segment's start equals the last segment's end
							// exactly; segments (0,0)-(5,0), (5,0)-(5,5), (5,5)-(0,0) qualify.
							// Fewer than two segments are treated as open.
							if((extru1copy.LineSegments != null) && (extru1copy.nLineSegments > 1))
							{
								// Is this a closed polygon?
								bClosedPolygon = (extru1copy.LineSegments[0].x1 == extru1copy.LineSegments[extru1copy.nLineSegments-1].x2) &&
									(extru1copy.LineSegments[0].y1 == extru1copy.LineSegments[extru1copy.nLineSegments-1].y2);
							}

							UDTExtrusionToCurveSet(extru1copy, 
								ref shpElem.DefiningShapeCurveSetObj, units, angUnits,
								trce.Xpos, trce.Ypos, 
								"TRACEPOLYLN_", false, bClosedPolygon,
								trce.Name, false);

							// The z bounds come from the layer table, indexed by the extrusion's
							// bottom and top layer numbers, rather than from the extrusion's own z
							// values.
							shpElem.DefiningShapeCurveSetObj.LowerBound = new EDMDLengthProperty(objRev.objECAD.Layers[extru1.zMinLayer].lowerBound, units);
							shpElem.DefiningShapeCurveSetObj.UpperBound = new EDMDLengthProperty(objRev.objECAD.Layers[extru1.zMaxLayer].upperBound, units);
							shpElem.DefiningShapeCurveSetObj.ShapeDescriptionType = "GeometricModel";
							EDMD.Common.AddItem(ref CurveSet2d5, shpElem.DefiningShapeCurveSetObj, "CURVESETTRACE", true); 
							shpElem.DefiningShape = shpElem.DefiningShapeCurveSetObj.id;

							EDMD.Common.AddItem(ref ShapeElement, shpElem, "SHAPETRACE", true);
							#endregion

							#region Create the Stratum Techology
							EDMDStratumTechnology stratTech = new EDMDStratumTechnology();
							stratTech.TechnologyType = "Design";
							stratTech.LayerPurpose = "Other Signal";
							stratTech.LayerPositionType = "Primary";

							EDMD.Common.AddItem(ref StratumTechnology, stratTech, "TRACESTMTECH", true);
							#endregion

							#region Create the Stratum
							EDMDStratum stm = new EDMDStratum("TRACESTM", shpElem.id, 
								"DesignLayerStratum", "PrimarySurface");
							stm.StratumTechnologyObj = stratTech;
							stm.StratumTechnology = stratTech.id;

							EDMD.Common.AddItem(ref Stratum5, stm, "TRACESTM", true);
							#endregion

							#region Create the item
							EDMDItem i1 = new EDMDItem("ITEM", "PCB", "NEW COPPER GEOMETRY", "single",
								new EDMDIdentifier("ECADSYSTEM", trce.Name, 1, 0, 1), shpElem.id, true);
							i1.BaseLine = null;
							// The item's shape is set to the stratum, which in turn points at the
							// shape element.
							i1.Shape = stm.id;
							i1.BaseLine = null;

							EDMD.Common.AddItem(ref Item5, i1, "TRACEITEM", true);
							#endregion

							#region Create the Board Assembly
							EDMDItem brd = new EDMDItem("ITEM", "PCB", "NEW BOARD ASSEMBLY", "assembly",
								new EDMDIdentifier("ECADSYSTEM", "BGEOM", 1, 0, 1), "", true);
							brd.BaseLine = new EDMDLogicProperty();
							brd.BaseLine.Value = "true";

							// The instance is named by the trace ID with "::1" appended.
							brd.ItemInstance = new EDMDItemInstance(i1.id, new EDMDName("ECADSYSTEM", trce.ID + "::1"));
							brd.ItemInstance.Item = i1.id;

							brd.ItemInstance.UserProperty = new EDMDUserProperty[1];
							// THICKNESS carries the extrusion's line width, written as text.
							brd.ItemInstance.UserProperty[0] = new EDMDUserSimpleProperty10(false, false,
								new EDMDName("ECADSYSTEM", "THICKNESS"), extru1copy.LineWidth.ToString());

							// The assembly target is named after the top layer; for example,
							// zMaxLayer 2 gives "INNER_LAYER_2".
							brd.AssembleToName = "INNER_LAYER_" + extru1copy.zMaxLayer.ToString();
							EDMD.Common.AddItem(ref Item5, brd, "ITEM", true);
							#endregion
						}
					}
				}
			}
		}
	}
}
