/*
 * Converts this EDMD body into the UDT revision model and resolves the body's cross-referenced
 * elements by id. ToUDT first builds the board, keepouts, parts and notes. It then adds a new
 * revision, replaces an existing one, or updates one in place and returns early. Next it records
 * who made the change or the response, builds layers and vias, and sets ownership and status. The
 * lookup helpers follow the id chain from item instance to item, stratum, shape element, curve
 * set, curves and points, using linear scans that return the first match or null. The conversion
 * helpers move between point arrays and extrusion line segments, and register the points, arcs and
 * circle centres they touch in the body's collections.
 */
using System;
using System.IO;
using System.Collections;
using System.Xml;
using System.Windows.Forms;

using cwUDTDEF;

namespace EDMD3X
{
	//*****************************************************
	// DataSetBody
	// Description:
	// This is the object used for the EDMD Body element
	//*****************************************************
	public partial class EDMDDataSetBody: EDMDBase
	{       
		[System.Xml.Serialization.XmlIgnore]
		public string iBaselineFile = "";
		// The text of the archive's entry the body was read from, which has no file of its own.
		[System.Xml.Serialization.XmlIgnore]
		public string iBaselineXml = "";

		/// <summary>
		/// Starts as metric and is passed to every point conversion in PointArrayToUDTLineSegments.
		/// </summary>
		private EDMDBase.UnitsEnum mUnits = EDMDBase.UnitsEnum.Metric;
		private int hasResponses = -1;

		/// <summary>
		/// Returns revs, which is created here on a first load. Besides mChanges, it reads and
		/// writes the revStatus field and reads hasRejections. When no board can be built, nothing
		/// is added and revs comes back unchanged, which may be null.
		/// </summary>
		public cwUDTDEF.clsECADRevisions ToUDT(string fileName,EDMDChanges changes,ref cwUDTDEF.clsECADRevisions revs,EDMDMain.EDMDBoardInfo boardInfo,ref cwUDTDEF.clsImportError[] importErrs,DateTime fileTime)
		{			
			cwUDTDEF.clsBoard brd = null;
			double boardThick = 0;
			bool importAsSingleBoard = false;
			cwUDTDEF.clsRevision rev = null;
			cwUDTDEF.clsRevision currRev = null;
		    DateTime dt = DateTime.MinValue;
		    bool hasTimestamp = false;

            // Single-board import is used only when the new project option is on and a change set
            // is present. The flag reaches the board, keepout and part conversions.
            if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project && changes != null)
                importAsSingleBoard = true;

		    mChanges = changes;
		    // From here on, default(DateTime) in fileTime means there is no time to fall back on.
		    fileTime = EDMD.EDMDMain.FileTime(fileName, fileTime);

			SetItemInstanceParents();

			// These ids serve two purposes: finding an existing revision when the version lookup
			// fails, and stamping the revision built here if it has none.
			string[] transactionIds = GetTransactionIds(changes);
			
			brd = ToUDTBoard(boardInfo,revs,ref importErrs,ref boardThick,importAsSingleBoard);
			cwUDTDEF.clsKeepout[] keepouts = ToUDTKeepout(boardInfo,revs,ref importErrs,importAsSingleBoard);
			bool isAltiumFile = CheckForAltiumFile(fileName,"PADSVX");
			bool isMentorFile = CheckForMentorFile(fileName,"Expedition");
			// Parts are always converted with metric lengths and degree angles, whatever the file
			// declares.
			cwUDTDEF.clsComponent[] comps = ToUDTParts(boardInfo,UnitsEnum.Metric,AngularUnitsEnum.Degs,revs,ref importErrs,isAltiumFile, isMentorFile, importAsSingleBoard);
			cwUDTDEF.clsNote[] notes = ToUDTNotes();

			if (brd != null)
			{
				// Revisions[0] is used directly, so a newly constructed revisions object is
				// expected to hold one revision already.
				if (revs == null)
				{   //  first time file is loaded
					
					revs = new cwUDTDEF.clsECADRevisions() as cwUDTDEF.clsECADRevisions;
					revs.ECADFilePath = brd.Name;
					revs.ECADLibraryFilePath = "";
					revs.objECAD.CreationDate = global::System.DateTime.Now.ToShortDateString();
					revs.SourceFormat = GetSourceFormat();
					revs.BoardName = brd.Name;
                    revs.FileType = "BOARD_FILE";
					revs.SourceAppVendor = "EDMD";
					revs.Units = cwUDTDEF.clsECADRevisions.IDFUnits.uMM;

					rev = revs.Revisions[0];			
					rev.EDMDChangedBy = GetCreator();
					rev.EDMDChangedDate = fileTime;
					rev.EDMDChangeSystem = parent.Header.CreatorSystem;

				    // A SOLIDWORKS-created file makes the first revision eDMD-owned. The ownership
				    // step further down can still override this.
				    if (rev.EDMDChangeSystem == "SOLIDWORKS")
				        rev.Owner = clsRevision.RevisionOwner.Owned_By_eDMD;

					rev.EDMDChangeFile = Path.GetFileName(fileName);
				}
				else
				{   //  not first load
					// The version number is tried first. A transaction-id match is discarded when
					// that revision is already accepted, so a new revision is added rather than
					// reusing a closed one.
					currRev = revs.GetRevisionById(boardInfo.GetVersionAsLong(),false) as cwUDTDEF.clsRevision;

				    if (currRev == null && transactionIds != null)
				    {
				        currRev = revs.GetRevisionByTransactionId(transactionIds) as cwUDTDEF.clsRevision;

				        if (currRev?.GetRevisionStatus() == cwUDTDEF.clsRevision.RevisionStatus.ENT_ACCEPTED)
				            currRev = null;
				    }

					if (currRev == null)
					{
						// A change file carries no layer stack-up of its own: the new revision takes
						// that of the newest one before it, as a replaced revision keeps its own.
						cwUDTDEF.clsRevision prevRev = revs.latest;
						// latest is read before AddRevision, so prevRev is the previously newest
						// revision and not the empty one just added.
						rev = revs.AddRevision() as cwUDTDEF.clsRevision;				
						if (changes != null)
						{
						    rev.objECAD.Layers = prevRev.objECAD.Layers;
						    rev.objECAD.nLayers = prevRev.objECAD.nLayers;
						    // Its board outline is extruded through the board's thickness, as the
						    // layers extrude a baseline's.
						    for (int i = 0; i < brd.Shape.nExtrusions; i++)
						        brd.Shape.Extrusions[i].zMax = brd.Shape.Extrusions[i].zMin + brd.Height;
						}
					}
					else
					{
					    // When revStatus is not normal, the found revision is replaced at the same
					    // position by a fresh one. The fresh revision keeps the old id, timestamp
					    // and layer stack-up, and execution falls through to the shared steps
					    // below with currRev still set.
					    if (revStatus != clsRevision.RevisionStatus.ENT_NORMAL)
					    {
					        rev = new cwUDTDEF.clsRevision() as cwUDTDEF.clsRevision;
					        rev.RevisionID = ((cwUDTDEF.clsRevision) currRev).RevisionID;
					        rev.Timestamp = ((cwUDTDEF.clsRevision) currRev).Timestamp;
					        rev.objECAD.Layers = ((cwUDTDEF.clsRevision) currRev).objECAD.Layers;
					        rev.objECAD.nLayers = ((cwUDTDEF.clsRevision) currRev).objECAD.nLayers;
					        rev.ECADFilePath = fileName;
					        revs.Revisions[revs.GetRevisionPosition(currRev)] = rev;
					    }
					    else
					    {
					        // A normal revision is updated in place: it only gains board instances
					        // if it had none, change metadata and notes. The early return below
					        // then skips layers, status and the accept or reject step.
					        if (((cwUDTDEF.clsRevision) currRev).objECAD.Boards[0].Instances == null)
					            ((cwUDTDEF.clsRevision) currRev).objECAD.Boards[0].Instances = brd.Instances;

					        ((cwUDTDEF.clsRevision) currRev).EDMDChangedBy = GetCreator();
					        // The change set's timestamp is preferred. The file's time, or its
					        // archive entry's, is used only when the set has none. If neither is
					        // available, the stored date is left untouched.
					        hasTimestamp = changes != null && changes.GetTimeStamp(out dt);

					        if (!hasTimestamp && fileTime != default(DateTime))
					        {
					            dt = fileTime;
					            hasTimestamp = true;
					        }

					        if (hasTimestamp)
					            ((cwUDTDEF.clsRevision) currRev).EDMDChangedDate = dt;

					        ((cwUDTDEF.clsRevision) currRev).EDMDChangeSystem = parent.Header.CreatorSystem;
					        ((cwUDTDEF.clsRevision) currRev).EDMDChangeFile = Path.GetFileName(fileName);

					        // One variable typed as the base component array carries each of the
					        // four arrays in turn. Keepouts, parts and both hole kinds are handed
					        // over the same way.
					        cwUDTDEF.clsBaseComponent[] notesArray = keepouts;
					        SetNotesToRev(notesArray, currRev);
					        notesArray = comps;
					        SetNotesToRev(notesArray, currRev);
					        notesArray = brd.NonPlatedHoles;
					        SetNotesToRev(notesArray, currRev);
					        notesArray = brd.PlatedHoles;
					        SetNotesToRev(notesArray, currRev);

					        return revs;
					    }
					}
				}

				if (changes != null)
				{
				    // This uses the same timestamp rule as above: the change set first, then the
				    // file's (or its archive entry's) time, otherwise no date.
				    hasTimestamp = changes.GetTimeStamp(out dt);

				    if (!hasTimestamp && fileTime != default(DateTime))
				    {
				        dt = fileTime;
				        hasTimestamp = true;
				    }

				    // currRev is non-null here only after the replacement branch above. The old
				    // revision's change details are kept, and this file is recorded as the
				    // response to it.
				    if (currRev != null)
				    {
                        rev.EDMDChangedBy = ((cwUDTDEF.clsRevision)currRev).EDMDChangedBy;
                        rev.EDMDChangedDate = ((cwUDTDEF.clsRevision)currRev).EDMDChangedDate;
                        rev.EDMDChangeSystem = ((cwUDTDEF.clsRevision)currRev).EDMDChangeSystem;
                        rev.EDMDChangeFile = ((cwUDTDEF.clsRevision)currRev).EDMDChangeFile;

						rev.EDMDResponseBy = GetCreator();

						if (hasTimestamp)
						    rev.EDMDResponseDate = dt;

						rev.EDMDResponseSystem = parent.Header.CreatorSystem;
						rev.EDMDResponseFile = Path.GetFileName(fileName);

						if (brd.Instances == null)
                            brd.Instances = ((cwUDTDEF.clsRevision)currRev).objECAD.Boards[0].Instances;
					}
					else if (IsResponse())
					{
						rev.EDMDResponseBy = GetCreator();

						if (hasTimestamp)
						    rev.EDMDResponseDate = dt;

						rev.EDMDResponseSystem = parent.Header.CreatorSystem;
						rev.EDMDResponseFile = Path.GetFileName(fileName);
					}
					else
					{
						rev.EDMDChangedBy = GetCreator();

						if (hasTimestamp)
						    rev.EDMDChangedDate = dt;

						rev.EDMDChangeSystem = parent.Header.CreatorSystem;
						rev.EDMDChangeFile = Path.GetFileName(fileName);
					}
				}

				rev.ECADFilePath = fileName;
				rev.objECAD.AddExistingBoard(ref brd);

				// The id always comes from the board's version, which also overwrites the id of a
				// replacement revision.
				rev.RevisionID = boardInfo.GetVersionAsLong();

				// Ownership is decided from the first System entry first, then a SOLIDWORKS
				// creator; otherwise it is Not_Set. The change-set actor below can still override
				// it.
				if (cwUDTDEF.clsInstance.InstanceOwner.Owned_By_eDMD==GetUDTOwner(this.System[0].id))
					rev.Owner = cwUDTDEF.clsRevision.RevisionOwner.Owned_By_eDMD;
				else 
				    if (rev.EDMDChangeSystem=="SOLIDWORKS")
				        rev.Owner = cwUDTDEF.clsRevision.RevisionOwner.Owned_By_eDMD;
				    else
					    rev.Owner = cwUDTDEF.clsRevision.RevisionOwner.Not_Set;

			    if (((cwUDTDEF.clsRevision)rev).TransactionIDS == null)
			        ((cwUDTDEF.clsRevision)rev).TransactionIDS = transactionIds;

				if (changes != null)
                {
                    ((cwUDTDEF.clsRevision) rev).EDMDChangeObject = changes;
                    // When the first abstract change names an actor, that actor decides the owner.
                    // The instance-owner value is cast to a revision owner by its underlying
                    // number.
                    if (((EDMDChanges)((cwUDTDEF.clsRevision) rev).EDMDChangeObject).AbstractChanges != null
                        && !string.IsNullOrEmpty(((EDMDChanges)((cwUDTDEF.clsRevision) rev).EDMDChangeObject).AbstractChanges[0]
                            .Actor))
                        ((cwUDTDEF.clsRevision) rev).Owner =
                            (cwUDTDEF.clsRevision.RevisionOwner)(GetUDTOwner(((EDMDChanges)((cwUDTDEF.clsRevision) rev).EDMDChangeObject).AbstractChanges[0].Actor));
                }

				// Null entries in the converted arrays are skipped rather than added to the board.
				if (keepouts != null)
				{
					for(int i=0;i<keepouts.Length;++i)
					{
						if (keepouts[i] != null)
                            brd.AddExistingKeepout(ref keepouts[i]);
					}
				}					
				if (comps != null)
				{
					for(int i=0;i<comps.Length;i++)
					{
						if (comps[i] != null)
						{
                            brd.AddExistingComponent(ref comps[i]);
						}
					}
				}					
				if (notes != null)
				{
					for(int i=0;i<notes.Length;i++)
					{
						if (notes[i] != null)
                            brd.AddExistingNote(ref notes[i]);
					}
				}
			}

			// rev is null only when no board was built.
			if (rev == null)
			    return revs;
			
			if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
			{
				// Under the new option, layers, traces, vias, pads and filled areas are built only
				// for a baseline. A change-set revision keeps the stack-up it took from the
				// previous revision.
				if (mChanges == null)
				{
                    ToUDTLayers_New(((cwUDTDEF.clsRevision)rev).objECAD, boardThick);
                    // If the new layer routine yields no layers, the older routine is run as a
                    // fallback before the layers are arranged.
                    if (((cwUDTDEF.clsRevision)rev).objECAD.Layers == null || ((cwUDTDEF.clsRevision)rev).objECAD.Layers.Length < 1)
                        ToUDTLayers(((cwUDTDEF.clsRevision)rev).objECAD, boardThick);
				    ArrangeUDTLayers(((cwUDTDEF.clsRevision)rev).objECAD);
                    ToUDTTraces(((cwUDTDEF.clsRevision)rev).objECAD);
                    ToUDTVias_New(((cwUDTDEF.clsRevision)rev).objECAD);

					// for automatically adding padss
                    ToUDTPADS(((cwUDTDEF.clsRevision)rev).objECAD);

					// for automatically adding filled areas
                    ToUDTFilledAreas(((cwUDTDEF.clsRevision)rev).objECAD);
				}
			}
			else
			{
                // Without the new option, layers and vias are rebuilt whether or not a change set
                // is present.
                ToUDTLayers(((cwUDTDEF.clsRevision)rev).objECAD, boardThick);
                ToUDTVias(((cwUDTDEF.clsRevision)rev).objECAD);
			}

            GetNotesFromExistingRev(rev as cwUDTDEF.clsRevision, currRev as cwUDTDEF.clsRevision);
			
			// An eDMD-owned revision gets its status from hasRejections. Any other revision keeps
			// whatever revStatus already holds.
			if (((cwUDTDEF.clsRevision) rev).Owner == cwUDTDEF.clsRevision.RevisionOwner.Owned_By_eDMD)
			{
				if (hasRejections)
					revStatus = cwUDTDEF.clsRevision.RevisionStatus.ENT_REJECTED;
				else
					revStatus = cwUDTDEF.clsRevision.RevisionStatus.ENT_ACCEPTED;
			}

			((cwUDTDEF.clsRevision) rev).SetRevisionStatus(revStatus, false);
			
			// Only change-set imports reach the accept or reject step. A normal revision goes
			// through it only when eDMD owns it, using a different flag set.
			if (mChanges != null)
			{
				if (((cwUDTDEF.clsRevision) rev).GetRevisionStatus() != cwUDTDEF.clsRevision.RevisionStatus.ENT_NORMAL)
					revs.AcceptRejectRevision(revs.GetRevisionPosition(rev as cwUDTDEF.clsRevision),true,false,false,true,cwOPTDEF.clsOptions.Instance.UseNewIDX3Project,false,"");
				else
				{
                    if (((cwUDTDEF.clsRevision)rev).Owner == cwUDTDEF.clsRevision.RevisionOwner.Owned_By_eDMD)
						revs.AcceptRejectRevision(revs.GetRevisionPosition(rev as cwUDTDEF.clsRevision),true,true,false,false,false,false,"");
				}
			}
			// The native file paths are filled only while empty, so values set on an earlier
			// import are kept.
			if (revs.MCADNativeFilePath == "")
				revs.MCADNativeFilePath = GetFileLocation(true);

			if (revs.ECADNativeFilePath == "")
				revs.ECADNativeFilePath = GetFileLocation(false);

            // The revision counts as synchronised when it has an accepted or rejected status, or
            // when eDMD owns it.
            if (((cwUDTDEF.clsRevision)rev).GetRevisionStatus() != cwUDTDEF.clsRevision.RevisionStatus.ENT_NORMAL || ((cwUDTDEF.clsRevision)rev).Owner == cwUDTDEF.clsRevision.RevisionOwner.Owned_By_eDMD)
				((cwUDTDEF.clsRevision) rev).synchronised = true;

			return revs;
		}
		
		/// <summary>
		/// Takes the system, unit length, version and composite-curve setting from the template.
		/// None of the template's element collections are taken over.
		/// </summary>
		public EDMDDataSetBody(EDMDDataSetBody template)
		{
			this.System = template.System;
			this.UnitLength = template.UnitLength;
			this.version = template.version;
			this.useCompositeCurves = template.useCompositeCurves;
		}

		public EDMDDataSetBody() { }
		
		#region Hierarchical Objects (Stratum, ShapeElement, CurveSet2d, CompositeCurve, etc)
		
		/// <summary>
		/// The match goes through the item: it returns the stratum whose id equals the shape id of
		/// the instance's item.
		/// </summary>
		private EDMDStratum GetStratum(EDMDItemInstance iteminst)
		{
			if (iteminst == null)
				return null;

			EDMDItem item = GetItemById(iteminst.Item,this.Items());

			foreach (EDMDStratum stratum in this.Stratums())
			{
				if (item.Shape == stratum.id)
					return stratum;
			}
			
			return null;
		}
		
		private EDMDStratum GetStratum(string id)
		{
			foreach (EDMDStratum stratum in this.Stratums())
			{
				if (id == stratum.id)
					return stratum;
			}
			
			return null;
		}
		
		/// <summary>
		/// Results come out in ShapeElements() order, not in the order the stratum lists them. The
		/// method returns null when nothing matches.
		/// </summary>
		private EDMDShapeElement[] GetShapes(EDMDStratum stratum)
		{
			EDMDShapeElement[] shapes = null;

			if (stratum == null)
				return null;

			if (stratum.ShapeElement == null)
				return null;

			foreach (EDMDShapeElement shape in this.ShapeElements())
			{
				if (Array.IndexOf(stratum.ShapeElement, shape.id) >= 0)
					EDMD.Common.AddItem(ref shapes, shape);
			}

			return shapes;
		}
		
		/// <summary>
		/// elementNo indexes the stratum's own id list. An index past its end gives null instead of
		/// throwing.
		/// </summary>
		private EDMDShapeElement GetShape(EDMDStratum stratum, int elementNo)
		{
			if (stratum == null)
				return null;

			if (stratum.ShapeElement == null)
				return null;

			if (stratum.ShapeElement.Length <= elementNo)
				return null;

			foreach (EDMDShapeElement shape in this.ShapeElements())
			{
				if (shape.id == stratum.ShapeElement[elementNo])
					return shape;
			}
			
			return null;
		}
		
		/// <summary>
		/// GetShapeById and the lookups below scan one collection each and return the first element
		/// with the given id. They return null when the collection is null or nothing matches.
		/// </summary>
		private EDMDShapeElement GetShapeById(string id)
		{
			if (this.ShapeElements() == null)
				return null;
			
			foreach (EDMDShapeElement shape in this.ShapeElements())
			{
				if (shape.id == id)
					return shape;
			}
			
			return null;
		}

		private EDMDAssemblyComponent GetAssemblyComponentById(string id)
		{
			if (this.AssemblyComponents() == null)
				return null;
			
			foreach (EDMDAssemblyComponent assm in this.AssemblyComponents())
			{
				if (assm.id == id)
					return assm;
			}
			
			return null;
		}

		private EDMDKeepOut GetKeepOutById(string id)
		{
			if (this.KeepOuts() == null)
				return null;
			
			foreach (EDMDKeepOut keepout in this.KeepOuts())
			{
				if (keepout.id == id)
					return keepout;
			}
			
			return null;
		}

		private EDMDKeepIn GetKeepInById(string id)
		{
			if (this.KeepIns() == null)
				return null;
			
			foreach (EDMDKeepIn keepin in this.KeepIns())
			{
				if (keepin.id == id)
					return keepin;
			}
			
			return null;
		}

		private EDMDInterStratumFeature GetInterStratumFeatureById(string id)
		{
			if (this.InterStratumFeatures() == null)
				return null;
			
			foreach (EDMDInterStratumFeature via in this.InterStratumFeatures())
			{
				if (via.id == id)
					return via;
			}
			
			return null;
		}

		/// <summary>
		/// The curve set is matched by the shape's DefiningShape id.
		/// </summary>
		private EDMDCurveSet2d GetDefiningShape(EDMDShapeElement shape)
		{
			if (shape == null)
				return null;
			
			if (this.CurveSet2ds() == null)
				return null;
			
			foreach (EDMDCurveSet2d curve in this.CurveSet2ds())
			{
				if (curve.id == shape.DefiningShape)
					return curve;
			}
			
			return null;
		}
		
		/// <summary>
		/// Static, so callers can search any point array. The result is null for a null array or an
		/// unknown id.
		/// </summary>
		public static EDMDCartesianPoint GetPointById(string id, EDMDCartesianPoint[] pts)
		{
			EDMDCartesianPoint point = null;
			
			if (pts != null)
			{
				foreach (EDMDCartesianPoint pt in pts)
				{
					if (pt.id == id)
					{
						point = pt;
						break;
					}
				}
			}
			return point;
		}
		
		/// <summary>
		/// The points follow the polyline's order and duplicate ids are kept. Ids without a
		/// matching point are skipped, so the array can be shorter than the list, and it is null if
		/// none match.
		/// </summary>
		private EDMDCartesianPoint[] GetPoints(EDMDPolyLine pl)
		{
			EDMDCartesianPoint[] pts = null;
			int ptCount = 0;
			
			if (pl == null)
				return null;			
                                    				
			foreach (string ptId in pl.Point)
			{
				foreach (EDMDCartesianPoint pt in this.CartesianPoints())
				{
					if (pt.id == ptId)
					{
						ptCount++;
						Array.Resize(ref pts,ptCount);
						pts[ptCount-1] = pt;
						break;
					}
				}
			}
			return pts;
		}
		
		/// <summary>
		/// The result always has two slots, start then end, and either slot stays null if its id is
		/// missing. The scan stops once both are filled.
		/// </summary>
		private EDMDCartesianPoint[] GetPoints(EDMDAngleProperty arc)
		{
			if (arc == null)
				return null;
			if (this.CartesianPoints() == null)
				return null;			
			
			EDMDCartesianPoint[] pts = new EDMDCartesianPoint[2];

			foreach (EDMDCartesianPoint pt in this.CartesianPoints())
			{
				if (pt.id == arc.StartPoint)
					pts[0] = pt;
				if (pt.id == arc.EndPoint)
					pts[1] = pt;
				
				if (pts[0] != null && pts[1] != null)
					break;
			}
			return pts;
		}
		
		/// <summary>
		/// Reads the CurveSet2d5 field directly rather than going through CurveSet2ds().
		/// </summary>
		private EDMDCurveSet2d GetCurveSet(string id)
		{
			if (this.CurveSet2d5 == null)
				return null;
			
			foreach (EDMDCurveSet2d curve in this.CurveSet2d5)
			{
				if (curve.id == id)
					return curve;
			}
			
			return null;
		}
		
		private EDMDPolyLine GetPolyLine(string id)
		{
			if (this.PolyLines() == null)
				return null;
			
			foreach (EDMDPolyLine PL in this.PolyLines())
			{
				if (PL.id == id)
					return PL;
			}
			
			return null;
		}
		
		/// <summary>
		/// GetPolyLine, GetArc and GetCircle each return the first element of their kind whose id
		/// the composite curve contains.
		/// </summary>
		private EDMDPolyLine GetPolyLine(EDMDCompositeCurve curve)
		{
			if (curve == null || this.PolyLines() == null)
				return null;
			
			foreach (EDMDPolyLine PL in this.PolyLines())
			{
				if (curve.ContainsId(PL.id,true))
					return PL;
			}
			
			return null;
		}
		
		private EDMDAngleProperty GetArc(EDMDCompositeCurve curve)
		{
			if (curve == null || this.Arc == null)
				return null;
			
			foreach (EDMDAngleProperty arc in this.Arc)
			{
				if (curve.ContainsId(arc.id,true))
					return arc;
			}
			
			return null;
		}
		
		private EDMDCircleCenter GetCircle(EDMDCompositeCurve curve)
		{
			if (curve == null || this.CircleCentres() == null)
				return null;
			
			foreach (EDMDCircleCenter circle in this.CircleCentres())
			{
				if (curve.ContainsId(circle.id,true))
					return circle;
			}
			
			return null;
		}
		
		/// <summary>
		/// Each id in the composite's Curve list becomes its own single-id composite curve. The
		/// result is null when the list is missing or empty.
		/// </summary>
		private EDMDCompositeCurve[] SplitCompositeCurve(EDMDCompositeCurve curve)
		{
			EDMDCompositeCurve[]els=null;
			EDMDCompositeCurve el=null;
			if (curve != null && curve.Curve != null)
			{
				foreach (string id in curve.Curve)
				{
					el = new EDMDCompositeCurve("",id,"");
					EDMD.Common.AddItem(ref els,el,"CCURVE",true);
				}
			}
			return els;
		}
		
		/// <summary>
		/// For each element id of the curve set, the lookup tries composite curves, then polylines,
		/// arcs and circle centres, and the first kind that matches wins. A composite curve adds
		/// one entry per member curve. For example, ids [C1, P1], with C1 holding three curves,
		/// give four entries. Ids matching nothing are skipped.
		/// </summary>
		private EDMDCompositeCurve[] GetCompositeCurves(EDMDCurveSet2d cs)
		{
			EDMDCompositeCurve[] edmdCurves = null;
			int cartesianPointCount = 0;
			bool found = false;
			if (cs == null)
				return null;			
			
			if (cs.DetailedGeometricModelElement == null)
				return null;
			
			foreach (string curveId in cs.DetailedGeometricModelElement)
			{
				found = false;
				if (this.CompositeCurves() != null)
				{
					foreach (EDMDCompositeCurve curve in this.CompositeCurves())
					{
						if (curve.id == curveId)
						{
							found = true;
							if (edmdCurves != null)
							{
								int lastLength = edmdCurves.GetLength(0);										
								EDMDCompositeCurve[] splitCurves = SplitCompositeCurve(curve);
								
								// Despite its name, cartesianPointCount counts curves collected so
								// far, and it is also the array's length.
								cartesianPointCount += splitCurves.GetLength(0);
								Array.Resize(ref edmdCurves,cartesianPointCount);
								splitCurves.CopyTo(edmdCurves,lastLength);
								break;
							}
							else
							{
								edmdCurves = SplitCompositeCurve(curve);
								cartesianPointCount += edmdCurves.GetLength(0);
								break;
							}
						}
					}
				}
				if (this.PolyLines() != null && found == false)
				{
					foreach (EDMDPolyLine PL in this.PolyLines())
					{
						if (PL.id == curveId)
						{
							found = true;
							
							cartesianPointCount++;
							Array.Resize(ref edmdCurves,cartesianPointCount);
							edmdCurves[cartesianPointCount-1] = new EDMDCompositeCurve(PL);
							break;
						}
					}
				}
				
				if (this.Arc != null && found ==false)
				{
					foreach (EDMDAngleProperty arc in this.Arc)
					{
						if (arc.id == curveId)
						{
							found = true;
							
							cartesianPointCount++;
							Array.Resize(ref edmdCurves,cartesianPointCount);
							edmdCurves[cartesianPointCount-1] = new EDMDCompositeCurve(arc);
							break;
						}
					}
				}
				
				if (this.CircleCentres() != null && found == false)
				{
					foreach (EDMDCircleCenter circle in this.CircleCentres())
					{
						if (circle.id == curveId)
						{
							found = true;
							
							cartesianPointCount++;
							Array.Resize(ref edmdCurves,cartesianPointCount);
							edmdCurves[cartesianPointCount-1] = new EDMDCompositeCurve(circle);
							break;
						}
					}
				}
			}
			
			return edmdCurves;
		}
		
		/// <summary>
		/// Returns the first circle centre in the curve set's element order, not in collection
		/// order.
		/// </summary>
		private EDMDCircleCenter GetCircleCentre(EDMDCurveSet2d cs)
		{
			if (cs == null)
				return null;			
			
			if (this.CircleCentres() == null)
				return null;
			
			foreach (string ptId in cs.DetailedGeometricModelElement)
			{
				foreach (EDMDCircleCenter circle in this.CircleCentres())
				{
					if (circle.id == ptId)
						return circle;
				}
			}
			
			return null;
		}
		
		private EDMDCircleCenter GetCircleCentreById(string id)
		{
			if (this.CircleCentres() == null)
				return null;

			foreach (EDMDCircleCenter circles in this.CircleCentres())
			{
				if (circles.id == id)
					return circles;
			}
			return null;
		}
		
		/// <summary>
		/// Unlike GetCircleCentre, this collects every matching circle centre in element order. A
		/// curve set with none gives null.
		/// </summary>
		public EDMDCircleCenter[] GetCircleCentres(EDMDCurveSet2d cs)
		{
			EDMDCircleCenter[] circleCenters = null;

			if (cs == null)
				return null;
			if (this.CircleCentres() == null)
				return null;

			foreach (string ptId in cs.DetailedGeometricModelElement)
			{
				foreach (EDMDCircleCenter circle in this.CircleCentres())
				{
					if (circle.id == ptId)
						EDMD.Common.AddItem(ref circleCenters,circle);
				}
			}
			
			return circleCenters;
		}
		#endregion
		
		#region To UDT Conversion routines
		/// <summary>
		/// Each point closes the segment begun by the previous point and starts the next one,
		/// except the last point. For example, points p1, p2, p3 give segments p1–p2 and p2–p3. The
		/// return value is the extrusion's whole segment list, including segments that were there
		/// before.
		/// </summary>
		cwUDTDEF.clsLineSegment[] PointArrayToUDTLineSegments(EDMDCartesianPoint[] points,cwUDTDEF.clsExtrusion Extrusion, EDMDAngleProperty arc,double offsetX = 0,double offsetY = 0)
		{
			int i = 0;
			int nPoints = 0;
			cwUDTDEF.clsLineSegment ls = null;

			if (points == null || Extrusion == null)
				return null;
			
			nPoints = points.Length;
			
			foreach(EDMDCartesianPoint pt in points)
			{
				i++;
				if (ls == null)
					ls = pt.ToLineSegment(Extrusion,null,arc,offsetX,offsetY,mUnits);
				else
				{
					pt.ToLineSegment(Extrusion,ls,arc,offsetX,offsetY,mUnits);
					if (i < nPoints)
						ls = pt.ToLineSegment(Extrusion,null,arc,offsetX,offsetY,mUnits);
					else
						ls = null;
				}
			}
			return Extrusion.LineSegments;
		}
		
		/// <summary>
		/// Matching uses the points' Equals. A null point or list gives false.
		/// </summary>
		bool ContainsPoint(EDMDCartesianPoint point, ArrayList points)
		{
			if (points != null && point != null)
			{
			    foreach(EDMDCartesianPoint pt in points)
			    {
			        if (point.Equals(pt))
			            return true;
			    }
			}			
			return false;
		}
		
		bool ContainsArc(EDMDAngleProperty arc, EDMDAngleProperty[] arcs)
		{
			if (arcs != null)
			{
				foreach (EDMDAngleProperty a in arcs)
				{
					if (a.Equals(arc))
						return true;
				}
			}
			
			return false;
		}
		
		/// <summary>
		/// Every point is added to CartesianPoint5. Each point's end arc is added to Arc at most
		/// once per call, tracked by the local arcs list. Start arcs are not added here, and circle
		/// centres are added without a duplicate check.
		/// </summary>
		void AddPoints(EDMDCartesianPoint[] points, string prefix)
		{
			EDMDAngleProperty[] arcs = null;
			
			if (points !=null)
			{
				foreach (EDMDCartesianPoint pt in points)
				{	
					EDMD.Common.AddItem(ref CartesianPoint5,pt,prefix + "POINT",true);
					
					if (pt.GetEndArc() != null && !ContainsArc(pt.GetEndArc(),arcs))
					{
						EDMD.Common.AddItem(ref arcs,pt.GetEndArc(),"");
						EDMD.Common.AddItem(ref Arc,pt.GetEndArc(),prefix + "ARC",true);
					}
					if (pt.GetCircle() != null)
						EDMD.Common.AddItem(ref CircleCentre5,pt.GetCircle(),prefix + "CIRCLECENTER",true);
				}
			}
		}

		public bool HasAcceptItem()
		{
			EDMDItem[] items = Items();

			if (items != null)
			{
				foreach (EDMDItem item in items)
				{
					if (item.Accept != null)
					{
						return true;
					}
				}
			}

			return false;
		}
		
		/// <summary>
		/// Every point of the first segment is kept. For later segments, a point equal to the last
		/// or first kept point is dropped, and any arc ending or starting on it is re-pointed to
		/// the kept point, so neighbouring segments share one point object. For example, if
		/// segments yield A, B and then B, C, the result is A, B, C. A repeat of a middle point is
		/// appended again.
		/// </summary>
		EDMDCartesianPoint[] PointArrayFromUDTLineSegments(cwUDTDEF.clsLineSegment[] lineSegments,UnitsEnum units,AngularUnitsEnum angUnits,double xOffset,double yOffset, string prefix, bool zeroPoints)
		{
			EDMDCartesianPoint[] pts = null;
			EDMDAngleProperty p = null;
			EDMDCartesianPoint[] newPts = null;
			EDMDCartesianPoint pt2 = null;
			double minX = 0;
			double minY = 0;
			int index = 0;
			cwUDTDEF.clsLineSegment ls = null;

			if (lineSegments == null)
				return null;

			for (int x = 0; x < lineSegments.Length; x++)
			{
			    ls = lineSegments[x];
				index ++;		
				if (ls != null)
				{
					newPts = EDMDCartesianPoint.FromLineSegment(ls,units,angUnits);
					
					if (pts == null)
						EDMD.Common.AddToArray<EDMDCartesianPoint>(newPts,ref pts);				
					else
					{
						for (int xx = 0; xx < newPts.Length; xx++)
						{
							EDMDCartesianPoint pt = (EDMDCartesianPoint) newPts[xx];
							
							if (!pt.Equals(pts[pts.Length-1]) && !pt.Equals(pts[0]))
							{
								Array.Resize(ref pts,pts.Length+1);
								pts[pts.Length-1] = pt;
							}
							else
							{
								p = pt.GetEndArc();
								
								if (pt.Equals(pts[0]))
									pt2 = pts[0];
								else
									pt2 = pts[pts.Length -1];
								
								if (p != null)
								{								
									if (pt.Equals(p.GetStartPoint()))
										p.SetStartPoint(pt2);
									if (pt.Equals(p.GetEndPoint()))
										p.SetEndPoint(pt2);
								}
								
								p = pt.GetStartArc();

								if (p != null)
								{
									if (pt.Equals(p.GetStartPoint()))
										p.SetStartPoint(pt2);
									if (pt.Equals(p.GetEndPoint()))
										p.SetEndPoint(pt2);
								}
							}
						}
					}
				}
			}
			
			// Offsets are given in metric and converted to the target units. Coordinates are
			// stored as text, so each is parsed, shifted and written back.
			if (xOffset != 0 || yOffset != 0)
			{
				if (pts != null)
				{
					for (int i = 0; i < pts.Length; i++)
					{
                        pts[i].X.Value = (double.Parse(pts[i].X.Value) + ConvertUnits(xOffset,UnitsEnum.Metric,units)).ToString();
                        pts[i].Y.Value = (double.Parse(pts[i].Y.Value) + ConvertUnits(yOffset,UnitsEnum.Metric,units)).ToString();
					}	
				}
			}

			// The shift is the negative of the first point's coordinate. For example, a first
			// point of (5, -3) shifts every point by (-5, 3), so the first point lands on (0, 0).
			// No shift is applied when both values are zero.
			if (zeroPoints && pts != null)
			{
				minX = -(Double.Parse(pts[0].X.Value));
				
				minY = -(Double.Parse(pts[0].Y.Value));
				
				if (minX != 0 || minY != 0)
				{
					for (int i = 0; i < pts.Length; i++)
					{
                        pts[i].X.Value = (double.Parse(pts[i].X.Value) + minX).ToString();
                        pts[i].Y.Value = (double.Parse(pts[i].Y.Value) + minY).ToString();
					}
				}
			}
			
			// The final points and their arcs and circles are registered in the body under the
			// prefix. A null result registers nothing.
			AddPoints(pts,prefix);
			
			return pts;
		}

		/// <summary>
		/// A keepout object is always returned. If the polyline is null or none of its points
		/// resolve, it has no name, type or extrusion. The extrusion is flat, with both z values at
		/// zero.
		/// </summary>
		cwUDTDEF.clsKeepout GetKeepoutFromPolyLine(EDMDPolyLine pLine,cwUDTDEF.clsBaseComponent.ComponentType geoType,cwUDTDEF.clsBaseComponent.ComponentType compType,string keepOutName)
		{
			cwUDTDEF.clsKeepout KO = new cwUDTDEF.clsKeepout() as cwUDTDEF.clsKeepout;
			cwUDTDEF.clsExtrusion ext = null;
			EDMDCartesianPoint[] pts = null;
			
			if (pLine != null)
			{
				pts = GetPoints(pLine);

				if (pts != null)
				{
					KO.Name = keepOutName;
					KO.Type = compType;
						
					ext = KO.Shape.AddExtrusion();
					ext.Name = keepOutName;
					ext.zMin = 0;
					ext.zMax = 0;
					ext.ExtrudeType = cwUDTDEF.clsExtrusion.enmExtrudeType.ENT_OUTSIDE;
					PointArrayToUDTLineSegments(pts,ext,null);					
				}
			}
			
			return KO;
		}
		
		/// <summary>
		/// With setToZero, every segment is shifted by the first segment's start point, and that
		/// point becomes the shape's position. For example, a first start of (12, 4) turns
		/// (12,4)–(20,4) into (0,0)–(8,0), with Xpos 12 and Ypos 4.
		/// </summary>
		cwUDTDEF.clsKeepout GetKeepoutFromCurves(EDMDCompositeCurve[] koCurves,cwUDTDEF.clsBaseComponent.ComponentType geoType, cwUDTDEF.clsBaseComponent.ComponentType compType, string keepOutName,bool setToZero)
		{
			cwUDTDEF.clsKeepout KO = new cwUDTDEF.clsKeepout() as cwUDTDEF.clsKeepout;
			cwUDTDEF.clsExtrusion ext = null;
			double minX = 0;
			double minY = 0;
			
			if (koCurves != null)
			{	
				KO.Name = keepOutName;
				KO.Type = compType;
						
				ext = KO.Shape.AddExtrusion();
				ext.Name = keepOutName;
				ext.zMin = 0;
				ext.zMax = 0;
				ext.ExtrudeType = cwUDTDEF.clsExtrusion.enmExtrudeType.ENT_OUTSIDE;
				ShapeFromCompositeCurves(koCurves,ext);
				
				if (setToZero && ext != null)
				{
					for (int x=0;x<ext.nLineSegments;x++)
					{
						if (x==0)
						{
							minX = ext.LineSegments[x].x1;
							minY = ext.LineSegments[x].y1;
						}
						ext.LineSegments[x].x1 -= minX;
						ext.LineSegments[x].y1 -= minY;
						ext.LineSegments[x].x2 -= minX;
						ext.LineSegments[x].y2 -= minY;
					}
                    ((cwUDTDEF.clsLocation)KO.Shape).Xpos = minX;
                    ((cwUDTDEF.clsLocation)KO.Shape).Ypos = minY;
				}
			}
			
			return KO;
		}
		#endregion
	}
}
