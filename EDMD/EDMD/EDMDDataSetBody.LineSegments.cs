using System;
using System.Collections;
using System.Xml.Serialization;
using cwUDTDEF;
using System.Diagnostics;
using System.ComponentModel;
using System.Xml.Schema;

namespace EDMD
{
	//________________________________________________________________
	//DataSetBody is a separate class instead of an inner class for 
	//the purpose of being able to use the set method to add 
	//elements after the XML Document has been created.
	//If this object is added as an inner object without the xInclude
	//capability it must be disabled in the Set Method when serializing
	//or the EDM Designer will throw a User Unhandled Error.
	//The set method is used in case a new item is added to the 
	//Body Element after being instantiated during Marshalling within
	//the StepMate Manager application.  This was necessary to avoid
	//using complex data types undefined within this namespace.
	
	public partial class EDMDDataSetBody : EDMDBase
	{
		//________________________________________________________________
		//Purpose:   Set the parameters in EDMDLineSegment with the data 
		//           contained in the udt LineSegment class   
		//Arguments: points to be converted to LineSegments, the
		//				Extrusion where these objects belongs, x and y
		//				modifications
		//Returns:   the line segments of the extrusion
		//________________________________________________________________
		private clsLineSegment[] PointArrayToUDTLineSegments(EDMDCartesianPoint[] points, clsExtrusion Extrusion, EDMDAngleProperty arc, double offsetX, double offsetY)
		{
			// Each point after the first closes the open segment and, unless it is the last point,
			// opens the next one. For 3 points, p1 opens A, p2 closes A and opens B, and p3 closes
			// B, giving 2 segments.
			int pointCount = 0;
			int segmentCount = 0;
			clsLineSegment lastLineSegment = null;
			
			// With no points or no extrusion nothing is built, and the caller gets null instead of
			// the extrusion's segments.
			if (points == null || Extrusion == null)
			{
				return null;
			}

			segmentCount = points.Length;
			
			foreach(EDMDCartesianPoint point in points)
			{
				pointCount++;
				if (lastLineSegment == null)
				{
					// The first point only opens a segment, because there is no earlier segment to
					// close.
					lastLineSegment = point.ToLineSegment(Extrusion, null, arc, offsetX, offsetY, mUnits);
				}
				else
				{
					// This call completes the open segment with this point as its end.
					point.ToLineSegment(Extrusion, lastLineSegment, arc, offsetX, offsetY, mUnits);
					// The last point only closes a segment, so an open path with N points yields
					// N-1 segments.
					if (pointCount < segmentCount)
					{
						lastLineSegment = point.ToLineSegment(Extrusion, null, arc, offsetX, offsetY, mUnits);
					}
					else
					{
						lastLineSegment = null;	
					}
				}
			}
			// This returns every segment the extrusion holds, including any added before this
			// call.
			return Extrusion.LineSegments;
		}

		/// <summary>
		/// Matching uses the point's own Equals, so two different point objects with equal values
		/// count as present.
		/// </summary>
		private bool ContainsPoint(EDMDCartesianPoint point, ArrayList points)
		{
			if (points != null && point != null)
			{
				foreach(EDMDCartesianPoint ddPoint in points)
				{
					if (point.Equals(ddPoint))
					{
						return true;
					}
				}
			}
			return false;
		}
		
		/// <summary>
		/// A null array counts as not found. This lets the first arc go into a list that starts out
		/// null.
		/// </summary>
		private bool ContainsArc(EDMDAngleProperty arc, EDMDAngleProperty[] arcs)
		{
			if (arcs != null)
			{
				foreach(EDMDAngleProperty dArc in arcs)
				{
					if (dArc.Equals(arc))
					{
						return true;
					}
				}
			}
			return false;
		}

		//________________________________________________________________
		//Purpose:   Take an array of CartesianPoints and add these items to
		//the data set
		//Arguments: Points to add
		//Returns:   void
		//Modified : 	
		//________________________________________________________________
		private void AddPoints(EDMDCartesianPoint[] points, string prefix)
		{
			
			// Arcs are tracked only within this call, so an arc shared by neighbouring points is
			// written once. Arcs from earlier calls are not checked.
			EDMDAngleProperty[] startArcs = null;

			
			if (points != null)
			{

				foreach(EDMDCartesianPoint pt in points)
				{
					// Every point is added with a prefixed id. Its end arc and circle centre go
					// into their own lists.
					Common.AddItem<EDMDCartesianPoint>(ref this.CartesianPoint5, pt, prefix + "POINT", true);
					// A point's end arc is often the start arc of the next point, so the check
					// keeps it from being added twice.
					if (pt.GetEndArc() != null && !ContainsArc(pt.GetEndArc(), startArcs))
					{
						Common.AddItem<EDMDAngleProperty>(ref startArcs, pt.GetEndArc(), "", false);
						Common.AddItem<EDMDAngleProperty>(ref this.Arc, pt.GetEndArc(), prefix + "ARC", true);
					}
					
					if (pt.GetCircle() != null)
					{
						Common.AddItem<EDMDCircleCenter>(ref CircleCentre5, pt.GetCircle(), prefix + "CIRCLECENTER", true);
					}
				}
			}
		}

		//________________________________________________________________
		//Purpose:   Indicate if any item in the data set has a modification
		//Returns:   True if at least one item has the ACCEPT element
		//Modified : 	
		//________________________________________________________________
		public bool HasAcceptItem()
		{
			EDMDItem[] items;
			// The set counts as modified as soon as one item has an Accept element, and the search
			// stops there.
			items = Items();
			if (items != null)
			{
				foreach(EDMDItem item in items)
				{
					if (item.Accept != null)
					{
						return true;
					}
				}
			}
			return false;
		}
		
		//________________________________________________________________
		//Purpose:   Set the parameters in EDMDCartesianPoint with the data 
		//           contained in the udt LineSegment class, this will good for 
		//			 boarditems that are based off RoutePoints, Exclusions
		//Arguments: points to be converted to PArray
		//Returns:   the points
		//________________________________________________________________
		private EDMDCartesianPoint[] PointArrayFromUDTLineSegments(clsLineSegment[] lineSegments, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits, double xOffset, double yOffset, string prefix, bool zeroPoints)
		{
			EDMDCartesianPoint[] points = null;
			EDMDCartesianPoint[] newPoints = null;
			clsLineSegment lineSegment = null;
			EDMDAngleProperty arcParameter = null;
			int segmentCount = 0;
			EDMDCartesianPoint endpoint = null;
			double xOff = 0;
			double yOff = 0;

			if (lineSegments == null)
			{
				return null;
			}

			// Segments share endpoints, so after the first segment each new point is checked
			// against the last and first points already kept. Only distinct points are appended.
			for (int i=0; i < lineSegments.Length; i++)
			{
				lineSegment = lineSegments[i];
				segmentCount++;
	
				// Null entries are skipped, but they still count toward segmentCount.
				if (lineSegment != null)
				{
					newPoints = EDMDCartesianPoint.FromLineSegment(lineSegment, units, angUnits);
					
					// The first segment's points are taken whole and start the list that later
					// points are compared against.
					if (points == null)
					{
						Common.AddToArray(newPoints, ref points);
					}
					else
					{
						for(int k=0; k < newPoints.Length; k++)
						{
							EDMDCartesianPoint point = newPoints[k];
							// A point is kept only if it differs from both the current last point
							// and the first point. A point equal to the first one closes the
							// outline.
							if (!point.Equals(points[points.Length -1]) && !point.Equals(points[0]))
							{
								Array.Resize(ref points, points.Length + 1);
								points[points.Length - 1] = point;
							}
							else
							{
								// modify the start and end points of arcs
	
								// get the end arc
								arcParameter = point.GetEndArc();
								
								// A duplicate that matches the first point maps to the first kept
								// point. Any other duplicate maps to the last kept point.
								if (point.Equals(points[0]))
								{
									endpoint = points[0];
								}
								else
								{
									endpoint = points[points.Length -1];
								}
								
								// Arcs that refer to the dropped duplicate are repointed at the
								// kept point object, so every arc endpoint is a point that stays
								// in the list.
								if (arcParameter != null)
								{
									if (point.Equals(arcParameter.GetStartPoint()))
									{
										arcParameter.SetStartPoint(endpoint);
									}
									if (point.Equals(arcParameter.GetEndPoint()))
									{
										arcParameter.SetEndPoint(endpoint);
									}
								}
								// get the start arc
								arcParameter = point.GetStartArc();
								if (arcParameter != null)
								{
									if (point.Equals(arcParameter.GetStartPoint()))
									{
										arcParameter.SetStartPoint(endpoint);
									}
									if (point.Equals(arcParameter.GetEndPoint()))
									{
										arcParameter.SetEndPoint(endpoint);
									}
								}
							}
						}
					}
				}
			}
			
			// Offsets are given in metric and are converted to the output units before they are
			// added to the string coordinates.
			if (xOffset != 0 || yOffset != 0)
			{
				if (points != null)
				{
					for (int p=0; p < points.Length; p++)
					{
						// Coordinates are stored as strings, so each shift parses, adds and
						// formats the value again.
						points[p].X.Value = (double.Parse(points[p].X.Value) + ConvertUnits(xOffset, UnitsEnum.Metric, units)).ToString();
						points[p].Y.Value = (double.Parse(points[p].Y.Value) + ConvertUnits(yOffset, UnitsEnum.Metric, units)).ToString();
					}
				}
			}
			
			// The shift worked out from the first point is applied when either xOff or yOff
			// is non-zero.
			if (zeroPoints && points != null)
			{
				xOff = -double.Parse(points[0].X.Value);
				
				yOff = -double.Parse(points[0].Y.Value);
				
				if (xOff != 0 || yOff != 0)
				{
					for (int p=0; p < points.Length; p++)
					{
						points[p].X.Value = (double.Parse(points[p].X.Value) + xOff).ToString();
						points[p].Y.Value = (double.Parse(points[p].Y.Value) + yOff).ToString();
					}
				}
			}
			
			// The points are registered in the data set after all offsets, so the stored values
			// match the returned ones. A null result adds nothing.
			AddPoints(points, prefix);
			
			return points;
		}
		/// <summary>
		/// geoType is not used here. An empty keepout, with no name and no extrusion, is returned
		/// when the line has no points.
		/// </summary>
		private clsKeepout GetKeepoutFromPolyLine(EDMDPolyLine pLine, clsBaseComponent.ComponentType geoType, clsBaseComponent.ComponentType compType, string keepOutName)
		{
			clsKeepout keepout = new clsKeepout();
			clsExtrusion extrusion = null;
			EDMDCartesianPoint[] points = null;

			if (pLine != null)
			{
				points = GetPoints(pLine);
				if (points != null)
				{
					keepout.Name = keepOutName;
					keepout.Type = compType;
					extrusion =	keepout.Shape.AddExtrusion();
					extrusion.Name = keepOutName;
					// zMin and zMax are both 0 and the extrusion type is OPEN, so the keepout is
					// flat open line work rather than a closed solid.
					extrusion.zMin = 0;
					extrusion.zMax = 0;
					extrusion.ExtrudeType = clsExtrusion.enmExtrudeType.OPEN;
					// No arc and no offset are passed, so the line work becomes straight segments
					// at its own coordinates.
					PointArrayToUDTLineSegments(points, extrusion, null, 0, 0);
				}
			}
			return keepout;
				
		}
		
		
		//________________________________________________________________
		//Purpose:   To move any type of EDM-D line work to a keepout
		//Arguments: the line collection, the geometry type, the component
		//type and the name of the keepout.
		//Modified: 9/16/08 - add this to handle linework from info and silk layers.
		//_________________________________________________________________
		private clsKeepout GetKeepoutFromCurves(EDMDCompositeCurve[] koCurves, clsBaseComponent.ComponentType geoType, clsBaseComponent.ComponentType compType, string keepOutName, bool setToZero)
		{
			// A keepout object is always returned. When koCurves is null it is left empty, with no
			// name and no extrusion.
			clsKeepout keepout = new clsKeepout();
			clsExtrusion extrusion = null;
			double xOff = 0;
			double yOff = 0;

			if (koCurves != null)
                {
                    keepout.Name = keepOutName;
                    keepout.Type = compType;
                    extrusion = keepout.Shape.AddExtrusion();
                    extrusion.Name = keepOutName;
                    extrusion.zMin = 0;
                    extrusion.zMax = 0;
                    extrusion.ExtrudeType = clsExtrusion.enmExtrudeType.OPEN;
                    ShapeFromCompositeCurves(koCurves, extrusion);
                    // With setToZero the first segment's start becomes the origin, and the shape
                    // position keeps the removed offset. A segment from (10,5) to (20,5) becomes
                    // (0,0) to (10,0), with Xpos 10 and Ypos 5.
                    if (setToZero)
                    {
                        if (extrusion != null)
                        {
                            for (int i = 0; i < extrusion.nLineSegments; i++)
                            {
                                // The offset is captured from segment 0 before segment 0 itself is
                                // shifted, so later segments use the original value.
                                if (i == 0)
                                {
                                    xOff = extrusion.LineSegments[i].x1;
                                    yOff = extrusion.LineSegments[i].y1;
                                }
                                extrusion.LineSegments[i].x1 = extrusion.LineSegments[i].x1 - xOff;
                                extrusion.LineSegments[i].y1 = extrusion.LineSegments[i].y1 - yOff;
                                extrusion.LineSegments[i].x2 = extrusion.LineSegments[i].x2 - xOff;
                                extrusion.LineSegments[i].y2 = extrusion.LineSegments[i].y2 - yOff;
                            }
                            keepout.Shape.Xpos = xOff;
                            keepout.Shape.Ypos = yOff;
                        }
                    }
				}
			return keepout;
				
		}
		
		//________________________________________________________________
		//Purpose:   To return the description for the BoardItemShape based on 
		//the component type
		//Arguments: the geometry type and a string to append to the generated string
		//Modified: 
		//_________________________________________________________________
		private string GetItemDescription(clsBaseComponent.ComponentType geoType, string appendStr)
		{
			// A non-empty suffix is trimmed and joined with a single space. For example, " TOP "
			// becomes "BOARD TOP".
			if (appendStr != "")
			{
				appendStr = " " + appendStr.Trim();
			}
				
			switch(geoType)
			{
				case clsBaseComponent.ComponentType.ANNOTATION:
					return "ANNOTATION" + appendStr;
				case clsBaseComponent.ComponentType.BOARD:
					return "BOARD" + appendStr;
				case clsBaseComponent.ComponentType.ROUTE_OUTLINE:
					return "PLACEMENT OUTLINE" + appendStr;
				case clsBaseComponent.ComponentType.ROUTE_OBSTRUCT:
					return "PLACEMENT OBSTRUCT" + appendStr;
				case clsBaseComponent.ComponentType.Component:
					return "ELECTRIC COMPONENT" + appendStr;
				case clsBaseComponent.ComponentType.FILLED_AREA:
					return "FILLED AREA" + appendStr;
				case clsBaseComponent.ComponentType.HOLE_OBSTRUCT:
					return "HOLE OBSTRUCT" + appendStr;
				case clsBaseComponent.ComponentType.MECHANICAL:
					return "MECHANICAL COMPONENT" + appendStr;
				case clsBaseComponent.ComponentType.RefPadstack:
					return "Reusable Padstack" + appendStr;
				case clsBaseComponent.ComponentType.OTHER_OUTLINE:
					return "OTHER OUTLINE" + appendStr;
				case clsBaseComponent.ComponentType.PAD:
					return "PAD" + appendStr;
				case clsBaseComponent.ComponentType.PANEL:
					return "PANEL" + appendStr;
				case clsBaseComponent.ComponentType.PIN:
					return "PIN" + appendStr;
				// RefVariant drops the suffix and shares its text with RefPadstack.
				case clsBaseComponent.ComponentType.RefVariant:
					return "Reusable Padstack";
				case clsBaseComponent.ComponentType.ROUTE:
					return "ROUTE OUTLINE" + appendStr;
				case clsBaseComponent.ComponentType.ROUTE_KEEPOUT:
					return "ROUTE OBSTRUCT" + appendStr;
				case clsBaseComponent.ComponentType.SILK_SCREEN:
					return "SILK OBSTRUCT" + appendStr;
				case clsBaseComponent.ComponentType.TEST_POINT:
					return "TESTPOINT OBSTRUCT" + appendStr;
				case clsBaseComponent.ComponentType.TRACE:
					return "TRACE" + appendStr;
				case clsBaseComponent.ComponentType.TRACE_KEEPOUT:
					return "TRACE OBSTRUCT" + appendStr;
				case clsBaseComponent.ComponentType.UNKNOWN:
					return "UNKNOWN" + appendStr;
				// VIA_KEEPOUT and ROUTE_KEEPOUT get the same description.
				case clsBaseComponent.ComponentType.VIA_KEEPOUT:
					return "ROUTE OBSTRUCT" + appendStr;
				// Types not listed return only the suffix, which still carries its leading space.
				default:
					return appendStr ?? "";
			}
		}

		//________________________________________________________________
		//Purpose:   To return the instance type string based on 
		//the component type
		//Arguments: the geometry type
		//Modified: 
		//_________________________________________________________________
		private string GetInstanceType(clsBaseComponent.ComponentType geoType)
		{
			// This overload maps a type to an instance type string. Types not listed give an empty
			// string.
			switch(geoType)
			{
				case clsBaseComponent.ComponentType.ANNOTATION:
					return "ANNOTATION";
				case clsBaseComponent.ComponentType.BOARD:
					return "BOARDOUTLINE";
				case clsBaseComponent.ComponentType.ROUTE_OUTLINE:
					return "ROUTEOUTLINE";
				case clsBaseComponent.ComponentType.ROUTE_OBSTRUCT:
					return "ROUTE OBSTRUCT";
				case clsBaseComponent.ComponentType.Component:
					return "ELECTRIC COMPONENT";
				case clsBaseComponent.ComponentType.FILLED_AREA:
					return "FILLED AREA";
				case clsBaseComponent.ComponentType.HOLE_OBSTRUCT:
					return "HOLE OBSTRUCT";
				case clsBaseComponent.ComponentType.MECHANICAL:
					return "MECHANICAL COMPONENT";
				case clsBaseComponent.ComponentType.RefPadstack:
					return "Reusable Padstack";
				case clsBaseComponent.ComponentType.OTHER_OUTLINE:
					return "OTHER OUTLINE";
				case clsBaseComponent.ComponentType.PAD:
					return "PAD";
				case clsBaseComponent.ComponentType.PANEL:
					return "PANEL";
				case clsBaseComponent.ComponentType.PIN:
					return "PIN";
				case clsBaseComponent.ComponentType.RefVariant:
					return "Reusable Padstack";
				case clsBaseComponent.ComponentType.ROUTE:
					return "ROUTE OUTLINE";
				case clsBaseComponent.ComponentType.ROUTE_KEEPOUT:
					return "ROUTE OBSTRUCT";
				case clsBaseComponent.ComponentType.SILK_SCREEN:
					return "SILK OBSTRUCT";
				case clsBaseComponent.ComponentType.TEST_POINT:
					return "TESTPOINT OBSTRUCT";
				case clsBaseComponent.ComponentType.TRACE:
					return "TRACE";
				case clsBaseComponent.ComponentType.TRACE_KEEPOUT:
					return "TRACE OBSTRUCT";
				case clsBaseComponent.ComponentType.UNKNOWN:
					return "UNKNOWN";
				case clsBaseComponent.ComponentType.VIA_KEEPOUT:
					return "ROUTE OBSTRUCT";
				default:
					return "";
			}
		}
		
		//________________________________________________________________
		//Purpose:   To return the Purpose string for a component
		//Arguments: geometry type
		//Modified : 
		//________________________________________________________________
		private string GetPurpose(clsBaseComponent.ComponentType geoType)
		{
			// The purpose string is written on keep-ins and keep-outs. Types not listed get an
			// empty purpose.
			switch(geoType)
			{
				case clsBaseComponent.ComponentType.ROUTE_OUTLINE:
					return "ComponentPlacement";
				case clsBaseComponent.ComponentType.ROUTE_OBSTRUCT:
					return "ComponentPlacement";
				case clsBaseComponent.ComponentType.VIA_KEEPOUT:
					return "Via";
				case clsBaseComponent.ComponentType.TRACE_KEEPOUT:
					return "Trace";
				case clsBaseComponent.ComponentType.RouteKeepIn:
				case clsBaseComponent.ComponentType.ROUTE:
					return "Route";
				case clsBaseComponent.ComponentType.ROUTE_KEEPOUT:
					return "Route";
				case clsBaseComponent.ComponentType.SILK_SCREEN:
					return "Silk";
				case clsBaseComponent.ComponentType.TestPointKeepOut:
				case clsBaseComponent.ComponentType.TEST_POINT:
					return "TestPoint";
				case clsBaseComponent.ComponentType.HOLE_OBSTRUCT:
					return "Pad";
				default :
					return "";
			}
		}
		
		//________________________________________________________________
		//Purpose:   To resize the keepin array and set values for keepin
		//Arguments: the geometry for this keep-in and the shapeId string
		//Return :   The keepIn Id string
		//Modified : 
		//________________________________________________________________
		private string AddKeepIn(clsBaseComponent geometry, string shapeId)
		{
			// The purpose comes from the geometry type, and the id is generated under the KEEPIN
			// prefix.
			EDMDKeepIn keepIn = new EDMDKeepIn("KEEPIN", geometry.Name, GetPurpose(geometry.Type), shapeId);
			
			Common.AddItem<EDMDKeepIn>(ref KeepIn5, keepIn, "KEEPIN", true);
			
			return keepIn.id;
		}

		
		//________________________________________________________________
		//Purpose:   To resize the stratum array and set values for the board
		//Arguments: the extrusion for this stratum and the shapeId string
		//Return :   The newly added stratum
		//Modified : 
		//_________________________________________________________________
		private EDMDStratum AddBoard(clsExtrusion ext, string shapeId)
		{
			// This overload adds a board shape to a stratum. The first board creates the stratum,
			// and later boards attach their shape to a matching stratum.
			EDMDStratum aStratum = null;
			bool alreadyThere = false;
			// With no strata yet, a primary design layer stratum is created with this shape as its
			// only element.
			if (Stratums() == null)
			{
				//the top stratum or back stratum created during file load.
				aStratum = new EDMDStratum("BOARDSTM", shapeId, "DesignLayerStratum", "PrimarySurface");
				
				//add this item to our stratum list
				Common.AddItem<EDMDStratum>(ref Stratum5, aStratum, "BOARDSTM", true);
			}
			else
			{
				//look for a stratum with the same bounds, if there is not exact match find at least one with 
				//the lower bounds - for ODB++ multiple stratums can have the same bounds, and for EDMD2.1 we only
				//import one layer based on lower bounds
				//add the shape to the list as long as it is not already in the list
				//look for a stratum with the same bounds, if not found with the same lower bounds
				aStratum = GetStratumByBounds(ext.zMin, ext.zMax);
				// When no stratum matches both bounds, one with the same lower bound is used, so
				// several layers can share one stratum.
				if (aStratum == null)
				{
					aStratum = GetStratumByLowerBound(ext.zMin);
				}
				if (aStratum == null)
				{
					aStratum = new EDMDStratum("BOARDSTM", shapeId, "DesignLayerStratum", "PrimarySurface");
					Common.AddItem<EDMDStratum>(ref Stratum5, aStratum, "BOARDSTM", true);
				}
				
				// A shape id is attached to a stratum only once.
				for (int i=0; i < aStratum.ShapeElement.GetLength(0); i++)
				{
					if (aStratum.ShapeElement[i] == shapeId)
					{
						alreadyThere = true;
						break;
					}
				}
				if (!alreadyThere)
				{
					Array.Resize(ref aStratum.ShapeElement , aStratum.ShapeElement.GetLength(0) + 1);
					aStratum.ShapeElement[aStratum.ShapeElement.GetLength(0) - 1] = shapeId;
				}
			}

			return aStratum;

				
		}
		
		//________________________________________________________________
		//Purpose:   To resize the keepout array and set values for keepout
		//Arguments: the geometry for this keepout and the shapeId string
		//Return :   The keepOut Id string
		//Modified : 
		//________________________________________________________________
		private string AddKeepOut(clsBaseComponent geometry, string shapeId)
		{
			// The id is generated under the KEEPOUT prefix, and the same purpose mapping as
			// keep-ins applies.
			EDMDKeepOut keepout = new EDMDKeepOut("KEEPOUT", geometry.Name, GetPurpose(geometry.Type), shapeId);
			
			Common.AddItem<EDMDKeepOut>(ref KeepOut5, keepout, "KEEPOUT", true);
			
			return keepout.id;		
		}
		
		//________________________________________________________________
		//Purpose:   To resize the functionalItemShape array and set values for FunctionalItemShape
		//Arguments: the geometry for this functionalItemShape and the shapeId string
		//Return :   success bool
		//Modified : 
		//________________________________________________________________
		private bool AddPlacementGroupArea(clsBaseComponent geometry, string shapeId)
		{

			EDMDFunctionalItemShape9 functionalItemShape = new EDMDFunctionalItemShape9();
			functionalItemShape.Name = geometry.Name;
			// The id is built from the geometry name, so two areas with the same name get the same
			// id.
			functionalItemShape.id = "PlacementGroupArea_" + geometry.Name;
			functionalItemShape.FunctionalItemShapeType = "PlacementGroupArea";
			functionalItemShape.ShapeElement = shapeId;
									
			// It is added without generating an id, so the name-based id is kept.
			Common.AddItem<EDMDFunctionalItemShape>(ref FunctionalItemShape5, (EDMDFunctionalItemShape)functionalItemShape, "", false);

			return true;
		}

		//________________________________________________________________
		//Purpose:   To resize the functionalItemShape array and set values for FunctionalItemShape
		//Arguments: the geometry for this functionalItemShape and the shapeId string
		//Return :   success bool
		//Modified : 
		//________________________________________________________________
		private bool AddUserAreaLayer(clsBaseComponent geometry, string shapeId)
		{

			EDMDFunctionalItemShape9 functionalItemShape = new EDMDFunctionalItemShape9();
			functionalItemShape.Name = geometry.Name;
			// The id comes from the name, as for placement group areas, and is not regenerated
			// when added.
			functionalItemShape.id = "UserAreaLayer_" + geometry.Name;
			functionalItemShape.FunctionalItemShapeType = "UserAreaLayer";
			functionalItemShape.ShapeElement = shapeId;
									
			Common.AddItem<EDMDFunctionalItemShape>(ref FunctionalItemShape5, (EDMDFunctionalItemShape)functionalItemShape, "", false);

			return true;
		}


		//________________________________________________________________
		//Purpose:   To resize the interstratum features array and set values for holefeature
		//Arguments: the geometry for this holes and the shapeId string
		//Return :   The holefeature Id string
		//Modified : 
		//________________________________________________________________
		private string AddHole(clsBaseComponent geometry, string shapeId)
		{
			// The feature is built from the geometry and this data set, then added under the
			// HOLEFEATURE prefix.
			EDMDInterStratumFeature aHole = EDMDInterStratumFeature.CreateFeatureFromHole("HOLEFEATURE", shapeId, geometry, this);
			
			Common.AddItem<EDMDInterStratumFeature>(ref InterStratumFeature5, aHole, "HOLEFEATURE", true);
			
			return aHole.id;
		}
		
		
		
		//________________________________________________________________
		//Purpose:   To resize the Assembly component array and set values
		//Arguments: the geometry for this component and the shapeId string
		//Returns:   component id
		//Modified : 
		//________________________________________________________________
		private string AddComponent(clsBaseComponent geometry, string shapeId)
		{
			EDMDAssemblyComponent aComponent = new EDMDAssemblyComponent ("COMPONENT", shapeId, geometry.Type == clsBaseComponent.ComponentType.MechanicalComponent ? clsCommonBoardDefs.cnMechanicalComponent : "Physical");

			Common.AddItem<EDMDAssemblyComponent>(ref AssemblyComponent5, aComponent, "COMPONENT", true);
			
			return aComponent.id;
		}		
		
		private string GetTransactionIdByEDMAssyId(clsInstance inst)
			{
				EDMDChange aChange = null;
				EDMDTransaction aTransaction = null;
				string instanceEDMDId = inst.EDMDAssemblyID;

				// When there is no EDM assembly id, the instance id is used as the lookup key.
				if (instanceEDMDId == "")
				{
					instanceEDMDId = inst.ID;
				}
				if (mPreviousChanges != null)
				{
					aChange = mPreviousChanges.GetChangeByIdNumber(instanceEDMDId, out aTransaction);
				}
				if (aChange != null)
				{
					return aChange.GetTransactionId();
				}
				// An empty string means no earlier change was found, including when there is no
				// previous change level.
				return "";
			}
		
		//Get the history records from the previous change level
		private EDMDHistoryRecord[] GetHistoryRecordsFromChangesById(string EDMDAssyId)
			{
				// This returns null when there is no previous change level.
				if (mPreviousChanges != null)
				{
				 return mPreviousChanges.GetHistoryRecordsByIdNumber(EDMDAssyId);
				}
				return null;
		}

		//________________________________________________________________
		//Purpose:   To resize the board item array and set values
		//Arguments: the geometry for this item, the component, the index and the shapeId string
		//10/12/17 - add stratum info - needed to map ODB layers over to the same stratum name
		//Modified : 
		//________________________________________________________________
		private void AddItem(clsBaseComponent geometry, clsBaseComponent component, ref EDMDItem brdAssyItem, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits, bool baseLine, string scope, string prefix, EDMDMain.EDMDBoardInfo bi, int sequence, ref EDMDChanges changes)
		{	
			// This overload passes false for the extra flag of the full AddItem.
			AddItem(geometry, component, ref brdAssyItem, units, angUnits, baseLine, scope, prefix, bi, sequence, false, ref changes);
		}		
		
		//________________________________________________________________
		//Purpose:   To read an array of changes and determine what has
		// changed about this item (added, moved, or deleted)
		//Arguments: the array of geometry instances.
		//Return :   the instance changed object
		//Modified : 
		//________________________________________________________________
		private InstanceChanged GetChangeType(clsInstance[] instances)
		{
			InstanceChanged instChanged = new InstanceChanged();

			// The flags are set independently across instances, so one result can report moved,
			// added and deleted together.
			foreach(clsInstance instance in instances)
			{
				if (instance.Changed == clsInstance.InstanceChanged.INSTANCE_MOVED)
				{
					instChanged.IsMoved = true;
				}
				else if (instance.Changed == clsInstance.InstanceChanged.INSTANCE_ADDED)
				{
					instChanged.IsAdded = true;
				}
				else if (instance.Changed == clsInstance.InstanceChanged.INSTANCE_DELETED)
				{
					instChanged.IsDeleted = true;
				}
			}
			return instChanged;
		}
		
		//______________________________________________________
		//Purpose:   Add an interstratum feature with its shape
		//           element and curve set to the data set
		//Arguments: the interstratum feature to add
		//Modified:  
		//______________________________________________________
        private void AddInterStratumFeature(EDMDInterStratumFeature stratumFeature)
            {
                if (stratumFeature != null)
                    {
                        // The feature is added under its own id. Its shape element and curve set
                        // follow, and each parent then stores the child's id, so references
                        // resolve by id.
                        Common.AddItem<EDMDInterStratumFeature>(ref this.InterStratumFeature9, stratumFeature, stratumFeature.id, true);
                        if (stratumFeature.ShapeElementObj != null)
                            {
                                Common.AddItem<EDMDShapeElement>(ref this.ShapeElement, stratumFeature.ShapeElementObj, stratumFeature.ShapeElementObj.id, true);
                                // The id is copied after AddItem has run, so it is the id the
                                // element was stored under.
                                stratumFeature.ShapeElement = stratumFeature.ShapeElementObj.id;
                                if (stratumFeature.ShapeElementObj.DefiningShapeCurveSetObj != null)
                                    {
                                        Common.AddItem<EDMDCurveSet2d>(ref this.CurveSet2d5, stratumFeature.ShapeElementObj.DefiningShapeCurveSetObj, stratumFeature.ShapeElementObj.DefiningShapeCurveSetObj.id, true);
                                        stratumFeature.ShapeElementObj.DefiningShape = stratumFeature.ShapeElementObj.DefiningShapeCurveSetObj.id;
                                    }
                            }
                    }
            }
		//______________________________________________________
		//Purpose:   Add a stratum with its technology, shape
		//           element and curve set to the data set
		//Arguments: the stratum to add
		//Modified:  
		//______________________________________________________
		private void AddStratum(EDMDStratum stratum)
		{
			if (stratum != null)
			{
				// Unlike interstratum features, these are added without generating ids, so
				// existing ids are kept.
				Common.AddItem<EDMDStratum>(ref this.Stratum5, stratum, "", false);
				if (stratum.StratumTechnologyObj != null)
				{
					Common.AddItem<EDMDStratumTechnology>(ref this.StratumTechnology, stratum.StratumTechnologyObj, "", false);
				}
				if (stratum.ShapeElementObj != null)
				{
					Common.AddItem<EDMDShapeElement>(ref this.ShapeElement, stratum.ShapeElementObj, "", false);
					if (stratum.ShapeElementObj.DefiningShapeCurveSetObj != null)
					{
						Common.AddItem<EDMDCurveSet2d>(ref this.CurveSet2d5, stratum.ShapeElementObj.DefiningShapeCurveSetObj, "", false);
					}
				}
			}
		}

		//________________________________________________________________
		//Purpose:   To get a stratum with a matching lower bound.
		//Arguments: the lower bound to match
		//returns : the EDMDStratum
		//Modified : 
		//________________________________________________________________
        private EDMDStratum GetStratumByLowerBound(double lowerBound)
			{
				if (Stratums() != null)
				{
					foreach(EDMDStratum stm in Stratums())
					{
						// Both values are rounded to EDMDMain.RoundAccuracy decimals before
						// comparing, so small float differences in z still match. The first match
						// wins.
						if (Math.Round(stm.GetLowerBound(), EDMDMain.RoundAccuracy) == Math.Round(lowerBound, EDMDMain.RoundAccuracy))
						{
							return stm;
						}
					}
				}
				return null;
			}
		
		//________________________________________________________________
		//Purpose:   To get a stratum with a matching lower and upper bounds
		//Arguments: the lower and upper bounds to match
		//returns : the EDMDStratum
		//Modified : 10/13/17 - round in case there are small differences in z boundaries - ODB++.
		//________________________________________________________________
        private EDMDStratum GetStratumByBounds(double lowerBound, double upperBound)
			{
				if (Stratums() != null)
				{
					foreach(EDMDStratum stm in Stratums())
					{
						// Both bounds must match after rounding, and the first stratum found is
						// returned.
						if (Math.Round(stm.GetLowerBound(), EDMDMain.RoundAccuracy) == Math.Round(lowerBound, EDMDMain.RoundAccuracy) && Math.Round(stm.GetUpperBound(), EDMDMain.RoundAccuracy) == Math.Round(upperBound, EDMDMain.RoundAccuracy))
						{
							return stm;
						}
					}
				}
				return null;
			}
		//________________________________________________________________
		//Purpose:   To return the boardItem desc type a clsComponent
		//Arguments: this is the geometry object to get the shape type from
		//Returns:   the BoardItemDescType
		//Modified : 
		//________________________________________________________________
		private string GetInstanceType(clsBaseComponent geometry)
		{
			string boardItemDesc = "";
			switch (geometry.Type)
			{
				case clsBaseComponent.ComponentType.BOARD:
					boardItemDesc = "BOARD";
					break;
				case clsBaseComponent.ComponentType.RefVariant:
					boardItemDesc = "HOLE";
					break;
				case clsBaseComponent.ComponentType.RefPadstack:
					boardItemDesc = "HOLE";
					break;
				case clsBaseComponent.ComponentType.HOLE:
					boardItemDesc = "HOLE";
					break;
				case clsBaseComponent.ComponentType.TRACE:
					boardItemDesc = "TRACE";
					break;
				case clsBaseComponent.ComponentType.ROUTE_OUTLINE:
					boardItemDesc = "KEEPOUT";
					break;
				case clsBaseComponent.ComponentType.ROUTE:
					boardItemDesc = "KEEPOUT";
					break;
				case clsBaseComponent.ComponentType.ROUTE_OBSTRUCT:
					boardItemDesc = "KEEPOUT";
					break;
				case clsBaseComponent.ComponentType.HOLE_OBSTRUCT:
					boardItemDesc = "KEEPOUT";
					break;
				case clsBaseComponent.ComponentType.ROUTE_KEEPOUT:
					boardItemDesc = "KEEPOUT";
					break;
				case clsBaseComponent.ComponentType.TEST_POINT:
					boardItemDesc = "KEEPOUT";
					break;
				case clsBaseComponent.ComponentType.TRACE_KEEPOUT:
					boardItemDesc = "KEEPOUT";
					break;
				case clsBaseComponent.ComponentType.VIA_KEEPOUT:
					boardItemDesc = "KEEPOUT";
					break;
				case clsBaseComponent.ComponentType.Component:
					boardItemDesc = "COMPONENT";
					break;
				case clsBaseComponent.ComponentType.MECHANICAL:
					boardItemDesc = "COMPONENT";
					break;
				case clsBaseComponent.ComponentType.PlaceGroup: boardItemDesc = "PlacementGroupArea";
					break;
			}
			return boardItemDesc;
		}

		//________________________________________________________________
		//Purpose:   Test whether a change exists by finding the specified items in this set
		//Arguments: the change element prior to this option being chosen
		//Modified : 	
		//________________________________________________________________
		public bool ChangeExistsInDataSet(EDMDChange change)
		{
			string refDes = "";
			string undefId = "";
			EDMDItem item = null;
			
			undefId = change.GetItemId();
			refDes = change.GetRefDes();

			// A reference designator takes precedence. When one is present, the item id is never
			// tried.
			if (!String.IsNullOrEmpty(refDes))
			{
				// try RefDes first
				item = GetItemByRefDes(refDes, Items());
			}
			else if (!String.IsNullOrEmpty(undefId))
			{
				// try the undefined id first
				item = GetItemById(undefId, Items());
				if (item == null)
				{
					// try by instance name is no luck with id
					item = GetItemByInstanceName(undefId, Items());
				}
				if (item == null)
				{
					// try by part number next
					item = GetItemByIdentifierNumber(undefId, Items());
				}
			}
			// When both the reference designator and the id are empty, no lookup runs and the
			// result is false.
			return (item != null);
		}

		//________________________________________________________________
		//Purpose:   Attempt to copy the specified item from this set to the destination dataset
		//Arguments: the change - if set this is preferable to the specified id and refDes, but
		//either of the later can be used
		//Modified : 	
		//________________________________________________________________
		public int CopyCompleteItemTo(EDMDChange change, ref EDMDDataSetBody destBody, bool copyReference)
		{
			// The change's item id and reference designator are passed on, and the other overload
			// picks which one to use.
			string undefId = change.GetItemId();
			string refDes = change.GetRefDes();

			return CopyCompleteItemTo(undefId, refDes, ref destBody, copyReference);
		}
	}
}
