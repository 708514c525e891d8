/*
 * Creates, copies and removes records in this data set's id-linked arrays of items, item shapes,
 * shape elements, strata, curve sets, polylines, circle centres, arcs and points.
 * CopyCompleteItemTo finds an item by reference designator or id and follows its string references
 * down to geometry. It copies each record into a destination body through AddObject and rewires
 * every copied reference to the id the copy received. Deletion cascades the other way: DeleteItem
 * calls DeleteShape, which calls DeleteAssyComponent and DeleteCurveSet, and those reach the
 * polyline, arc, circle and point deletes. The remaining helpers register new features and strata,
 * and look up transactions, history records and strata by bounds.
 */
using cwUDTDEF;
using EDMD;
using System;
using System.Collections;

namespace EDMD30
{
	public partial class EDMDDataSetBody : EDMDBase
	{
		/// <summary>
		/// Registers a functional item shape of type UserAreaLayer whose id is the geometry name
		/// with the UserAreaLayer_ prefix, and always returns true. The cast of geometry.Shape to
		/// clsLocation throws if the shape is of another type.
		/// </summary>
		private bool AddUserAreaLayer(cwUDTDEF.clsBaseComponent geometry, string shapeId)
		{
			EDMDFunctionalItemShape9 eDMDFunctionalItemShape = new EDMDFunctionalItemShape9();
			eDMDFunctionalItemShape.Name = geometry.Name;
			eDMDFunctionalItemShape.id = "UserAreaLayer_" + geometry.Name;
			eDMDFunctionalItemShape.FunctionalItemShapeType = "UserAreaLayer";
			eDMDFunctionalItemShape.ShapeElement = shapeId;
			double xpos = ((cwUDTDEF.clsLocation)geometry.Shape).Xpos;
			double ypos = ((cwUDTDEF.clsLocation)geometry.Shape).Ypos;
			Common.AddItem(ref FunctionalItemShape5, (EDMDFunctionalItemShape)eDMDFunctionalItemShape, "", false);
			return true;
		}

		private string AddHole(cwUDTDEF.clsBaseComponent geometry, string shapeId)
		{
			// Builds the feature from the hole geometry, then appends STRATUMMH to its stratum
			// list. A null list becomes a one-element array, and an existing list grows by one, so
			// strata already set are kept.
			EDMDInterStratumFeature eDMDInterStratumFeature = EDMDInterStratumFeature.CreateFeatureFromHole("HOLEFEATURE", shapeId, geometry, this);
			if (eDMDInterStratumFeature.Stratum == null)
			{
				Array.Resize(ref eDMDInterStratumFeature.Stratum, 1);
				eDMDInterStratumFeature.Stratum[0] = "STRATUMMH";
			}
			else
			{
				Array.Resize(ref eDMDInterStratumFeature.Stratum, eDMDInterStratumFeature.Stratum.Length + 1);
				eDMDInterStratumFeature.Stratum[eDMDInterStratumFeature.Stratum.Length - 1] = "STRATUMMH";
			}
			// The feature's id is read only after this call, so the caller receives whatever id
			// the feature carries once it is registered.
			Common.AddItem(ref InterStratumFeature5, eDMDInterStratumFeature, "HOLEFEATURE", true);
			return eDMDInterStratumFeature.id;
		}

		private string AddComponent(cwUDTDEF.clsBaseComponent geometry, string shapeId)
		{
			// Wraps shapeId in a physical assembly component and returns the id it carries after
			// registration.
			EDMDAssemblyComponent eDMDAssemblyComponent = new EDMDAssemblyComponent("COMPONENT", shapeId, "Physical");
			Common.AddItem(ref AssemblyComponent5, eDMDAssemblyComponent, "COMPONENT", true);
			return eDMDAssemblyComponent.id;
		}

		/// <summary>
		/// Looks the instance up among the previous changes by its EDMD assembly id, or by its own
		/// ID when that is empty. Returns "" when there are no previous changes or no change
		/// matches.
		/// </summary>
		private string GetTransactionIdByEDMAssyId(cwUDTDEF.clsInstance inst)
		{
			EDMDChange change = null;
			EDMDTransaction transaction = null;
			string text = inst.EDMDAssemblyID;
			if (text == "")
			{
				text = inst.ID;
			}
			if (mPreviousChanges != null)
			{
				change = mPreviousChanges.GetChangeByIdNumber(text, out transaction);
			}
			if (change != null)
			{
				return change.GetTransactionId();
			}
			return "";
		}

		/// <summary>
		/// Returns null, not an empty array, when no previous changes are loaded.
		/// </summary>
		private EDMDHistoryRecord[] GetHistoryRecordsFromChangesById(string EDMDAssyId)
		{
			if (mPreviousChanges != null)
			{
				return mPreviousChanges.GetHistoryRecordsByIdNumber(EDMDAssyId);
			}
			return null;
		}

		/// <summary>
		/// Forwards every argument to the fuller overload, passing false in its extra boolean
		/// position.
		/// </summary>
		private void AddItem(cwUDTDEF.clsBaseComponent geometry, cwUDTDEF.clsBaseComponent component, ref EDMDItem brdAssyItem, UnitsEnum units, AngularUnitsEnum angUnits, bool baseLine, string scope, string prefix, EDMDMain.EDMDBoardInfo bi, int sequence, ref EDMDChanges changes)
		{
			AddItem(geometry, component, ref brdAssyItem, units, angUnits, baseLine, scope, prefix, bi, sequence, false, ref changes);
		}

		/// <summary>
		/// Any number of instances can set any of the three flags. For example, one moved and one
		/// added instance gives IsMoved and IsAdded both true. An empty array leaves all flags at
		/// their defaults.
		/// </summary>
		private InstanceChanged GetChangeType(cwUDTDEF.clsInstance[] instances)
		{
			InstanceChanged instanceChanged = new InstanceChanged();
			foreach (cwUDTDEF.clsInstance clsInstance in instances)
			{
				if (clsInstance.Changed == cwUDTDEF.clsInstance.InstanceChanged.Moved)
				{
					instanceChanged.IsMoved = true;
				}
				else if (clsInstance.Changed == cwUDTDEF.clsInstance.InstanceChanged.Added)
				{
					instanceChanged.IsAdded = true;
				}
				else if (clsInstance.Changed == cwUDTDEF.clsInstance.InstanceChanged.Deleted)
				{
					instanceChanged.IsDeleted = true;
				}
			}
			return instanceChanged;
		}

		/// <summary>
		/// Registers the feature, its shape element and that element's curve set under their own
		/// ids. Each parent's string reference is then reset to the child's id as it stands after
		/// registration, so the links stay consistent.
		/// </summary>
		private void AddInterStratumFeature(EDMDInterStratumFeature stratumFeature)
		{
			if (stratumFeature != null)
			{
				Common.AddItem(ref InterStratumFeature9, stratumFeature, stratumFeature.id, true);
				if (stratumFeature.ShapeElementObj != null)
				{
					Common.AddItem(ref ShapeElement, stratumFeature.ShapeElementObj, stratumFeature.ShapeElementObj.id, true);
					stratumFeature.ShapeElement = stratumFeature.ShapeElementObj.id;
					if (stratumFeature.ShapeElementObj.DefiningShapeCurveSetObj != null)
					{
						Common.AddItem(ref CurveSet2d5, stratumFeature.ShapeElementObj.DefiningShapeCurveSetObj, stratumFeature.ShapeElementObj.DefiningShapeCurveSetObj.id, true);
						stratumFeature.ShapeElementObj.DefiningShape = stratumFeature.ShapeElementObj.DefiningShapeCurveSetObj.id;
					}
				}
			}
		}

		/// <summary>
		/// Unlike AddInterStratumFeature, this registers the stratum, its technology, shape element
		/// and curve set without rewriting any reference strings.
		/// </summary>
		private void AddStratum(EDMDStratum stratum)
		{
			if (stratum != null)
			{
				Common.AddItem(ref Stratum5, stratum, "", false);
				if (stratum.StratumTechnologyObj != null)
				{
					Common.AddItem(ref StratumTechnology, stratum.StratumTechnologyObj, "", false);
				}
				if (stratum.ShapeElementObj != null)
				{
					Common.AddItem(ref ShapeElement, stratum.ShapeElementObj, "", false);
					if (stratum.ShapeElementObj.DefiningShapeCurveSetObj != null)
					{
						Common.AddItem(ref CurveSet2d5, stratum.ShapeElementObj.DefiningShapeCurveSetObj, "", false);
					}
				}
			}
		}

		/// <summary>
		/// Returns the first stratum whose lower bound equals lowerBound once both are rounded to
		/// RoundAccuracy decimals. If RoundAccuracy were 3, a bound of 1.6004 would match a request
		/// for 1.6. Returns null when no strata exist or none match.
		/// </summary>
		private EDMDStratum GetStratumByLowerBound(double lowerBound)
		{
			if (base.Stratums() != null)
			{
				EDMDStratum[] array = base.Stratums();
				foreach (EDMDStratum eDMDStratum in array)
				{
					if (Math.Round(eDMDStratum.GetLowerBound(), EDMDMain.RoundAccuracy) == Math.Round(lowerBound, EDMDMain.RoundAccuracy))
					{
						return eDMDStratum;
					}
				}
			}
			return null;
		}

		/// <summary>
		/// Works like GetStratumByLowerBound, but both bounds must match after rounding. The first
		/// such stratum wins.
		/// </summary>
		private EDMDStratum GetStratumByBounds(double lowerBound, double upperBound)
		{
			if (base.Stratums() != null)
			{
				EDMDStratum[] array = base.Stratums();
				foreach (EDMDStratum eDMDStratum in array)
				{
					if (Math.Round(eDMDStratum.GetLowerBound(), EDMDMain.RoundAccuracy) == Math.Round(lowerBound, EDMDMain.RoundAccuracy) && Math.Round(eDMDStratum.GetUpperBound(), EDMDMain.RoundAccuracy) == Math.Round(upperBound, EDMDMain.RoundAccuracy))
					{
						return eDMDStratum;
					}
				}
			}
			return null;
		}

		/// <summary>
		/// Component types not listed below leave the result as "".
		/// </summary>
		private string GetInstanceType(cwUDTDEF.clsBaseComponent geometry)
		{
			string result = "";
			switch (geometry.Type)
			{
			case cwUDTDEF.clsBaseComponent.ComponentType.Board:
				result = "BOARD";
				break;
			case cwUDTDEF.clsBaseComponent.ComponentType.Drill:
			case cwUDTDEF.clsBaseComponent.ComponentType.Routing:
			case cwUDTDEF.clsBaseComponent.ComponentType.RoutOptimized:
				result = "HOLE";
				break;
			case cwUDTDEF.clsBaseComponent.ComponentType.RoutSlot:
				result = "TRACE";
				break;
			case cwUDTDEF.clsBaseComponent.ComponentType.TrackOut:
			case cwUDTDEF.clsBaseComponent.ComponentType.CopperOut:
			case cwUDTDEF.clsBaseComponent.ComponentType.ViaOut:
			case cwUDTDEF.clsBaseComponent.ComponentType.PadOut:
			case cwUDTDEF.clsBaseComponent.ComponentType.SilkscreenOut:
			case cwUDTDEF.clsBaseComponent.ComponentType.SoldermaskOut:
			case cwUDTDEF.clsBaseComponent.ComponentType.SolderpasteOut:
			case cwUDTDEF.clsBaseComponent.ComponentType.TextOut:
				result = "KEEPOUT";
				break;
			case cwUDTDEF.clsBaseComponent.ComponentType.Smd:
			case cwUDTDEF.clsBaseComponent.ComponentType.CarrierFlat:
				result = "COMPONENT";
				break;
			case cwUDTDEF.clsBaseComponent.ComponentType.AreaGroup:
				result = "PlacementGroupArea";
				break;
			}
			return result;
		}

		/// <summary>
		/// A non-empty reference designator takes priority. If it finds nothing, the item id is not
		/// tried. Otherwise the item id is tried as an item id, then as an instance name, then as
		/// an identifier number.
		/// </summary>
		public bool ChangeExistsInDataSet(EDMDChange change)
		{
			string refDes = "";
			string itemId = "";
			EDMDItem itemByRefDes = null;
			itemId = change.GetItemId();
			refDes = change.GetRefDes();
			if (!string.IsNullOrEmpty(refDes))
			{
				itemByRefDes = GetItemByRefDes(refDes, Items());
			}
			else if (!string.IsNullOrEmpty(itemId))
			{
				itemByRefDes = GetItemById(itemId, Items());
				if (itemByRefDes == null)
				{
					itemByRefDes = GetItemByInstanceName(itemId, Items());
				}
				if (itemByRefDes == null)
				{
					itemByRefDes = GetItemByIdentifierNumber(itemId, Items());
				}
			}
			return itemByRefDes != null;
		}

		public int CopyCompleteItemTo(EDMDChange change, ref EDMDDataSetBody destBody, bool copyReference)
		{
			string itemId = change.GetItemId();
			string refDes = change.GetRefDes();
			return CopyCompleteItemTo(itemId, refDes, ref destBody, copyReference);
		}

		/// <summary>
		/// Returns how many objects were added to destBody, since each successful AddObject adds 1.
		/// A null destBody is replaced by a new body that reaches the caller through the ref
		/// parameter. When copyReference is false, each copy is added with a new prefixed id. The
		/// item is looked up in the same order as in ChangeExistsInDataSet.
		/// </summary>
		public int CopyCompleteItemTo(string itemId, string refDes, ref EDMDDataSetBody destBody, bool copyReference)
		{
			int num = 0;
			string newId = "";
			if (destBody == null)
			{
				destBody = new EDMDDataSetBody();
			}
			EDMDItem eDMDItem = null;
			EDMDItem itemById = null;
			EDMDShapeElement eDMDShapeElement = null;
			EDMDPolyLine polyLine = null;
			EDMDCartesianPoint[] points = null;
			EDMDCurveSet2d eDMDCurveSet2d = null;
			EDMDCompositeCurve[] array = null;
			EDMDCircleCenter circleCenter = null;
			EDMDItemShape eDMDItemShape = null;
			if (!string.IsNullOrEmpty(refDes))
			{
				eDMDItem = GetItemByRefDes(refDes, Items());
			}
			else if (!string.IsNullOrEmpty(itemId))
			{
				eDMDItem = GetItemById(itemId, Items());
				if (eDMDItem == null)
				{
					eDMDItem = GetItemByInstanceName(itemId, Items());
				}
				if (eDMDItem == null)
				{
					eDMDItem = GetItemByIdentifierNumber(itemId, Items());
				}
			}
			if (eDMDItem != null)
			{
				// Follows the instance's ItemInstance.Item reference to the item that defines it.
				// The definition's Shape is then looked for in turn among assembly components,
				// keep-ins, keep-outs and inter-stratum features, and the first match supplies the
				// shape element id.
				itemById = eDMDItem.ItemInstance != null ? GetItemById(eDMDItem.ItemInstance.Item, Items()) : null;
				if (itemById != null)
				{
					eDMDItemShape = GetAssemblyComponentById(itemById.Shape);
					if (eDMDItemShape == null)
					{
						eDMDItemShape = GetKeepInById(itemById.Shape);
						if (eDMDItemShape == null)
						{
							eDMDItemShape = GetKeepOutById(itemById.Shape);
							if (eDMDItemShape == null)
							{
								eDMDItemShape = GetInterStratumFeatureById(itemById.Shape);
								if (eDMDItemShape != null)
								{
									eDMDShapeElement = GetShapeById(eDMDItemShape.ShapeElement);
								}
							}
							else
							{
								eDMDShapeElement = GetShapeById(eDMDItemShape.ShapeElement);
							}
						}
						else
						{
							eDMDShapeElement = GetShapeById(eDMDItemShape.ShapeElement);
						}
					}
					else
					{
						eDMDShapeElement = GetShapeById(eDMDItemShape.ShapeElement);
					}
				}
			}
			// Records are copied from shape element up to instance item. Each parent's reference
			// is then set to the id its child received, which is why the shape element must be
			// added before the item shape, and so on up the chain.
			if (eDMDShapeElement != null)
			{
				eDMDShapeElement = (EDMDShapeElement)eDMDShapeElement.CopyTo("", copyReference);
				// newId is shared by every AddObject call and reset by each one, so it must be
				// read right after the call that set it.
				num += destBody.AddObject(eDMDShapeElement, ref newId, !copyReference);
				eDMDShapeElement.id = newId;
			}
			if (eDMDItemShape != null)
			{
				eDMDItemShape = (EDMDItemShape)eDMDItemShape.CopyTo("", copyReference);
				num += destBody.AddObject(eDMDItemShape, ref newId, !copyReference);
				eDMDItemShape.id = newId;
				if (eDMDShapeElement != null)
				{
					eDMDItemShape.ShapeElement = eDMDShapeElement.id;
				}
			}
			if (itemById != null)
			{
				itemById = (EDMDItem)itemById.CopyTo("", copyReference);
				num += destBody.AddObject(itemById, ref newId, !copyReference);
				itemById.id = newId;
				if (eDMDItemShape != null)
				{
					itemById.Shape = eDMDItemShape.id;
				}
			}
			if (eDMDItem != null)
			{
				eDMDItem = (EDMDItem)eDMDItem.CopyTo("", copyReference);
				num += destBody.AddObject(eDMDItem, ref newId, !copyReference);
				eDMDItem.id = newId;
				if (itemById != null)
				{
					eDMDItem.ItemInstance.Item = itemById.id;
				}
			}
			if (eDMDShapeElement != null)
			{
				// The shape's defining geometry is resolved here. These ids belong to the source
				// body, so lookups on the copies still find the source records.
				eDMDCurveSet2d = GetCurveSet(eDMDShapeElement.DefiningShape);
				if (eDMDCurveSet2d != null)
				{
					eDMDCurveSet2d = (EDMDCurveSet2d)eDMDCurveSet2d.CopyTo("", copyReference);
					num += destBody.AddObject(eDMDCurveSet2d, ref newId, !copyReference);
					eDMDShapeElement.DefiningShape = newId;
					array = GetCompositeCurves(eDMDCurveSet2d);
					if (array != null)
					{
						// Cleared so the copied curve set lists only the ids of the copies
						// appended below, not the source ids.
						eDMDCurveSet2d.DetailedGeometricModelElement = null;
						EDMDCompositeCurve[] array2 = array;
						foreach (EDMDCompositeCurve eDMDCompositeCurve in array2)
						{
							if (eDMDCompositeCurve.angleObj != null)
							{
								eDMDCompositeCurve.angleObj = (EDMDAngleProperty)eDMDCompositeCurve.angleObj.CopyTo("", copyReference);
								num += destBody.AddObject(eDMDCompositeCurve.angleObj, ref newId, !copyReference);
								eDMDCompositeCurve.angleObj.id = newId;
								Common.AddItem(ref eDMDCurveSet2d.DetailedGeometricModelElement, newId, "", false);
								points = GetPoints(eDMDCompositeCurve.angleObj);
								// StartPoint is emptied so the loop can use "" to mean "first
								// point not yet stored". With three points, the first becomes
								// StartPoint and the third is left as EndPoint.
								eDMDCompositeCurve.angleObj.StartPoint = "";
								eDMDCompositeCurve.angleObj.EndPoint = "";
								if (points != null)
								{
									EDMDCartesianPoint[] array3 = points;
									foreach (EDMDCartesianPoint eDMDCartesianPoint in array3)
									{
										num += destBody.AddObject(eDMDCartesianPoint.CopyTo("", copyReference), ref newId, !copyReference);
										if (eDMDCompositeCurve.angleObj.StartPoint == "")
										{
											eDMDCompositeCurve.angleObj.StartPoint = newId;
										}
										else
										{
											eDMDCompositeCurve.angleObj.EndPoint = newId;
										}
									}
								}
							}
							else if (eDMDCompositeCurve.circleCentreObj != null)
							{
								eDMDCompositeCurve.circleCentreObj = (EDMDCircleCenter)eDMDCompositeCurve.circleCentreObj.CopyTo("", copyReference);
								num += destBody.AddObject(eDMDCompositeCurve.circleCentreObj, ref newId, !copyReference);
								Common.AddItem(ref eDMDCurveSet2d.DetailedGeometricModelElement, newId, "", false);
								// The circle's centre point is copied separately, and newId then
								// holds the point's id, which becomes the copied circle's Center.
								num += destBody.AddObject(GetPointById(eDMDCompositeCurve.circleCentreObj.Center, CartesianPoint5).CopyTo("", copyReference), ref newId, !copyReference);
								eDMDCompositeCurve.circleCentreObj.Center = newId;
							}
							else
							{
								// A composite curve with neither an arc nor a circle centre is
								// treated as a polyline.
								eDMDCompositeCurve.polyLineObj = (EDMDPolyLine)eDMDCompositeCurve.polyLineObj.CopyTo("", copyReference);
								num += destBody.AddObject(eDMDCompositeCurve.polyLineObj, ref newId, !copyReference);
								eDMDCompositeCurve.polyLineObj.id = newId;
								Common.AddItem(ref eDMDCurveSet2d.DetailedGeometricModelElement, newId, "", false);
								// Points are read from the copy while it still holds the source
								// point ids. Point is then cleared so AddPoint rebuilds the list
								// from the new ids in the same order.
								points = GetPoints(eDMDCompositeCurve.polyLineObj);
								eDMDCompositeCurve.polyLineObj.Point = null;
								if (points != null)
								{
									EDMDCartesianPoint[] array4 = points;
									foreach (EDMDCartesianPoint eDMDCartesianPoint2 in array4)
									{
										num += destBody.AddObject(eDMDCartesianPoint2.CopyTo("", copyReference), ref newId, !copyReference);
										eDMDCompositeCurve.polyLineObj.AddPoint(newId);
									}
								}
							}
						}
					}
				}
				else
				{
					// Without a curve set, DefiningShape is tried in turn as a circle centre, as a
					// single point and as a polyline.
					circleCenter = GetCircleCentreById(eDMDShapeElement.DefiningShape);
					if (circleCenter != null)
					{
						circleCenter = (EDMDCircleCenter)circleCenter.CopyTo("", copyReference);
						num += destBody.AddObject(circleCenter, ref newId, !copyReference);
						eDMDShapeElement.DefiningShape = newId;
						num += destBody.AddObject(GetPointById(circleCenter.Center, CartesianPoint5).CopyTo("", copyReference), ref newId, !copyReference);
						circleCenter.Center = newId;
					}
					else if (GetPointById(eDMDShapeElement.DefiningShape, CartesianPoint5) != null)
					{
						num += destBody.AddObject(GetPointById(eDMDShapeElement.DefiningShape, CartesianPoint5).CopyTo("", copyReference), ref newId, !copyReference);
						eDMDShapeElement.DefiningShape = newId;
					}
					else
					{
						polyLine = GetPolyLine(eDMDShapeElement.DefiningShape);
						if (polyLine != null)
						{
							// Points are fetched from the source polyline before the copy's Point
							// list is cleared.
							points = GetPoints(polyLine);
							polyLine = (EDMDPolyLine)polyLine.CopyTo("", copyReference);
							polyLine.Point = null;
							num += destBody.AddObject(polyLine, ref newId, !copyReference);
							eDMDShapeElement.DefiningShape = newId;
							if (points != null)
							{
								EDMDCartesianPoint[] array5 = points;
								foreach (EDMDCartesianPoint eDMDCartesianPoint3 in array5)
								{
									num += destBody.AddObject(eDMDCartesianPoint3.CopyTo("", copyReference), ref newId, !copyReference);
									polyLine.AddPoint(newId);
								}
							}
						}
					}
				}
			}
			return num;
		}

		/// <summary>
		/// Registers obj in the array matching its exact runtime type, so a subclass of a listed
		/// type falls through and returns 0. A null obj also returns 0. When createNewId is true, a
		/// MERGED… prefix is passed for the new id. Each cached m… array is updated only when it
		/// has already been built. Arcs have no such cache.
		/// </summary>
		private int AddObject(EDMDObject obj, ref string newId, bool createNewId)
		{
			newId = "";
			string pre = "";
			if (obj == null)
			{
				return 0;
			}
			if (obj.GetType() == typeof(EDMDItem))
			{
				if (createNewId)
				{
					pre = "MERGEDITEM_";
				}
				Common.AddItem(ref Item5, (EDMDItem)obj, pre, createNewId, !createNewId);
				if (mItems != null)
				{
					Common.AddItem(ref mItems, (EDMDItem)obj, "", false);
				}
			}
			else if (obj.GetType() == typeof(EDMDInterStratumFeature))
			{
				if (createNewId)
				{
					pre = "MERGEDISF_";
				}
				Common.AddItem(ref InterStratumFeature5, (EDMDInterStratumFeature)obj, pre, createNewId, !createNewId);
				if (mIntStratumFeats != null)
				{
					Common.AddItem(ref mIntStratumFeats, (EDMDInterStratumFeature)obj, "", false);
				}
			}
			else if (obj.GetType() == typeof(EDMDKeepIn))
			{
				if (createNewId)
				{
					pre = "MERGEDKEEPIN_";
				}
				Common.AddItem(ref KeepIn5, (EDMDKeepIn)obj, pre, createNewId, !createNewId);
				if (mKeepIns != null)
				{
					Common.AddItem(ref mKeepIns, (EDMDKeepIn)obj, "", false);
				}
			}
			else if (obj.GetType() == typeof(EDMDKeepOut))
			{
				if (createNewId)
				{
					pre = "MERGEDKEEPOUT_";
				}
				Common.AddItem(ref KeepOut5, (EDMDKeepOut)obj, pre, createNewId, !createNewId);
				if (mKeepOuts != null)
				{
					Common.AddItem(ref mKeepOuts, (EDMDKeepOut)obj, "", false);
				}
			}
			else if (obj.GetType() == typeof(EDMDAssemblyComponent))
			{
				if (createNewId)
				{
					pre = "MERGEDCOMP_";
				}
				Common.AddItem(ref AssemblyComponent5, (EDMDAssemblyComponent)obj, pre, createNewId, !createNewId);
				if (mAssyComponents != null)
				{
					Common.AddItem(ref mAssyComponents, (EDMDAssemblyComponent)obj, "", false);
				}
			}
			else if (obj.GetType() == typeof(EDMDShapeElement))
			{
				if (createNewId)
				{
					pre = "MERGEDSHAPE_";
				}
				Common.AddItem(ref ShapeElement, (EDMDShapeElement)obj, pre, createNewId, !createNewId);
				if (mShapes != null)
				{
					Common.AddItem(ref mShapes, (EDMDShapeElement)obj, "", false);
				}
			}
			else if (obj.GetType() == typeof(EDMDCurveSet2d))
			{
				if (createNewId)
				{
					pre = "MERGEDCURVESET2d_";
				}
				Common.AddItem(ref CurveSet2d5, (EDMDCurveSet2d)obj, pre, createNewId, !createNewId);
				if (mCurveSets != null)
				{
					Common.AddItem(ref mCurveSets, (EDMDCurveSet2d)obj, "", false);
				}
			}
			else if (obj.GetType() == typeof(EDMDCircleCenter))
			{
				if (createNewId)
				{
					pre = "MERGEDCIRCLE_";
				}
				Common.AddItem(ref CircleCentre5, (EDMDCircleCenter)obj, pre, createNewId, !createNewId);
				if (mCircleCentres != null)
				{
					Common.AddItem(ref mCircleCentres, (EDMDCircleCenter)obj, "", false);
				}
			}
			else if (obj.GetType() == typeof(EDMDAngleProperty))
			{
				if (createNewId)
				{
					pre = "MERGEDARC_";
				}
				Common.AddItem(ref Arc, (EDMDAngleProperty)obj, pre, createNewId, !createNewId);
			}
			else if (obj.GetType() == typeof(EDMDCartesianPoint))
			{
				if (createNewId)
				{
					pre = "MERGEDPOINT_";
				}
				Common.AddItem(ref CartesianPoint5, (EDMDCartesianPoint)obj, pre, createNewId, !createNewId);
				if (mPoints != null)
				{
					Common.AddItem(ref mPoints, (EDMDCartesianPoint)obj, "", false);
				}
			}
			else
			{
				if (!(obj.GetType() == typeof(EDMDPolyLine)))
				{
					return 0;
				}
				if (createNewId)
				{
					pre = "MERGEDPOLYLINE_";
				}
				Common.AddItem(ref PolyLine5, (EDMDPolyLine)obj, pre, createNewId, !createNewId);
				if (mPolyLines != null)
				{
					Common.AddItem(ref mPolyLines, (EDMDPolyLine)obj, "", false);
				}
			}
			// newId is taken from obj after registration, so callers get the id actually stored.
			newId = obj.id;
			return 1;
		}

		/// <summary>
		/// Keeps an item when a non-empty number differs from its identifier number, or a non-empty
		/// id differs from its id. Every other item is removed, so two empty filters remove all
		/// items. For example, id="" with number="N1" removes each item numbered N1. If nothing is
		/// kept, Item5 becomes null.
		/// </summary>
		public void DeleteItem(string id, string number, bool deleteShape, bool deleteItemInstance)
		{
			EDMDItem[] array = null;
			int num = 0;
			string[] array2 = null;
			int num2 = 0;
			Hashtable hashtable = new Hashtable();
			EDMDItem[] item = Item5 ?? new EDMDItem[0];
			// References to each definition item are counted over the whole list, kept and removed
			// items alike, before anything is deleted.
			foreach (EDMDItem eDMDItem in item)
			{
				if (eDMDItem.ItemInstance != null)
				{
					if (hashtable.ContainsKey(eDMDItem.ItemInstance.Item))
					{
						hashtable[eDMDItem.ItemInstance.Item] = (int)hashtable[eDMDItem.ItemInstance.Item] + 1;
					}
					else
					{
						hashtable.Add(eDMDItem.ItemInstance.Item, 1);
					}
				}
				if ((number != "" && eDMDItem.Identifier.Number != number) || (id != "" && eDMDItem.id != id))
				{
					Array.Resize(ref array, num + 1);
					array[num] = eDMDItem;
					num++;
					continue;
				}
				if (deleteShape)
				{
					DeleteShape(eDMDItem.Shape);
				}
				if (deleteItemInstance && eDMDItem.ItemInstance != null)
				{
					Array.Resize(ref array2, num2 + 1);
					array2[num2] = eDMDItem.ItemInstance.Item;
					num2++;
				}
			}
			Item5 = array;
			if (array2 == null)
			{
				return;
			}
			string[] array3 = array2;
			// A definition item is deleted by a recursive call only when the removed instance was
			// its sole reference (count 1). Definitions shared with other items stay.
			foreach (string key in array3)
			{
				if ((int)hashtable[key] == 1)
				{
					DeleteItem(key, "", deleteShape, deleteItemInstance);
				}
			}
		}

		/// <summary>
		/// Resolves the shape's curve set and removes it from CurveSet2d5 by reference, deleting
		/// its polylines, arcs, circles and points as well.
		/// </summary>
		public void DeleteCurveSet(EDMDShapeElement shape)
		{
			EDMDCurveSet2d definingShape = GetDefiningShape(shape);
			EDMDCurveSet2d[] array = null;
			int num = 0;
			if (CurveSet2d5 == null)
			{
				return;
			}
			// The result array starts at full length and shrinks by one per removed entry. Four
			// curve sets with one match leave an array of length 3, filled in the original order.
			Array.Resize(ref array, CurveSet2d5.Length);
			EDMDCurveSet2d[] curveSet2d = CurveSet2d5;
			foreach (EDMDCurveSet2d eDMDCurveSet2d in curveSet2d)
			{
				if (eDMDCurveSet2d != definingShape)
				{
					array[num] = eDMDCurveSet2d;
					num++;
					continue;
				}
				Array.Resize(ref array, array.Length - 1);
				DeleteGeometry(eDMDCurveSet2d);
			}
			CurveSet2d5 = array;
		}

		/// <summary>
		/// A composite curve may hold any mix of arc, circle and polyline, and each non-null part
		/// is deleted. A null curve set does nothing.
		/// </summary>
		public void DeleteGeometry(EDMDCurveSet2d cs)
		{
			EDMDCompositeCurve[] array = null;
			if (cs != null)
			{
				array = GetCompositeCurves(cs);
				if (array != null)
				{
					EDMDCompositeCurve[] array2 = array;
					foreach (EDMDCompositeCurve eDMDCompositeCurve in array2)
					{
						if (eDMDCompositeCurve.angleObj != null)
						{
							DeleteAngle(eDMDCompositeCurve.angleObj);
						}
						if (eDMDCompositeCurve.circleCentreObj != null)
						{
							DeleteCircle(eDMDCompositeCurve.circleCentreObj);
						}
						if (eDMDCompositeCurve.polyLineObj != null)
						{
							DeletePolyline(eDMDCompositeCurve.polyLineObj);
						}
					}
				}
			}
		}

		/// <summary>
		/// Removes pl, compared by reference, and the points it lists.
		/// </summary>
		public void DeletePolyline(EDMDPolyLine pl)
		{
			EDMDPolyLine[] array = null;
			int num = 0;
			// A null or empty PolyLine5 ends up null, because the result array is never allocated.
			if (PolyLine5 != null && PolyLine5.Length > 0)
			{
				Array.Resize(ref array, PolyLine5.Length);
				EDMDPolyLine[] polyLine = PolyLine5;
				foreach (EDMDPolyLine eDMDPolyLine in polyLine)
				{
					if (eDMDPolyLine != pl)
					{
						array[num] = eDMDPolyLine;
						num++;
						continue;
					}
					// Points are removed by the ids the polyline lists. Points shared with other
					// geometry are removed too.
					Array.Resize(ref array, array.Length - 1);
					if (eDMDPolyLine.Point != null)
					{
						string[] point = eDMDPolyLine.Point;
						foreach (string point2 in point)
						{
							DeletePoint(point2);
						}
					}
				}
			}
			PolyLine5 = array;
		}

		/// <summary>
		/// Removes the assembly components whose ShapeElement is shape.id. A null shape leaves it
		/// unchanged.
		/// </summary>
		public void DeleteAssyComponent(EDMDShapeElement shape)
		{
			EDMDAssemblyComponent[] array = null;
			int num = 0;
			if (shape != null)
			{
				if (AssemblyComponent5 != null && AssemblyComponent5.Length > 0)
				{
					Array.Resize(ref array, AssemblyComponent5.Length);
					EDMDAssemblyComponent[] assemblyComponent = AssemblyComponent5;
					foreach (EDMDAssemblyComponent eDMDAssemblyComponent in assemblyComponent)
					{
						// Compares by id string, so every component pointing at the shape is
						// removed. An empty list becomes null.
						if (eDMDAssemblyComponent.ShapeElement != shape.id)
						{
							array[num] = eDMDAssemblyComponent;
							num++;
						}
						else
						{
							Array.Resize(ref array, array.Length - 1);
						}
					}
				}
				AssemblyComponent5 = array;
			}
		}

		/// <summary>
		/// Removes points by id. A null id leaves CartesianPoint5 unchanged.
		/// </summary>
		public void DeletePoint(string pointId)
		{
			EDMDCartesianPoint[] array = null;
			int num = 0;
			if (pointId != null)
			{
				if (CartesianPoint5 != null && CartesianPoint5.Length > 0)
				{
					Array.Resize(ref array, CartesianPoint5.Length);
					EDMDCartesianPoint[] cartesianPoint = CartesianPoint5;
					foreach (EDMDCartesianPoint eDMDCartesianPoint in cartesianPoint)
					{
						// Every point with a matching id is removed, including duplicates. A null
						// or empty array ends up null.
						if (eDMDCartesianPoint.id != pointId)
						{
							array[num] = eDMDCartesianPoint;
							num++;
						}
						else
						{
							Array.Resize(ref array, array.Length - 1);
						}
					}
				}
				CartesianPoint5 = array;
			}
		}

		/// <summary>
		/// Removes angle, compared by reference, along with its start and end points.
		/// </summary>
		public void DeleteAngle(EDMDAngleProperty angle)
		{
			EDMDAngleProperty[] array = null;
			int num = 0;
			// A null or empty Arc array ends up null.
			if (Arc != null && Arc.Length > 0)
			{
				Array.Resize(ref array, Arc.Length);
				EDMDAngleProperty[] arc = Arc;
				foreach (EDMDAngleProperty eDMDAngleProperty in arc)
				{
					if (eDMDAngleProperty != angle)
					{
						array[num] = eDMDAngleProperty;
						num++;
						continue;
					}
					Array.Resize(ref array, array.Length - 1);
					DeletePoint(eDMDAngleProperty.StartPoint);
					DeletePoint(eDMDAngleProperty.EndPoint);
				}
			}
			Arc = array;
		}

		/// <summary>
		/// Removes circle and its centre point.
		/// </summary>
		public void DeleteCircle(EDMDCircleCenter circle)
		{
			EDMDCircleCenter[] array = null;
			int num = 0;
			if (CircleCentre5 != null && CircleCentre5.Length > 0)
			{
				Array.Resize(ref array, CircleCentre5.Length);
				EDMDCircleCenter[] circleCentre = CircleCentre5;
				foreach (EDMDCircleCenter eDMDCircleCenter in circleCentre)
				{
					if (eDMDCircleCenter != circle)
					{
						array[num] = eDMDCircleCenter;
						num++;
						continue;
					}
					Array.Resize(ref array, array.Length - 1);
					// Deletes the centre of the argument circle, which is the same object as the
					// matched entry.
					DeletePoint(circle.Center);
				}
			}
			CircleCentre5 = array;
		}

		/// <summary>
		/// shapeId may name an assembly component, in which case its ShapeElement is used, or a
		/// shape element directly. Nothing changes if neither resolves.
		/// </summary>
		public void DeleteShape(string shapeId)
		{
			EDMDAssemblyComponent assemblyComponentById = GetAssemblyComponentById(shapeId);
			EDMDShapeElement eDMDShapeElement = null;
			EDMDShapeElement[] array = null;
			int num = 0;
			if (assemblyComponentById == null)
			{
				eDMDShapeElement = GetShapeById(shapeId);
			}
			else
			{
				eDMDShapeElement = GetShapeById(assemblyComponentById.ShapeElement);
			}
			if (eDMDShapeElement != null)
			{
				Array.Resize(ref array, ShapeElement.Length);
				EDMDShapeElement[] shapeElement = ShapeElement;
				foreach (EDMDShapeElement eDMDShapeElement2 in shapeElement)
				{
					// The matched shape element is dropped by reference, along with every assembly
					// component that points at it and its curve set with all the geometry in it.
					if (eDMDShapeElement2 != eDMDShapeElement)
					{
						array[num] = eDMDShapeElement2;
						num++;
						continue;
					}
					Array.Resize(ref array, array.Length - 1);
					DeleteAssyComponent(eDMDShapeElement);
					DeleteCurveSet(eDMDShapeElement);
				}
				ShapeElement = array;
			}
		}
	}
}
