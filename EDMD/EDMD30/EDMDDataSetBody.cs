using System;
using System.Xml.Serialization;
using System.Collections;

namespace EDMD30
{
	[XmlInclude(typeof(EDMDDataSetBody5)), XmlType(AnonymousType = true, IncludeInSchema = false)]
	public partial class EDMDDataSetBody : EDMDBase
	{
		[EDMDElement("System", "foundation")]
		public EDMDSystem System;
		[EDMDElement("Person", "foundation")]
		public EDMDPerson Person;

		// geometric stuff
		//Array arrays that are the opposite way are just due to the use of 4/4.1/5
		//	<xs:element name="ExternalGeometricModel" type="EDMDExternalGeometricModelType" minOccurs="0" maxOccurs="unbounded" />
		[EDMDElement("ExternalGeometricModel", "foundation")]
		public EDMDExternalGeometricModel[] ExternalGeometricModels;

		//	<xs:element name="UnitLength" type="EDMDUnitLengthType" minOccurs="0" maxOccurs="unbounded" />
		[EDMDElement("UnitLength", "foundation")]
		public EDMDUnitLength UnitLength;

		//	<xs:element name="SimpleText" type="EDMDSimpleTextType" minOccurs="0" maxOccurs="unbounded" />
		[EDMDElement("SimpleText", "foundation")]
		public EDMDSimpleText[] SimpleTexts;

		[EDMDElement("ExternalSource", "foundation")]
		public EDMDExternalSource[] ExternalSource5;
		[EDMDElement("CurveSet2d", "foundation")]
		public EDMDCurveSet2d[] CurveSet2d5;
		[EDMDElement("CartesianPoint", "foundation")]
		public EDMDCartesianPoint[] CartesianPoint5;
		[EDMDElement("PolyLine", "foundation")]
		public EDMDPolyLine[] PolyLine5;
		[EDMDElement("PolyLine", "d2")]
		public EDMDPolyLine[] PolyLine6;
		[EDMDElement("CompositeCurve", "foundation")]
		public EDMDCompositeCurve[]	CompositeCurve5;
		[EDMDElement("CompositeCurve", "d2")]
		public EDMDCompositeCurve[]	CompositeCurve6;
		[EDMDElement("ShapeElement", "foundation")]
		public EDMDShapeElement[] ShapeElement;

		//the most common task is to get the item array and stratum array and loop through them
		//Current approach is that Items contain references to their Keepouts and KeepIns so that would be all the user would need to get the height etc of those objects
		//Items and KeepIns and KeepOuts and Stratums - should be a reference to the relevant shape element in their own right 
		//and if not there should be a method that they could call in EDMD that would probably do this lookup anyway
		[EDMDElement("KeepOut", "foundation")]
		public EDMDKeepOut[] KeepOut5;
		[EDMDElement("KeepOut", "pdm")]
		public EDMDKeepOut[] KeepOut9;
		[EDMDElement("Item", "foundation")]
		public EDMDItem[] Item5;
		[EDMDElement("Item", "pdm")]
		public EDMDItem[] Item9;

		[EDMDElement("CircleCenter", "d2")]
		public EDMDCircleCenter[] CircleCentre6;
		[EDMDElement("CircleCenter", "foundation")]
		public EDMDCircleCenter[]	CircleCentre5;

		[EDMDElement("InterStratumFeature", "foundation")]
		public EDMDInterStratumFeature[]	InterStratumFeature5;
		[EDMDElement("InterStratumFeature", "pdm")]
		public EDMDInterStratumFeature[]	InterStratumFeature9;
		[EDMDElement("FunctionalItemShape", "foundation")]
		public EDMDFunctionalItemShape[]	FunctionalItemShape5;
		[EDMDElement("FunctionalItemShape", "pdm")]
		public EDMDFunctionalItemShape[]	FunctionalItemShape9;
		[EDMDElement("AssemblyComponent", "foundation")]
		public EDMDAssemblyComponent[]	AssemblyComponent5;
		[EDMDElement("AssemblyComponent", "pdm")]
		public EDMDAssemblyComponent[]	AssemblyComponent9;
		[EDMDElement("Stratum", "foundation")]
		public EDMDStratum[] Stratum5;
		[EDMDElement("StratumTechnology", "foundation")]//4 only!!
		public EDMDStratumTechnology[]	StratumTechnology;
		[EDMDElement("KeepIn", "foundation")]
		public EDMDKeepIn[]	KeepIn5;
		[EDMDElement("KeepIn", "pdm")]
		public EDMDKeepIn[]	KeepIn9;

		//3.5 only
		[EDMDElement("RoleOnItemInstance", "foundation")]
		public EDMDRole[] Roles;

		//4 only!!
		[EDMDElement("Arc", "foundation")]
		public EDMDAngleProperty[]	Arc;

		#region variable within which we will hold various groups of objects
		//Caching to avoid repeatedly making API calls
		EDMDChanges	mPreviousChanges;
		EDMDChanges	mChanges;
		EDMDItem[]	mItems;
		EDMDExternalSource[]	mExtSources;
		EDMDStratum[]	mStratums;
		EDMDShapeElement[]	mShapes;
		EDMDCurveSet2d[]	mCurveSets;
		EDMDCartesianPoint[]	mPoints = null;
		EDMDPolyLine[]	mPolyLines = null;
		EDMDCompositeCurve[]	mCurves = null;
		EDMDKeepIn[]	mKeepIns = null;
		EDMDKeepOut[]	mKeepOuts = null;
		EDMDInterStratumFeature[]	mIntStratumFeats = null;
		EDMDAssemblyComponent[]	mAssyComponents = null;
		EDMDCircleCenter[]	mCircleCentres = null;
		#endregion

		bool hasRejections = false;
		int noInstances = 0;

		bool	useCompositeCurves = false;//false will allow us to upload large files
		[XmlIgnore]
		public EDMDDataSet parent = null;
		[XmlIgnore]
		public Namespaces.EDMDSchemaVersion version;

		/// <summary>
		/// Gets the total no. of geometry objects in this export file
		/// </summary>
		/// <returns>total no. of objects</returns>
		public int GetObjectCount()
		{
			// Counts only the cached arrays and Arc, not the public arrays filled by conversion. A
			// body whose caches are not set returns 0 even when it holds objects.
			int retVal = 0;

			if (mItems != null)
			{
				retVal = retVal + mItems.Length;
			}
			if (mExtSources != null)
			{
				retVal = retVal + mExtSources.Length;
			}
			if (mStratums != null)
			{
				retVal = retVal + mStratums.Length;
			}
			if (mShapes != null)
			{
				retVal = retVal + mShapes.Length;
			}
			if (mCurveSets != null)
			{
				retVal = retVal + mCurveSets.Length;
			}
			if (mPoints != null)
			{
				retVal = retVal + mPoints.Length;
			}
			if (mPolyLines != null)
			{
				retVal = retVal + mPolyLines.Length;
			}
			if (mCurves != null)
			{
				retVal = retVal + mCurves.Length;
			}
			if (mKeepIns != null)
			{
				retVal = retVal + mKeepIns.Length;
			}
			if (mKeepOuts != null)
			{
				retVal = retVal + mKeepOuts.Length;
			}
			if (mIntStratumFeats != null)
			{
				retVal = retVal + mIntStratumFeats.Length;
			}
			if (mAssyComponents != null)
			{
				retVal = retVal + mAssyComponents.Length;
			}
			if (mCircleCentres != null)
			{
				retVal = retVal + mCircleCentres.Length;
			}
			if (Arc != null)
			{
				retVal = retVal + Arc.Length;
			}

			return retVal;
		}

		/// <summary>
		/// Merges bodyToMerge with this body
		/// </summary>
		/// <param name="bodyToMerge">body to merge it's objects in to the current one</param>
		public void Merge(EDMDDataSetBody bodyToMerge)
		{
			// First level of merge. For each geometry type present in the body to merge in, check wheter that geometry already exists in the current body
			// If not, add it to current body. If it does, obtain existing id.

			Hashtable nameReferences = new Hashtable(bodyToMerge.GetObjectCount());
			// Maps each object's id in bodyToMerge to the id it ends up with here. AddItem may
			// rename an object on a clash, so every later reference must be rewritten through this
			// table before that object is added.
			string oldId = "";

			//points
			if (bodyToMerge.CartesianPoints() != null )
			{
				// Points go first because arcs, circles and polylines refer to them by id. If a
				// referencing type were moved above this loop, its lookups would find no entry and
				// would write null into the reference.
				foreach (EDMDCartesianPoint point in bodyToMerge.CartesianPoints())
				{
					oldId = point.id;
					EDMD.Common.AddItem<EDMDCartesianPoint>(ref CartesianPoint5, point, "MERGE_POINT", true);
					// Hashtable.Add throws on a duplicate key, so two objects in bodyToMerge
					// sharing an id, even across types, stop the merge part way through with this
					// body already partly changed.
					nameReferences.Add(oldId, point.id);
				}
			}

			//4.1 Arcs can reference the above, so need to be after points
			if (bodyToMerge.Arc != null)
			{
				foreach (EDMDAngleProperty arc in bodyToMerge.Arc)
				{
					oldId = arc.id;
					// A lookup of a key that is not in the table returns null, so an arc end that
					// names no merged point is set to null here rather than left as it was.
					arc.StartPoint = (string)nameReferences[arc.StartPoint];
					arc.EndPoint = (string)nameReferences[arc.EndPoint];
					EDMD.Common.AddItem<EDMDAngleProperty>(ref Arc, arc, "MERGE_ARC", true);
					nameReferences.Add(oldId, arc.id);
				}
			}

			//circles
			if (bodyToMerge.CircleCentres() != null)
			{
				foreach (EDMDCircleCenter cir in bodyToMerge.CircleCentres())
				{
					oldId = cir.id;
					// The centre point id must already be in nameReferences, which holds only
					// because points are merged above.
					cir.Center = (string)nameReferences[cir.Center];
					EDMD.Common.AddItem<EDMDCircleCenter>(ref CircleCentre5, cir, "MERGE_CIR", true);
					nameReferences.Add(oldId, cir.id);
				}
			}

			//polylines
			if (bodyToMerge.PolyLines() != null)
			{
				foreach (EDMDPolyLine pl in bodyToMerge.PolyLines())
				{
					oldId = pl.id;
					if (pl.Point != null)
					{
						for (int i = 0; i < pl.Point.Length; i++)
						{
							// Rewrites each vertex reference in place. The polyline objects in
							// bodyToMerge are changed as well as copied into PolyLine5.
							pl.Point[i] = (string)nameReferences[pl.Point[i]];
						}
					}
					EDMD.Common.AddItem<EDMDPolyLine>(ref PolyLine5, pl, "MERGE_PL", true);
					nameReferences.Add(oldId, pl.id);
				}
			}

			//curvesets
			if (bodyToMerge.CurveSet2ds() != null)
			{
				foreach (EDMDCurveSet2d cs in bodyToMerge.CurveSet2ds())
				{
					oldId = cs.id;
					if (cs.DetailedGeometricModelElement != null)
					{
						for (int i = 0; i < cs.DetailedGeometricModelElement.Length; i++)
						{
							// Curve sets refer to polylines, circles and arcs, so this loop must
							// run after all three have been merged.
							cs.DetailedGeometricModelElement[i] = (string)nameReferences[cs.DetailedGeometricModelElement[i]];
						}
					}
					EDMD.Common.AddItem<EDMDCurveSet2d>(ref CurveSet2d5, cs, "MERGE_CS", true);
					nameReferences.Add(oldId, cs.id);
				}
			}

			//shapes
			if (bodyToMerge.ShapeElements() != null)
			{
				foreach (EDMDShapeElement se in bodyToMerge.ShapeElements())
				{
					oldId = se.id;
					// The defining shape is a curve set id, so shapes must follow curve sets.
					se.DefiningShape = (string)nameReferences[se.DefiningShape];
					EDMD.Common.AddItem<EDMDShapeElement>(ref ShapeElement, se, "MERGE_SE", true);
					nameReferences.Add(oldId, se.id);
				}
			}

			//4.1 Stratum tech can reference the above, so need to be after shapes etc
			if (bodyToMerge.StratumTechnology != null)
			{
				foreach (EDMDStratumTechnology st in bodyToMerge.StratumTechnology)
				{
					oldId = st.id;
					// Stratum technologies are added with their ids recorded but no references
					// rewritten. They must come before strata, which look up their technology in
					// this table.
					EDMD.Common.AddItem(ref StratumTechnology, st, "MERGE_STECH", true);
					nameReferences.Add(oldId, st.id);
				}
			}

			//strata
			if (bodyToMerge.Stratums() != null)
			{
				foreach (EDMDStratum stratum in bodyToMerge.Stratums())
				{
					//make sure instaces have their components set
					stratum.GetItemInstanceObj(bodyToMerge.Items());
					oldId = stratum.id;
					if (stratum.StratumTechnology != null)
						stratum.StratumTechnology = (string)nameReferences[stratum.StratumTechnology];
					if (stratum.ShapeElement != null)
					{
						for (int i = 0; i < stratum.ShapeElement.Length; i++)
						{
							stratum.ShapeElement[i] = (string)nameReferences[stratum.ShapeElement[i]];
						}
					}
					// The technology id has already been rewritten, so this lookup in bodyToMerge
					// only succeeds where AddItem kept the same id.
					stratum.StratumTechnologyObj = bodyToMerge.GetStratumTech(stratum.StratumTechnology);
					// Object links are set before AddItem so the merged stratum carries its shape
					// and curve set.
					stratum.ShapeElementObj = bodyToMerge.GetShape(stratum, 0);
					if (stratum.ShapeElementObj != null)
					{
						stratum.ShapeElementObj.GetDefiningShapeCurveSet(bodyToMerge.CurveSet2ds());
					}
					EDMD.Common.AddItem(ref Stratum5, stratum, "MERGE_ST", true);
					nameReferences.Add(oldId, stratum.id);
				}

				// Runs once, after every stratum from bodyToMerge is in Stratum5, so ordering and
				// merging see the full set.
				OrderAndMergeStratums();
			}

			//isfs
			if (bodyToMerge.InterStratumFeatures() != null)
			{
				foreach (EDMDInterStratumFeature isf in bodyToMerge.InterStratumFeatures())
				{
					oldId = isf.id;
					isf.ShapeElement = (string)nameReferences[isf.ShapeElement];
					if (isf.Stratum != null)
					{
						for (int i = 0; i < isf.Stratum.Length; i++)
						{
							// Strata ids were recorded just above, so ISFs must stay last in this
							// sequence.
							isf.Stratum[i] = (string)nameReferences[isf.Stratum[i]];
						}
					}

					EDMD.Common.AddItem(ref InterStratumFeature5, isf, "MERGE_ISF", true);
					nameReferences.Add(oldId, isf.id);
				}
			}

		}

		/// <summary>
		/// Attempts to return a stratum by the given name
		/// </summary>
		/// <param name="name">name to return a stratum by</param>
		/// <returns>found stratum or null</returns>
		public EDMDStratum GetStratumFromName(string name)
		{
			EDMDStratum[] strata = Stratums();
			if (strata != null)
			{
				foreach (EDMDStratum stratum in strata)
				{
					if (stratum.Name == name)
						return stratum;
				}
			}

			return null;
		}

		/// <summary>
		/// Attempts to return a stratum by the given layer Number
		/// </summary>
		/// <param name="layerNo">layer number to return a stratum by</param>
		/// <returns>found stratum or null</returns>
		public EDMDStratum GetStratumFromLayerNo(int layerNo)
		{
			EDMDStratum[] strata = Stratums();
			if (strata != null)
			{
				foreach (EDMDStratum stratum in strata)
				{
					// Matches on id, not name: layer 3 is looked up as the id "LAYER_3". It relies
					// on strata having been created with that id form.
					if (stratum.id == "LAYER_" + layerNo.ToString())
						return stratum;
				}
			}

			return null;
		}

		#region VariableRevisionStatus
		//added for scope checking and validation
		cwUDTDEF.clsRevision.RevisionStatus	mRevStatus;
		cwUDTDEF.clsRevision.RevisionStatus	revStatus
		{
			get	{ return mRevStatus; }
			set	{ mRevStatus = value; }
		}
		#endregion

		/// <summary>
		/// Checks to see whether we have any messages in response to our query
		/// </summary>
		/// <returns>true if we have a response to our query</returns>
		public bool IsResponse()
		{
			// -1 means not yet checked. The result is cached, so items added with Accept set after
			// the first call do not change the answer.
			if (hasResponses == -1)
			{
				EDMDItem[] it = Items();
				hasResponses = 0;
				if (it != null)
				{
					foreach (EDMDItem item in it)
					{
						// Any single item with a non-null Accept counts as a response. Later items
						// are not checked.
						if (item.Accept != null)
						{
							hasResponses = 1;
							break;
						}
					}
				}
			}

			return (hasResponses==1);
		}

		/// <summary>
		/// Gets the no. of instances for this body
		/// </summary>
		/// <returns>no. of instances</returns>
		public int GetInstanceCount()
		{
			return noInstances;
		}

		cwUDTDEF.clsHole[] GetUDTCutoutsAsHoles(cwUDTDEF.clsBoard objBoard)
		{
			cwUDTDEF.clsHole[] retVal = null;

			if (objBoard.Shape == null)
			{
				return null;
			}

			//Ignore the first extrusion which is the board's outer edge
			if (objBoard.Shape.Extrusions == null)
			{
				return null;
			}

			cwUDTDEF.clsHole objHole = null;
			// Starts at 1 because extrusion 0 is the board's outer edge. Every other extrusion
			// becomes a board-owned cutout hole.
			for (int i = 1; i<objBoard.Shape.Extrusions.Length; i++)
			{
				//Create a hole from this extrusion so that it's included in the request
				objHole = new cwUDTDEF.clsHole();
				// Passes the board's own extrusion by ref, so the hole refers to the same
				// extrusion object rather than a copy.
				objHole.Shape.AddExistingExtrusion(ref objBoard.Shape.Extrusions[i]);
				objHole.Type = cwUDTDEF.clsHole.enmTypes.Cutout;
				objHole.HoleOwner = cwUDTDEF.clsHole.enmHoleOwner.Board;
				objHole.HoleType = cwUDTDEF.clsHole.enmHoleType.Cutout;

				//Add it
				EDMD.Common.AddItem<cwUDTDEF.clsHole>(ref retVal, objHole, "", false);
			}

			return retVal;
		}

		/// <summary>
		/// Initialises PTH and NPTH holes, converts a CWA extrusion representation into an EDMD one
		/// </summary>
		/// <param name="objBoard">board to convert pths and npths from</param>
		/// <param name="brdAssyItem">board item to add these to</param>
		/// <param name="units">conversion unit</param>
		/// <param name="angUnits">angles</param>
		public void FromUDTCutOuts(cwUDTDEF.clsBoard objBoard, EDMDItem brdAssyItem, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits, bool baseline, string scope, ref EDMDChanges changes, EDMDMain.EDMDBoardInfo objBI)
		{
			// For a baseline run each object is added once with part 0. For a current run it is
			// added twice, as part 0 and as part 1, so both parts exist in the output.
			int partBegin = 0; //0 for baseline, 1 for current

			cwUDTDEF.clsHole[] cutOuts = null;
			// Only a current run records changes. A baseline run may leave changes null.
			if (changes == null && !baseline) changes = new EDMDChanges();

			if (!baseline)
			{
				partBegin = 1;
			}

			//Plated holes
			if (objBoard.PlatedHoles!=null)
			{
				for (int i=0; i <objBoard.PlatedHoles.Length; i++)
				{
					if (!objBoard.PlatedHoles[i].IsFilteredOut())
					{
						if (baseline==false)//skip the first time when we just want the baseline
						{
							// The extra part-0 call exists only for current runs, so part 0 is
							// still present when the current body is built on its own.
							AddItem(objBoard.PlatedHoles[i], null, ref brdAssyItem, units, angUnits, baseline, scope, "PTH", objBI, 0, ref changes);
						}
						//Second time for baseline and current for each
						AddItem(objBoard.PlatedHoles[i], null, ref brdAssyItem, units, angUnits, baseline, scope, "PTH", objBI, partBegin, ref changes);
					}
				}
			}

			//NonPlated holes
			if (objBoard.NonPlatedHoles!=null)
			{
				for (int i=0; i < objBoard.NonPlatedHoles.Length; i++)
				{
					if (!objBoard.NonPlatedHoles[i].IsFilteredOut())
					{
						if (baseline==false)//skip the first time when we just want the baseline
						{
							AddItem(objBoard.NonPlatedHoles[i], null, ref brdAssyItem, units, angUnits, baseline, scope, "NPTH", objBI, 0, ref changes);
						}
						//Second time for baseline and current for each
						AddItem(objBoard.NonPlatedHoles[i], null, ref brdAssyItem, units, angUnits, baseline, scope, "NPTH", objBI, partBegin, ref changes);
					}
				}
			}

			//0.2 and single layer only!!
			//actually we need this always because we need a top and bottom!
			if (cutOuts != null && version != Namespaces.EDMDSchemaVersion.v0 && Stratum5 != null && Stratum5.Length <= 1)
			{
				for (int i=0; i<cutOuts.Length; i++)
				{
					if (baseline==false)//skip the first time when we just want the baseline
					{
						AddItem(cutOuts[i], null, ref brdAssyItem, units, angUnits, baseline, scope, "BRDCUTOUT", null, 0, ref changes);
					}
					AddItem(cutOuts[i], null, ref brdAssyItem, units, angUnits, baseline, scope, "BRDCUTOUT", null, partBegin, ref changes);
				}
			}
		}


		/// <summary>
		/// Adds a hole for 3.5 into 3.5
		/// </summary>
		/// <param name="objHole">hole to add</param>
		/// <param name="sType">padstack type</param>
		/// <param name="number">hole number</param>
		/// <param name="units">units</param>
		/// <param name="angUnits">angles</param>
		private void AddHoleItem30(cwUDTDEF.clsHole objHole, string sType, int number, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits)
		{
			bool copyScalling;
			// Only the first extrusion of the hole is converted. A hole with no extrusions throws
			// here.
			EDMDShapeElement9	shape = UDTExtrusionToShape30(objHole.Shape.Extrusions[0], units, angUnits, 0, 0, sType, useCompositeCurves, true, "Reusable Padstack", out copyScalling);

			//Lookup the shape we've created
			string objShapeId = AddHole(objHole, shape.id);

			//Parent Item
			EDMDItem9	holeItem = new EDMDItem9();
			holeItem.id = sType+"ITEM";
			holeItem.Name = "Hole";
			holeItem.Description = "Reusable Padstack GEOMETRY";
			holeItem.ItemType = "single";
			holeItem.Identifier = new EDMDIdentifier5();
			holeItem.Identifier.SystemScope = "ECADSYSTEM";
			// The number is 1-based: number 0 with sType "PTH" gives "PTH_1".
			holeItem.Identifier.Number = sType+"_"+(number+1).ToString();
			holeItem.Identifier.Version = 1;
			holeItem.Identifier.Revision = 0;
			holeItem.Identifier.Sequence = 1;
			holeItem.Shape = objShapeId;
			holeItem.PackageName = new EDMDName("MCADSYSTEM", sType);
            // The id passed is sType + "ITEM", the same for every hole of a type, so AddItem is
            // relied on to keep ids distinct.
            EDMD.Common.AddItem<EDMDItem>(ref Item5, holeItem, sType + "ITEM", true);

			//the new assembly item
			EDMDItem9	item = new EDMDItem9();
			// Every assembly item here starts with the id "ITEM", so the one for each hole depends
			// on AddItem for a distinct id.
			item.id = "ITEM";
			item.Name = "PCB";
			item.Description = "Reusable Padstack Description";
			item.ItemType= "assembly";
			item.Identifier = new EDMDIdentifier5();
			item.Identifier.SystemScope = "ECADSYSTEM";
			item.Identifier.Number = holeItem.Identifier.Number;
			item.Identifier.Version = 1;
			item.Identifier.Revision = 0;
			item.Identifier.Sequence = 1;

			//ItemInstance
			EDMDItemInstance itemInstance = new EDMDItemInstance();
			itemInstance.InstanceName = new EDMDName();
			itemInstance.InstanceName.SystemScope = "ECADSYSTEM";
			itemInstance.InstanceName.ObjectName = item.Identifier.Number;
			// Sized to exactly five so that indices 0 to 4 below fill it. Adding a property means
			// growing this size too.
			Array.Resize<EDMDUserProperty>(ref itemInstance.UserProperty, 5);

			EDMDUserSimpleProperty10	prop1 = new EDMDUserSimpleProperty10();
			prop1.IsChanged = false;
			prop1.IsNew = false;
			prop1.Key.SystemScope = "ECADSYSTEM";
			prop1.Key.ObjectName = "XLOC";
			prop1.Value = objHole.Xpos.ToString();
			itemInstance.UserProperty[0] = prop1;

			prop1 = new EDMDUserSimpleProperty10();
			prop1.IsChanged = false;
			prop1.IsNew = false;
			prop1.Key.SystemScope = "ECADSYSTEM";
			prop1.Key.ObjectName = "YLOC";
			prop1.Value = objHole.Ypos.ToString();
			itemInstance.UserProperty[1] = prop1;

			prop1 = new EDMDUserSimpleProperty10();
			prop1.IsChanged = false;
			prop1.IsNew = false;
			prop1.Key.SystemScope = "ECADSYSTEM";
			prop1.Key.ObjectName = "ROTATION";
			prop1.Value = objHole.Rotation.ToString();
			itemInstance.UserProperty[2] = prop1;

			prop1 = new EDMDUserSimpleProperty10();
			prop1.IsChanged = false;
			prop1.IsNew = false;
			prop1.Key.SystemScope = "ECADSYSTEM";
			prop1.Key.ObjectName = "MHNAME";
			prop1.Value = "MHole";
			itemInstance.UserProperty[3] = prop1;

			prop1 = new EDMDUserSimpleProperty10();
			prop1.IsChanged = false;
			prop1.IsNew = false;
			prop1.Key.SystemScope = "ECADSYSTEM";
			prop1.Key.ObjectName = "PADSTACK";
			prop1.Value = sType;
			itemInstance.UserProperty[4] = prop1;

			// Identity rotation. Placement comes only from dx, dy and dz, taken from the first
			// instance, so a hole with no instances throws.
			itemInstance.Transformation = new EDMDTransformation();
			itemInstance.Transformation.xx = "1";
			itemInstance.Transformation.xy = "0";
			itemInstance.Transformation.xz = "0";
			itemInstance.Transformation.yx = "0";
			itemInstance.Transformation.yy = "1";
			itemInstance.Transformation.yz = "0";
			itemInstance.Transformation.zx = "0";
			itemInstance.Transformation.zy = "0";
			itemInstance.Transformation.zz = "1";
			itemInstance.Transformation.dx = new EDMDLengthProperty(0);
			itemInstance.Transformation.dx.Value = objHole.Instances[0].Xpos.ToString();
			itemInstance.Transformation.dy = new EDMDLengthProperty(0);
			itemInstance.Transformation.dy.Value = objHole.Instances[0].Ypos.ToString();
			itemInstance.Transformation.dz = new EDMDLengthProperty(0);
			itemInstance.Transformation.dz.Value = objHole.Instances[0].Zpos.ToString();
			itemInstance.Item = holeItem.id;

			item.ItemInstance =  itemInstance;
			EDMD.Common.AddItem<EDMDItem>(ref Item5, item, item.id, true);
		}

		void CreateOldItemFromInstanceItem(EDMDItem it)
		{
			//note this is only called when a new revision becomes obsolete(before the current one) so we create an Old item for all layers
			//and because of back level apps, we need an Item that replaces the new one
			EDMDItem newit = it.Copy(it.Identifier.Number);
			newit.id = "OLD" + newit.id;
		}
	
		/// <summary>
		/// Converts CWA Notes and Texts (legacy) into EDMD Simple Text object
		/// </summary>
		/// <param name="objRev">revision whose boards to convert from</param>
		/// <param name="units">unit of conversion</param>
		private void FromUDTNotes(cwUDTDEF.clsRevision objRev, EDMDBase.UnitsEnum units)
		{
			EDMDSimpleText objSimpleText = null;
			if (objRev.objECAD.Boards != null)
			{
				foreach (cwUDTDEF.clsBoard objBoard in objRev.objECAD.Boards)
				{
					if (objBoard.Notes != null)
					{
						foreach (cwUDTDEF.clsNote objNote in objBoard.Notes)
						{
							if (!objNote.IsFilteredOut())
							{
								objSimpleText = EDMDSimpleText.SimpleTextFromUDTNote(objNote, units);
								EDMD.Common.AddItem(ref SimpleTexts, objSimpleText, "TXT", true);
								// Corner points are stored as separate Cartesian points, and the
								// text refers to them by the id AddItem assigned. That is why the
								// id is read back after the add.
								if (objSimpleText.LowerRightPoint != null)
								{
									EDMD.Common.AddItem(ref CartesianPoint5, objSimpleText.LowerRightPoint, "TXTPT", true);
									objSimpleText.LowerRight = objSimpleText.LowerRightPoint.id;
								}
								if (objSimpleText.UpperLeftPoint != null)
								{
									EDMD.Common.AddItem(ref CartesianPoint5, objSimpleText.UpperLeftPoint, "TXTPT", true);
									objSimpleText.UpperLeft = objSimpleText.UpperLeftPoint.id;
								}
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// The main converter. Converts from CWA into a body object. 
		/// </summary>
		/// <param name="objRev">revision to convert</param>
		public EDMDMain.EDMDBoardInfo FromUDTBoard(string boardName, cwUDTDEF.clsRevision objRev, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits, bool baseLine, Namespaces.EDMDSchemaVersion version, string scope, ref string boardId, ref EDMDChanges changes)
		{
			ArrayList	vias = new ArrayList(1000);

			if (changes == null && !baseLine) changes = new EDMDChanges();
			int partBegin = 0; //0 for baseline, 1 for current
			
			if (!baseLine) partBegin = 1;

			//Layers
			if (objRev.objECAD.Layers != null)
			{
				// Layers are converted only for more than one layer. A single-layer board gets no
				// strata from here.
				if (objRev.objECAD.nLayers>1)
				{
					FromUDTLayers(objRev.objECAD.Layers, units, baseLine, version);
				}
			}

			// New BoardInfo
			if (((cwUDTDEF.clsBaseComponent)objRev.objECAD.Boards[0]).Name != "" && boardName == "")
			{
				boardName = ((cwUDTDEF.clsBaseComponent)objRev.objECAD.Boards[0]).Name;
			}

            if (objRev.objECAD.Boards[0].ID != "")
            {
                boardId = objRev.objECAD.Boards[0].ID;
            }
            else
            {
                // With no stored ID a new one is made from the name and local time. It is written
                // back to the board below, so a later call reuses it.
                boardId = "SW::" + boardName + "::" + DateTime.Now.ToString("MM/dd/yy HH:mm:ss");
            }

            EDMDMain.EDMDBoardInfo objBI = new EDMDMain.EDMDBoardInfo(boardId);
			// The revision id is derived from the board info built from boardId. It therefore
			// stays the same for as long as the board ID does.
			objRev.RevisionID = objBI.GetVersionAsLong();
			objRev.objECAD.Boards[0].ID = boardId;

			//Boards, a cwa 'part' will be converted into an edmd 'individual' with reference to the owning board in a pdm item.
			//to count as a part 1 or more must contain something, be added to a parts query or have extrusions
			EDMDItem 	brdAssyItem = null; //we only need one assy,but a assy can be 
						//created from each item above so long as it has shape(s).
						//assy is really used to group parts/individuals as well as to refer to the board for each one so we need one assy for all anyway.

			foreach (cwUDTDEF.clsBoard objBoard in objRev.objECAD.Boards)
			{
				// Boards without extrusions are skipped, and so is the assembly item creation
				// below. With no such board, brdAssyItem stays null when passed on.
				if ( objBoard.Shape.Extrusions != null )
				{
					if (baseLine==false)//skip the first time when we just want the baseline
					{
						AddItem(objBoard, objBoard, ref brdAssyItem, units, angUnits, baseLine, scope, "BRD", objBI,0, ref changes);
					}
					AddItem(objBoard, objBoard, ref brdAssyItem, units, angUnits, baseLine, scope, "BRD", objBI, partBegin, ref changes);

					// Only one B.A. is created for now
					if (brdAssyItem == null)
					{
						// Created after the first board's AddItem, so that first call receives a
						// null assembly. Later boards reuse this one item.
						brdAssyItem = new EDMDItem("ITEM", "PCB", "BOARD ASSEMBLY", "assembly", new EDMDIdentifier(scope, objBI.ToString(), 1, 0, 0), "", baseLine);
					}
				}
			}
			//end should always the same no of parts of each type

			FromUDTCutOuts(objRev.objECAD.Boards[0], brdAssyItem, units, angUnits, baseLine, scope, ref changes, objBI);
			FromUDTKeepouts(objRev.objECAD.Boards[0], brdAssyItem, units, angUnits, baseLine, scope, ref changes, objBI);
			FromUDTComponents(objRev.objECAD.Boards[0], brdAssyItem, units, angUnits, baseLine, scope, ref changes);
			FromUDTNotes(objRev, units);

			// Update BoardInfo
			objBI.noItems = noInstances;

			//null all the changes so we don't post any twice.
			if (baseLine == true)
			{
				//the changes have to be recorded with the instance (or now, the edmdbody) not in teh table
				//so if we upload the current after the baseline we don't get doubled up
				changes = null;
			}

			//Trace
			if (objRev.objECAD.Layers != null)
			{
				foreach (cwUDTDEF.clsLayer objLayer in objRev.objECAD.Layers)
				{
					if (objLayer.Traces != null)
					{
						FromUDTTraces(objLayer.Traces, brdAssyItem, units, angUnits, baseLine, scope, version, ref changes);
					}

					//Fill
					if (objLayer.FilledAreas != null)
					{
						cwUDTDEF.clsBaseComponent[]	objFilled = (cwUDTDEF.clsBaseComponent[])objLayer.FilledAreas;
						FromUDTPadsFilledAreas(objFilled, brdAssyItem, units, angUnits, baseLine, scope, version, ref changes , "FILLEDAREA_");
					}
				}

				//Vias
				FromUDTVias(objRev.objECAD.Boards[0].Vias, brdAssyItem, units, angUnits, baseLine, scope, version, ref changes, ref vias);
	
				//Pads
				cwUDTDEF.clsBaseComponent[] objPads = (cwUDTDEF.clsBaseComponent[])objRev.objECAD.Boards[0].Pads;
				FromUDTPadsFilledAreas(objPads, brdAssyItem, units, angUnits, baseLine, scope, version, ref changes, "PAD_");
			}

			return objBI;

		}

		/// <summary>
		/// Converts CWA Vias into EDMD Equivalents
		/// </summary>
		/// <param name="vias">vias to convert</param>
		/// <param name="brdAssemblyItem">assy item to add these to</param>
		/// <param name="units">conversion unit</param>
		public void FromUDTVias(cwUDTDEF.clsVia[] vias, EDMDItem brdAssemblyItem, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits, bool baseline, string scope, Namespaces.EDMDSchemaVersion version, ref EDMDChanges changes, ref ArrayList doneVias)
		{
			EDMDStratum edmdBottomStratum = null;
			EDMDStratum edmdTopStratum = null;

			EDMDInterStratumFeature viaFeature = null;

			// Get hole for all extrusions. If an user-defined extrusion is found after the hole, ignore it
			EDMDCurveSet2d edmdCurveSet = null;
			cwUDTDEF.clsVia	viaHole = null;
			if (vias!=null)
			{
				foreach( cwUDTDEF.clsVia objVia in vias)
				{
					if (!objVia.IsFilteredOut())
					{
						//just in case we have two identical vias at same position
						if (doneVias != null)
						{
							// The key is X and Y rounded to EDMDMain.RoundAccuracy and joined with
							// ':'. Two vias that round to the same position are converted once,
							// whatever their shapes. A null doneVias turns the check off.
							if (doneVias.Contains(Math.Round(objVia.Xpos, EDMDMain.RoundAccuracy)+":"+Math.Round(objVia.Ypos, EDMDMain.RoundAccuracy)) || objVia.IsFilteredOut())
							{
								continue;
							}
							else
							{
								doneVias.Add(Math.Round(objVia.Xpos, EDMDMain.RoundAccuracy)+":"+Math.Round(objVia.Ypos, EDMDMain.RoundAccuracy));
							}
						}

						if ( objVia.Shape.Extrusions != null )
						{
							//There may be >1 extrusion -Find the hole one
							edmdCurveSet = null;
							viaHole = objVia.GetViaHole(true);

							//Find any non-UDT extrusions
							foreach( cwUDTDEF.clsExtrusion objExtrusion in objVia.Shape.Extrusions )
							{
								if (objExtrusion.ExtrudeType == cwUDTDEF.clsExtrusion.enmExtrudeType.Layer )
								{
									// This extrusion extrudes the vicinity of 1 stratum by default. Get that stratum
									edmdBottomStratum = GetStratumFromLayerNo(objExtrusion.zMinLayer);
									edmdTopStratum = GetStratumFromLayerNo(objExtrusion.zMaxLayer);

									// Needs two distinct strata that both exist. Single-layer
									// spans, or layers with no "LAYER_n" stratum, produce no
									// feature.
									if (edmdBottomStratum != edmdTopStratum && edmdBottomStratum!=null && edmdTopStratum!=null)
									{
										//Create a new ISF
										viaFeature = EDMDInterStratumFeature.CreateViaFeature(viaHole == null, edmdBottomStratum, edmdTopStratum, units);

										//Add it
										AddInterStratumFeature(viaFeature);

										//Get the curve so we can check/extrude it
										edmdCurveSet = viaFeature.ShapeElementObj.DefiningShapeCurveSetObj;

										//Convert it now
										UDTExtrusionToCurveSet(objExtrusion, ref edmdCurveSet, units, angUnits, objVia.Xpos, objVia.Ypos, "VIACURVE_", false, true, objVia.Name, false);
									}
								}
							}

							// With a hole with a padstack, we need to create extra composite curves with coordinates
							if (viaHole != null)
							{
								//A hole exists
								UDTExtrusionToCurveSet(viaHole.Shape.Extrusions[0], ref edmdCurveSet, units, angUnits, objVia.Xpos, objVia.Ypos, "VIACURVE_", false, true, objVia.Name, false);
							}
						}
					}
				}
			}
		}
		
	}
}
