/*
 * Builds the layer stack and board geometry of a cwUDTDEF model from the parsed EDMD data set,
 * then tidies that stack. ToUDTLayers walks every stratum's shapes and curve sets. It creates one
 * layer per distinct lower bound and turns each composite curve into board, pad, trace or
 * filled-area extrusions through AddObjectFromCompositeCurve. ToUDTLayers_New reads the board's
 * stackup name and stackup layers from the baseline XML, then converts only the stratum with that
 * id. ArrangeUDTLayers works on layers that carry lower and upper bounds: it drops enclosing
 * layers, sorts them, fills gaps with alternating layers and repeats the board outline on each
 * dielectric.
 */
using System;
using System.Collections;
using System.Xml;
using System.Collections.Generic;
using System.Xml.Serialization;
using cwLanguage;
using cwUDTDEF;
using cwOPTDEF;


namespace EDMD3X
{
    public partial class EDMDDataSetBody
    {
        /// <summary>
        /// Rebuilds udtObj.Layers from the strata and adds each stratum's curves as extrusions on
        /// components of Boards[0]. For each stratum it visits shapes 0, 1, 2 and so on until
        /// GetShape returns null, and within each shape it visits the composite curves in order. A
        /// curve connected to the previous one extends the current extrusion instead of starting a
        /// new component and extrusion. boardHeight replaces the computed height only when a single
        /// layer results.
        /// </summary>
        public void ToUDTLayers(cwUDTDEF.clsUDTDEF udtObj, double boardHeight)
        {
            cwUDTDEF.clsLayer layer = null;
            // layer and extrusion carry over between curves, so a connected curve writes into the
            // extrusion that was created for an earlier curve of its chain.
            cwUDTDEF.clsExtrusion extrusion = null;
            int iNoOfExtrusions = 0;
            double centreX = 0, centreY = 0;

            // Reset per stratum; becomes false once the stratum has produced a second new
            // extrusion, after which further board extrusions in that stratum are made cutouts.
            bool jobIsSinglePCB = true;
            // Shared with AddObjectFromCompositeCurve by reference across all strata, so the
            // board's existing extrusions are cleared only by the first dielectric curve and kept
            // for later ones.
            bool clearBoardGeometry = true;
            bool extrusionIsBoard = false;

            EDMDCompositeCurve[] curves = null;
            EDMDCurveSet2d selectedCurveSet2d = null;
            // Reset after each curve set, so a connection is never made from the last curve of one
            // shape to the first curve of the next.
            EDMDCompositeCurve previousCompositeCurve = null;

            bool stratumCurvesConnected = false;
            int j = 0;
            int layerCount = 0;

            // Lower bounds already turned into layers; a bound's index in this list equals its
            // layer's index in udtObj.Layers, because both grow together in the branch below.
            ArrayList iLowerBounds = new ArrayList();

            // Passed by reference to GetCADFeatureName to build extrusion names; set per stratum
            // to TRACE for routing layers and SILKSCREENGRAPHIC for all other layer types.
            cwUDTDEF.clsBaseComponent.ComponentType lastType = cwUDTDEF.clsBaseComponent.ComponentType.SILKSCREENGRAPHIC;

            // When Stratums() returns null, the model's layers are left untouched.
            if (Stratums() != null)
            {
	            // Existing layers are discarded before any stratum is read, so the layer array
	            // holds only layers created in this loop.
	            udtObj.Layers = null;
	            udtObj.nLayers = 0;

	            foreach (EDMDStratum st in Stratums())
	            {
		            jobIsSinglePCB = true;
		            iNoOfExtrusions = 0;
                    j = 0;
		            // The technology object and the first shape are stored on the stratum;
		            // ShapeElementObj is overwritten with each following shape in the loop below.
		            st.StratumTechnologyObj = GetStratumTech(st.StratumTechnology);
		            st.ShapeElementObj = GetShape(st, 0);
		            cwUDTDEF.clsBaseComponent comp = null;

		            if (st.ShapeElementObj != null)
		            {
			            selectedCurveSet2d = st.ShapeElementObj.GetDefiningShapeCurveSet(CurveSet2ds());
  
			            // Layers are keyed by lower bound. A later stratum with the same lower
			            // bound adds its geometry to the layer created for that bound.
			            if (!iLowerBounds.Contains(st.GetLowerBound())) //New layer colour layer & board layer to add
			            {
				            // layerCount serves as both the new layer's array index and the first
				            // argument to ToUDTLayer; for example, the third distinct lower bound
				            // gets index 2.
				            layer = st.ToUDTLayer(layerCount, mUnits);
				            udtObj.AddLayer();
				            udtObj.Layers[layerCount] = layer;
                            iLowerBounds.Add(st.GetLowerBound());

				            layerCount += 1;
			            }
			            else
			            {
				            layer = udtObj.Layers[iLowerBounds.IndexOf(st.GetLowerBound())];
			            }

			            if (layer.type == cwUDTDEF.clsLayer.layerType.LAYERTYPE_ROUTING)
				            lastType = clsBaseComponent.ComponentType.TRACE;
			            else
				            lastType = clsBaseComponent.ComponentType.SILKSCREENGRAPHIC;

			            // Each pass handles one shape's curve set and then fetches shape j + 1;
			            // the loop ends when GetShape returns null or the next shape yields no
			            // defining curve set.
			            while (selectedCurveSet2d != null)
			            {
				            // A null result means the curve set has no composite curves, and it is
				            // handled as an empty layer.
				            curves = GetCompositeCurves(selectedCurveSet2d);
  
				            if (curves == null) //Curves don't exist - this can be for dielectric as it use a shape definition
				            {
					            //As a circle isn't defined it will be empty layer, thus set last extrusion to have the correct zMaxLayer
					            if (layer.type == clsLayer.layerType.LAYERTYPE_DIELECTRIC && udtObj.Boards[0] != null && udtObj.Boards[0].Shape.nExtrusions > 0)
						            udtObj.Boards[0].Shape.Extrusions[0].zMaxLayer = layer.number;
				            }
				            else
				            {
					            foreach (EDMDCompositeCurve item in curves)
					            {
						            // Called on every curve before it is compared or converted,
						            // with the data set's polyline and circle-centre lists.
						            item.GetCurveObject(PolyLines(), Arc, CircleCentres());
						            // previousCompositeCurve is null for the first curve of each
						            // curve set. A connected result makes this curve continue the
						            // comp and extrusion left by the curve before it.
						            stratumCurvesConnected = AreCurvesConnected(previousCompositeCurve, item);

						            if (!stratumCurvesConnected)
						            {
							            // comp is passed back in so a CUTOUT curve can return the
							            // component it follows. A null return leaves comp null,
							            // and the curve then adds no geometry.
							            comp = AddObjectFromCompositeCurve(udtObj, item, layer, ref clearBoardGeometry, comp, st, ref centreX, ref centreY);
						            }

		                            
						            if (comp != null)
						            {
                                        extrusionIsBoard = comp.Type == clsBaseComponent.ComponentType.BOARD;

							            // With the PADS-only top/bottom option, a board curve on a
							            // layer above 1 adds no geometry; instead, the board's
							            // existing extrusions are stretched up to this layer.
							            // Because continue skips the assignment at the end of the
							            // loop, previousCompositeCurve stays on the earlier curve.
							            if (extrusionIsBoard && cwOPTDEF.clsOptions.Instance.PADSOnlyTopAndBottomLayers && layer.number > 1)
							            {
								            //Make the layer set to single side ie. one layer
								            foreach (clsExtrusion extr in comp.Shape.Extrusions)
								            {
									            extr.zMaxLayer = layer.number;
								            }

								            continue;
							            }

                                        //New extrusion when required
							            if (!stratumCurvesConnected)
							            {
								            // A new extrusion starts only for an unconnected
								            // curve; connected curves pass the same extrusion to
								            // ShapeFromCompositeCurve.
								            extrusion = comp.Shape.AddExtrusion();
								            iNoOfExtrusions += 1;

								            // The count covers every new extrusion in this
								            // stratum, whatever its component. For example, a pad
								            // followed by the board outline in one stratum already
								            // makes the board extrusion the second one.
								            if (iNoOfExtrusions > 1)
								            {
									            jobIsSinglePCB = false;
								            }
							            }

							            ShapeFromCompositeCurve(item, extrusion, st.ShapeElementObj.ShapeDescriptionTransformation);

							            // The Z limits are given as layer references rather than
							            // coordinates, and both point at this layer. They are set
							            // again for each connected curve of a chain.
							            extrusion.zMaxDef = clsExtrusion.enmZdefinition.ZDEF_LayerNo;
							            extrusion.zMinDef = clsExtrusion.enmZdefinition.ZDEF_LayerBase;
							            extrusion.zMaxLayer = layer.number;
							            extrusion.zMinLayer = layer.number;
							            extrusion.Name = cwOPTDEF.clsOptions.Instance.GetCADFeatureName(ref lastType) + " " + layer.name;

							            // A board extrusion that is not the first new extrusion of
							            // its stratum, or any curve whose id contains CUTOUT,
							            // becomes a cutout. While the stratum has produced only
							            // one extrusion, a board extrusion stays solid.
							            if ((extrusionIsBoard && !jobIsSinglePCB) || item.ContainsId("CUTOUT", false)) //CUTOUT fro APO
							            {
								            //Also overlay PCBs on one side
								            extrusion.ExtrudeType = cwUDTDEF.clsExtrusion.enmExtrudeType.EXTRUDETYPE_CUTOUTS;
							            }

							            // The polyline thickness is converted from data set units
							            // to metric and used as the line width; curves without a
							            // polyline keep the extrusion's existing width.
							            if (item.polyLineObj != null)
							            {
								            extrusion.LineWidth = EDMDBase.ConvertUnits(item.polyLineObj.GetThickness(), mUnits, EDMDBase.UnitsEnum.Metric);
							            }

                                        //We need to check closed profile and also if it is the filled area. However this hides the first segment of the cut - so put it in for gradual curve
							            if (!extrusion.ClosedProfile && comp.Type == cwUDTDEF.clsBaseComponent.ComponentType.FILLEDAREA)
							            {
								            // Adds a straight closing segment from the last
								            // segment's end back to the first segment's start,
								            // which needs at least one segment already present.
								            // For example, segments (0,0)-(5,0) and (5,0)-(5,5)
								            // get a third segment from (5,5) to (0,0).
								            clsLineSegment ls = extrusion.AddLineSegment();
								            ls.x1 = extrusion.LineSegments[extrusion.nLineSegments - 1].x2;
								            ls.y1 = extrusion.LineSegments[extrusion.nLineSegments - 1].y2;
								            ls.x2 = extrusion.LineSegments[0].x1;
								            ls.y2 = extrusion.LineSegments[0].y1;
								            ls.segType = clsLineSegment.enumsegType.SEGTYPE_straightLine;
							            }

							            // Any surface designation other than the bottom-surface
							            // string counts as top, including an empty one.
							            comp.Shape.OnTop = ((st.StratumSurfaceDesignation != StringEnum.GetStringValue(EDMDStratum.EDMDStratumSurfaceDesignationEnum.BottomSurface)));

							            //Needs to be done at the end - as curve segments to rotate
							            if (comp.Shape.Rotation != 0)
							            {
								            // The rotation is negated for a bottom-side component
								            // without changing the value stored on the shape.
								            var extrusionRotation = comp.Shape.Rotation;
								            if (!comp.Shape.OnTop)
									            extrusionRotation = -extrusionRotation;

								            // The centre is recomputed from the extrusion itself,
								            // overwriting any values AddObjectFromCompositeCurve
								            // wrote into centreX and centreY, and the extrusion is
								            // turned about that centre.
								            extrusion.GetCentre(ref centreX, ref centreY);
								            extrusion.Rotate(extrusionRotation, centreX, centreY);
							            }
						            }

						            previousCompositeCurve = item;
					            }
  
					            previousCompositeCurve = null; //Nothing from the last one is connected
				            }
  
				            j += 1;

				            st.ShapeElementObj = GetShape(st, j);

				            if (st.ShapeElementObj != null)
				            {
					            selectedCurveSet2d = st.ShapeElementObj.GetDefiningShapeCurveSet(CurveSet2ds());
				            }
				            else
				            {
					            selectedCurveSet2d = null;
				            }
			            }
		            }
	            }
  
	            // boardHeight overrides the computed height only for a one-layer stack; a value of
	            // 0 leaves the height unchanged.
	            if (layerCount == 1 && boardHeight != 0)
		            udtObj.Layers[0].height = boardHeight;
            }
        }

        /// <summary>
        /// Builds the layer stack from the baseline XML instead of from the strata, then converts
        /// the curves of the one stratum whose id equals the board item's pdm:Shape text. A first
        /// scan of foundation:Item elements finds the board item and its stackup name. A second
        /// scan finds the stackup assembly and makes one layer per pdm:ItemInstance child from its
        /// user properties. The stratum loop then adds curve geometry through
        /// AddObjectFromCompositeCurve_New.
        /// </summary>
        public void ToUDTLayers_New(cwUDTDEF.clsUDTDEF udtObj, double boardHeight)
        {
            cwUDTDEF.clsLayer layer = null;
            cwUDTDEF.clsExtrusion extrusion = null;
            int iNoOfExtrusions = 0;
            double centreX = 0, centreY = 0;

            bool jobIsSinglePCB = true;
            bool clearBoardGeometry = true;

            EDMDCompositeCurve[] curves = null;
            EDMDCurveSet2d selectedCurveSet2d = null;
            EDMDCompositeCurve previousCompositeCurve = null;

            bool stratumCurvesConnected = false;
            int j = 0;
            int layerCount = 0;

            cwUDTDEF.clsBaseComponent.ComponentType lastType = cwUDTDEF.clsBaseComponent.ComponentType.SILKSCREENGRAPHIC;

            // Stays empty when no board item qualifies in the first scan.
            string stackupName = "";
            // find the baseline file and get the stackup name;
            XmlDocument xmlDoc = new XmlDocument();
            // A null resolver stops XmlDocument from fetching external resources, such as a DTD,
            // while loading.
            xmlDoc.XmlResolver = null;
            // A baseline read from an archive (.idz) has no file of its own: its entry's text is read.
            if (this.iBaselineFile != "")
                xmlDoc.Load(this.iBaselineFile);
            else
                xmlDoc.LoadXml(this.iBaselineXml);
            // Tag names are matched with their prefix exactly, so only elements written as
            // foundation:Item are returned.
            XmlNodeList foundationNodes = xmlDoc.GetElementsByTagName("foundation:Item");
            bool emptyBoardItem = false;
            bool itemTypeSingle = false;
            if (foundationNodes != null)
            {
                // First scan: find the board item. A match needs a single item type, plus either a
                // name containing pcb with a description containing board geometry, or an
                // identifier number containing pcb.
                foreach (XmlNode currentNode in foundationNodes)
                {
                    // empty board generation handling. A new empty design may not have pcb in the Item name, so the item identifier is checked as well
                    emptyBoardItem = false;
                    itemTypeSingle = false;
                    bool setBoardProperty = false;
                    bool identifierIsBoard = false;
                    bool itemIsBoard = false;
                    bool itemTypeFound = false;
                    bool foundationDescFound = false;
                    bool identifierFound = false;
                    // Children are read in document order, and the first failing test breaks out
                    // of the scan. Any test whose child comes after the failing one is therefore
                    // never made for this item.
                    for (int i = 0; i < currentNode.ChildNodes.Count; i++)
                    {
                        // first check item name/itemtype/itemdescription
                        // second check item identifier
                        if (itemIsBoard && itemTypeFound && foundationDescFound && identifierFound)
                        {
                            break;
                        }
                        string nodeName = currentNode.ChildNodes[i].Name;
                        string nodeValue = currentNode.ChildNodes[i].InnerText;
                        // Names and values are lower-cased, so matching ignores case; for example,
                        // a name Main_PCB contains pcb.
                        nodeName = nodeName.ToLower();
                        nodeValue = nodeValue.ToLower();
                        if (!itemIsBoard && nodeName.Contains("foundation:name"))
                        {
                            itemIsBoard = true;
                            // A name without pcb ends the scan of this item, and emptyBoardItem
                            // stays false.
                            if (nodeValue.Contains("pcb") == false)
                            {
                                break;
                            }
                            emptyBoardItem = true;
                        }
                        else if (!itemTypeFound && nodeName.Contains("pdm:itemtype"))
                        {
                            itemTypeFound = true;
                            if (!nodeValue.Contains("single"))
                                break;
                            itemTypeSingle = true;
                        }
                        else if (!foundationDescFound && nodeName.Contains("foundation:description"))
                        {
                            foundationDescFound = true;
                            if (nodeValue.Contains("board geometry") == false)
                            {
                                break;
                            }
                            setBoardProperty = true;
                        }
                        else if (!identifierFound && nodeName.Contains("pdm:identifier"))
                        {
                            identifierFound = true;
                            // Only the first foundation:Number child inside the identifier is
                            // checked.
                            for (int j2 = 0; j2 < currentNode.ChildNodes[i].ChildNodes.Count; j2++)
                            {
                                string nodeName2 = currentNode.ChildNodes[i].ChildNodes[j2].Name;
                                string nodeValue2 = currentNode.ChildNodes[i].ChildNodes[j2].InnerText;
                                string nodeName3 = nodeName2.ToLower();
                                nodeValue2 = nodeValue2.ToLower();
                                if (nodeName3.Contains("foundation:number"))
                                {
                                    if (!nodeValue2.Contains("pcb"))
                                    {
                                        break;
                                    }
                                    identifierIsBoard = true;
                                    break;
                                }
                            }
                        }
                    }
                    // The first item that qualifies supplies the stackup name and ends the scan.
                    // The name is the text of its first child named exactly pdm:Shape, with case
                    // respected.
                    if ((emptyBoardItem && itemTypeSingle && setBoardProperty) || (itemTypeSingle && identifierIsBoard))
                    {
                        for (int i = 0; i < currentNode.ChildNodes.Count; i++)
                        {
                            if (currentNode.ChildNodes[i].Name == "pdm:Shape")
                            {
                                stackupName = currentNode.ChildNodes[i].InnerText;
                                break;
                            }
                        }
                        break;
                    }
                }

                // Layers are cleared even when the second scan finds no stackup, which leaves no
                // layers.
                udtObj.Layers = null;
                udtObj.nLayers = 0;

                // Second scan: find the stackup assembly. It needs an assembly item type and a
                // description containing activepassivepcb, passivepcb, activepcb or
                // masterboardoutline. It also needs either a name containing pcb or stackup, or an
                // identifier number containing pcb.
                foreach (XmlNode currentNode in foundationNodes)
                {
                    // check for stackup or bopcb -- stackup has bopcb inside
                    bool stackupItem = false;
                    bool itemTypeAssembly = false;
                    bool setStratumProperties = false;
                    bool setLayerProperties = false;
                    bool itemIsLayer = false;
                    bool itemTypeFound = false;
                    bool foundationDescFound = false;
                    bool identifierFound = false;
                    for (int i = 0; i < currentNode.ChildNodes.Count; i++)
                    {
                        // first check item name/itemtype
                        // second check item identifier
                        if (itemIsLayer && itemTypeFound && foundationDescFound)
                        {
                            break;
                        }
                        string nodeName = currentNode.ChildNodes[i].Name;
                        string nodeValue = currentNode.ChildNodes[i].InnerText;
                        nodeName = nodeName.ToLower();
                        nodeValue = nodeValue.ToLower();
                        if (!itemIsLayer && nodeName.Contains("foundation:name"))
                        {
                            itemIsLayer = true;
                            if (!nodeValue.Contains("pcb") && !nodeValue.Contains("stackup"))
                            {
                                break;
                            }
                            stackupItem = true;
                        }
                        else if (!itemTypeFound && nodeName.Contains("pdm:itemtype"))
                        {
                            itemTypeFound = true;
                            if (!nodeValue.Contains("assembly"))
                                break;
                            itemTypeAssembly = true;
                        }
                        else if (!foundationDescFound && nodeName.Contains("foundation:description"))
                        {
                            foundationDescFound = true;
                            // criteria compared with design tree
                            if (nodeValue.Contains("activepassivepcb") == false && nodeValue.Contains("passivepcb") == false
                                && nodeValue.Contains("activepcb") == false && nodeValue.Contains("masterboardoutline") == false)
                            {
                                break;
                            }
                            setStratumProperties = true;
                        }
                        else if (!identifierFound && nodeName.Contains("pdm:identifier"))
                        {
                            identifierFound = true;
                            for (int j2 = 0; j2 < currentNode.ChildNodes[i].ChildNodes.Count; j2++)
                            {
                                string nodeName2 = currentNode.ChildNodes[i].ChildNodes[j2].Name;
                                string nodeValue2 = currentNode.ChildNodes[i].ChildNodes[j2].InnerText;
                                string nodeName3 = nodeName2.ToLower();
                                nodeValue2 = nodeValue2.ToLower();
                                if (nodeName3.Contains("foundation:number"))
                                {
                                    if (!nodeValue2.Contains("pcb"))
                                    {
                                        break;
                                    }
                                    setLayerProperties = true;
                                    break;
                                }
                            }
                        }
                    }
                    if ((stackupItem && itemTypeAssembly && setStratumProperties) || (itemTypeAssembly && setStratumProperties && setLayerProperties))
                    {
                        // n counts the layers created. Each layer is numbered with n before the
                        // increment (0, 1, 2 and so on) and named with the one-based value.
                        int n = 0;
                        foreach (XmlNode node111 in currentNode.ChildNodes)
                        {
                            // Each pdm:ItemInstance child becomes the next layer in document
                            // order, so the layer order follows the XML, not the bounds.
                            if (node111.Name.ToLower().Contains("pdm:iteminstance"))
                            {
                                double uBound, lBound;
                                string type = "";
                                bool upperBoundRead = false;

                                uBound = lBound = 0;

                                foreach (XmlNode node2 in node111.ChildNodes)
                                {
                                    if (node2.Name.ToLower().Contains("foundation:userproperty"))
                                    {
                                        // A user property holds its name in the second child of
                                        // its first child, and its value in its own second child.
                                        string propertyName = node2.ChildNodes[0].ChildNodes[1].InnerText;
                                        propertyName = propertyName.ToLower();
                                        if (propertyName.Contains("upperbound"))
                                        {
                                            // TryParse leaves the bound at 0 when the text is not
                                            // a number.
                                            double.TryParse(node2.ChildNodes[1].InnerText, out uBound);
                                            upperBoundRead = true;
                                        }
                                        else if (propertyName.Contains("lowerbound"))
                                        {
                                            double.TryParse(node2.ChildNodes[1].InnerText, out lBound);
                                        }
                                        else if (propertyName.Contains("layertype"))
                                        {
                                            // The type text keeps its original case, and the test
                                            // below compares it exactly.
                                            type = node2.ChildNodes[1].InnerText;
                                        }
                                        else if (propertyName.Contains("thickness"))
                                        {
                                            // Thickness is stored into uBound when no upper bound
                                            // has been read, so a layer given only a thickness
                                            // gets a height equal to that thickness above a lower
                                            // bound of 0. An upper bound read earlier is kept.
                                            if (!upperBoundRead)
                                                double.TryParse(node2.ChildNodes[1].InnerText, out uBound);
                                        }

                                    }


                                }

                                cwUDTDEF.clsLayer newLayer;
                                // Only the exact text Dielectric gives a dielectric layer; any
                                // other or missing type gives a routing layer.
                                if (type == "Dielectric")
                                {
                                    newLayer = new cwUDTDEF.clsLayer { type = cwUDTDEF.clsLayer.layerType.LAYERTYPE_DIELECTRIC };
                                }
                                else
                                {
                                    newLayer = new cwUDTDEF.clsLayer { type = cwUDTDEF.clsLayer.layerType.LAYERTYPE_ROUTING };
                                }
                                // The height is converted to metric, while lowerBound and
                                // upperBound below are stored unconverted. For example, bounds 1.2
                                // and 1.6 give a height of 0.4 in data set units before
                                // conversion.
                                newLayer.height = EDMDBase.ConvertUnits(uBound - lBound, mUnits, EDMDBase.UnitsEnum.Metric);
                                newLayer.number = n;

                                // The name is the text returned by langStr(1501) followed by the
                                // one-based number, so the layer numbered 0 carries 1 in its name.
                                newLayer.name = cwLanguage.clsLanguage.langStr(1501) + " " + ++n;

                                udtObj.AddLayer();
                                // n has already been incremented, so n - 1 is this layer's
                                // zero-based index.
                                udtObj.Layers[n - 1] = newLayer;
                                udtObj.Layers[n - 1].lowerBound = lBound;
                                udtObj.Layers[n - 1].upperBound = uBound;
                                // nLayers is kept equal to the count of layers added from this
                                // stackup.
                                udtObj.nLayers = n;
                            }
                        }
                        // Only the first qualifying stackup item is used.
                        break;
                    }
                }
            }
            // Only the stratum whose id equals the stackup name found above is converted; all
            // other strata are skipped.
            foreach (EDMDStratum st in Stratums())
            {
                if (st.id != stackupName)
                {
                    continue;
                }
                jobIsSinglePCB = true;
                iNoOfExtrusions = 0;
                j = 0;
                st.StratumTechnologyObj = GetStratumTech(st.StratumTechnology);
                st.ShapeElementObj = GetShape(st, 0);
                cwUDTDEF.clsBaseComponent comp = null;

                if (st.ShapeElementObj != null)
                {
                    selectedCurveSet2d = st.ShapeElementObj.GetDefiningShapeCurveSet(CurveSet2ds());

                    while (selectedCurveSet2d != null)
                    {
                        curves = GetCompositeCurves(selectedCurveSet2d);

                        if (curves == null) //Curves don't exist - this can be for dielectric as it use a shape definition
                        {
                            //As a circle isn't defined it will be empty layer, thus set last extrusion to have the correct zMaxLayer
                            if ((layer == null || layer.type == clsLayer.layerType.LAYERTYPE_DIELECTRIC) && udtObj.Boards[0] != null && udtObj.Boards[0].Shape.nExtrusions > 0)
                            {
                                if (layer != null)
                                {
                                    udtObj.Boards[0].Shape.Extrusions[0].zMaxLayer = layer.number;
                                }
                                else
                                {
                                    udtObj.Boards[0].Shape.Extrusions[0].zMaxLayer = 0;
                                }
                            }
                        }
                        else
                        {
                            foreach (EDMDCompositeCurve item in curves)
                            {
                                item.GetCurveObject(PolyLines(), Arc, CircleCentres());
                                
                                stratumCurvesConnected = AreCurvesConnected_New(previousCompositeCurve, item);
                                
                                if (!stratumCurvesConnected)
                                {
                                    bool doublePolyLineCheck = false;
                                    // doublePolyLineCheck is true only for a curve set whose upper
                                    // bound exceeds its lower bound, that is, one with positive
                                    // thickness.
                                    if (selectedCurveSet2d.GetUpperBound() - selectedCurveSet2d.GetLowerBound() > 0)
                                    {
                                        doublePolyLineCheck = true;
                                    }
                                    comp = AddObjectFromCompositeCurve_New(udtObj, item, layer, ref clearBoardGeometry, comp, st, ref centreX, ref centreY, doublePolyLineCheck);
                                }

                                if (comp != null)
                                {
                                    bool extrusionIsBoard = comp.Type == clsBaseComponent.ComponentType.BOARD;

                                    //New extrusion when required
                                    if (!stratumCurvesConnected)
                                    {
                                        extrusion = comp.Shape.AddExtrusion();
                                        iNoOfExtrusions += 1;

                                        if (iNoOfExtrusions > 1)
                                        {
                                            jobIsSinglePCB = false;
                                        }
                                    }

                                    ShapeFromCompositeCurve(item, extrusion, st.ShapeElementObj.ShapeDescriptionTransformation);

                                    extrusion.zMaxDef = clsExtrusion.enmZdefinition.ZDEF_LayerNo;
                                    extrusion.zMinDef = clsExtrusion.enmZdefinition.ZDEF_LayerBase;
                                    // Without a layer, the extrusion is placed on layer 0 and
                                    // given the fixed name Board_Outline.
                                    if (layer != null)
                                    {
                                        extrusion.zMaxLayer = layer.number;
                                        extrusion.zMinLayer = layer.number;
                                        extrusion.Name = cwOPTDEF.clsOptions.Instance.GetCADFeatureName(ref lastType) + " " + layer.name;
                                    }
                                    else
                                    {
                                        
                                        extrusion.zMaxLayer = 0;
                                        extrusion.zMinLayer = 0;
                                        extrusion.Name = "Board_Outline";
                                    }

                                    // && binds before ||, so this is a cutout when a board
                                    // extrusion is not the stratum's first new extrusion, or when
                                    // the curve id contains CUTOUT.
                                    if (extrusionIsBoard && !jobIsSinglePCB || item.ContainsId("CUTOUT", false)) //CUTOUT fro APO
                                    {
                                        extrusion.ExtrudeType = cwUDTDEF.clsExtrusion.enmExtrudeType.EXTRUDETYPE_CUTOUTS;
                                    }

                                    if (item.polyLineObj != null)
                                    {
                                        // the line width is not available here, so the height of the curve set is used
                                        extrusion.LineWidth = selectedCurveSet2d.GetUpperBound() - selectedCurveSet2d.GetLowerBound();
                                    }

                                    //We need to check closed profile and also if it is the filled area. However this hides the first segment of the cut - so put it in for gradual curve
                                    if (!extrusion.ClosedProfile && comp.Type == cwUDTDEF.clsBaseComponent.ComponentType.FILLEDAREA)
                                    {
                                        clsLineSegment ls = extrusion.AddLineSegment();
                                        ls.x1 = extrusion.LineSegments[extrusion.nLineSegments - 1].x2;
                                        ls.y1 = extrusion.LineSegments[extrusion.nLineSegments - 1].y2;
                                        ls.x2 = extrusion.LineSegments[0].x1;
                                        ls.y2 = extrusion.LineSegments[0].y1;
                                        ls.segType = clsLineSegment.enumsegType.SEGTYPE_straightLine;
                                    }

                                    // The same top/bottom rule and rotation step as in
                                    // ToUDTLayers: any surface designation other than bottom
                                    // counts as top, and a bottom rotation is negated.
                                    comp.Shape.OnTop = ((st.StratumSurfaceDesignation != StringEnum.GetStringValue(EDMDStratum.EDMDStratumSurfaceDesignationEnum.BottomSurface)));

                                    //Needs to be done at the end - as curve segments to rotate
                                    if (comp.Shape.Rotation != 0)
                                    {
                                        var extrusionRotation = comp.Shape.Rotation;
                                        if (!comp.Shape.OnTop)
                                            extrusionRotation = -extrusionRotation;

                                        extrusion.GetCentre(ref centreX, ref centreY);
                                        extrusion.Rotate(extrusionRotation, centreX, centreY);
                                    }
                                }

                                previousCompositeCurve = item;
                            }

                            previousCompositeCurve = null; //Nothing from the last one is connected
                        }

                        // Move to the next shape of the stratum; the loop ends when none is left.
                        j += 1;
                        st.ShapeElementObj = GetShape(st, j);

                        if (st.ShapeElementObj != null)
                        {
                            selectedCurveSet2d = st.ShapeElementObj.GetDefiningShapeCurveSet(CurveSet2ds());
                        }
                        else
                        {
                            selectedCurveSet2d = null;
                        }
                    }
                }
            }

            if (layerCount == 1 && boardHeight != 0)
                udtObj.Layers[0].height = boardHeight;
        }

        /// <summary>
        /// Normalises the layer stack by bounds and spreads the board outline across it, in four
        /// steps. It drops any layer whose bounds enclose a later layer's, sorts by lowerBound, and
        /// inserts a filler layer into each gap of 0.001 or more between neighbours. It then pins
        /// the board extrusions to the first dielectric and copies them onto every other
        /// dielectric. Boards[0] must have a non-null extrusion array.
        /// </summary>
        public void ArrangeUDTLayers(cwUDTDEF.clsUDTDEF objECAD)
        {
            // An empty layer array is returned unchanged; index 0 is read below, so at least one
            // layer is needed past this point.
            if (objECAD.Layers.Length < 1)
                return;

            List<cwUDTDEF.clsLayer> finalList = new List<cwUDTDEF.clsLayer>();
            for (int i = 0; i < objECAD.Layers.Length; i++)
            {
                bool isPresent = false;
                // Layer i is dropped when it encloses or equals any later layer. For example, with
                // [0, 1.6] followed by [0, 0.035], the first is dropped and the second kept; of
                // two layers with equal bounds, only the later one survives.
                for (int j = i + 1; j < objECAD.Layers.Length; j++)
                {
                    if (objECAD.Layers[i].lowerBound <= objECAD.Layers[j].lowerBound && objECAD.Layers[i].upperBound >= objECAD.Layers[j].upperBound)
                    {
                        isPresent = true;
                        break;
                    }
                }
                if (isPresent == false)
                {
                    finalList.Add(objECAD.Layers[i]);
                }
            }
            objECAD.Layers = finalList.ToArray();

            //sorting base on lower bounds
            for (int i = 0; i < objECAD.Layers.Length; i++)
            {
                for (int j = i + 1; j < objECAD.Layers.Length; j++)
                {
                    // Exchange sort: after pass i, position i holds the smallest lowerBound of the
                    // remaining layers. Layers with equal lower bounds may change order.
                    if (objECAD.Layers[i].lowerBound > objECAD.Layers[j].lowerBound)
                    {
                        cwUDTDEF.clsLayer temp = objECAD.Layers[i];
                        objECAD.Layers[i] = objECAD.Layers[j];
                        objECAD.Layers[j] = temp;
                    }
                }
            }
            // Gaps are measured on the raw bounds, in data set units, before any conversion.
            double tolerance = 0.001;
            // Adding dielectric in-between if apllicable
            List<cwUDTDEF.clsLayer> tempList = new List<cwUDTDEF.clsLayer>();
            // The lowest layer is carried over as the same object and keeps its fields; only its
            // name is rewritten in the final loop.
            tempList.Add(objECAD.Layers[0]);
            for (int i = 1; i < objECAD.Layers.Length; i++)
            {
                bool addDiel = true;
                // Neighbours whose bounds meet within the tolerance need no filler; a larger
                // difference in either direction adds one.
                if (Math.Abs(objECAD.Layers[i - 1].upperBound - objECAD.Layers[i].lowerBound) < tolerance)
                {
                    addDiel = false;
                }
                if (addDiel)
                {
                    cwUDTDEF.clsLayer diel = new cwUDTDEF.clsLayer();
                    // The filler takes the type opposite to the layer below it, and the current
                    // layer is forced to the type of the layer below, so the types alternate. For
                    // example, a dielectric [0, 1] followed by a layer [1.2, 1.5] gives a routing
                    // filler [1, 1.2] and turns the second layer dielectric.
                    if (objECAD.Layers[i - 1].type == clsLayer.layerType.LAYERTYPE_DIELECTRIC)
                    {
                        diel.type = clsLayer.layerType.LAYERTYPE_ROUTING;
                        objECAD.Layers[i].type = clsLayer.layerType.LAYERTYPE_DIELECTRIC;

                    }
                    else
                    {
                        diel.type = clsLayer.layerType.LAYERTYPE_DIELECTRIC;
                        objECAD.Layers[i].type = clsLayer.layerType.LAYERTYPE_ROUTING;
                    }
                    diel.lowerBound = objECAD.Layers[i - 1].upperBound;
                    diel.upperBound = objECAD.Layers[i].lowerBound;
                    // The filler's height is the gap converted from data set units to metric.
                    diel.height = EDMDBase.ConvertUnits(diel.upperBound - diel.lowerBound, mUnits, EDMDBase.UnitsEnum.Metric);
                    // number is the filler's zero-based index in the new list.
                    diel.number = tempList.Count;
                    diel.name = "Layer " + (tempList.Count).ToString();
                    tempList.Add(diel);
                }
                // The current layer is rebuilt as a new object rather than reused, and its height
                // is copied from the original layer. Any other fields of the original layer, such as pads and
                // traces it holds, are not carried into the new layer.
                cwUDTDEF.clsLayer tempLayer = new cwUDTDEF.clsLayer();
                tempLayer.type = objECAD.Layers[i].type;
                tempLayer.upperBound = objECAD.Layers[i].upperBound;
                tempLayer.lowerBound = objECAD.Layers[i].lowerBound;
                tempLayer.height = objECAD.Layers[i].height;
                tempLayer.name = "Layer " + (tempList.Count).ToString();
                tempLayer.number = tempList.Count;
                tempList.Add(tempLayer);
            }
            // Names are rewritten one-based after all insertions, so the zero-based names given
            // above do not remain, while the numbers set above stay zero-based.
            for (int i = 0; i < tempList.Count; i++)
            {
                tempList[i].name = "Layer " + (i + 1).ToString();
            }
            // The rebuilt list replaces the layer array, and nLayers is set to its count. Every
            // layer except the lowest is a new object.
            objECAD.Layers = tempList.ToArray();
            objECAD.nLayers = tempList.Count;
            // Every existing board extrusion is pinned to the first dielectric layer (layer 0 if
            // there is none) and to that layer's bounds. Its
            // earlier zMaxLayer and zMinLayer values are discarded.
            int numExtr = objECAD.Boards[0].Shape.Extrusions.Length;
            int outlineLayer = Math.Max(0, Array.FindIndex(objECAD.Layers, lyr => lyr.type == clsLayer.layerType.LAYERTYPE_DIELECTRIC));
            for (int i = 0; i < numExtr; i++)
            {
                objECAD.Boards[0].Shape.Extrusions[i].zMaxDef = clsExtrusion.enmZdefinition.ZDEF_LayerNo;
                objECAD.Boards[0].Shape.Extrusions[i].zMinDef = clsExtrusion.enmZdefinition.ZDEF_LayerBase;
                objECAD.Boards[0].Shape.Extrusions[i].zMaxLayer = outlineLayer;
                objECAD.Boards[0].Shape.Extrusions[i].zMinLayer = outlineLayer;
                // zMin and zMax take that layer's raw bounds, alongside the layer references.
                objECAD.Boards[0].Shape.Extrusions[i].zMin = objECAD.Layers[outlineLayer].lowerBound;
                objECAD.Boards[0].Shape.Extrusions[i].zMax = objECAD.Layers[outlineLayer].upperBound;
                // The name ends in the one-based layer number; for example, layer index 1 gives
                // Board_Outline_2.
                objECAD.Boards[0].Shape.Extrusions[i].Name = "Board_Outline_" + (outlineLayer + 1).ToString();
            }
            bool firstLayer = true;

            for (int i = 0; i < objECAD.Layers.Length; i++)
            {
                if (objECAD.Layers[i].type == clsLayer.layerType.LAYERTYPE_DIELECTRIC)
                {
                    // The first dielectric is skipped because the extrusions already placed on
                    // it stand for it.
                    if (firstLayer)
                    {
                        firstLayer = false;
                        continue;
                    }
                    // numExtr was taken before any copies were added, so only the original board
                    // extrusions are copied, once per further dielectric. With 2 extrusions and 3
                    // dielectrics, the board ends with 6.
                    for (int j = 0; j < numExtr; j++)
                    {

                        // The copy is written at the array's old length, the slot that
                        // AddExtrusion has just added at the end.
                        int numOldExtr = objECAD.Boards[0].Shape.Extrusions.Length;
                        cwUDTDEF.clsExtrusion tempMember = objECAD.Boards[0].Shape.Extrusions[j];
                        objECAD.Boards[0].Shape.AddExtrusion();
                        // Each copy is made with Copy and then given its own layer index, bounds
                        // and name, so the source extrusion keeps its settings.
                        objECAD.Boards[0].Shape.Extrusions[numOldExtr] = tempMember.Copy();
                        objECAD.Boards[0].Shape.Extrusions[numOldExtr].zMaxLayer = i;
                        objECAD.Boards[0].Shape.Extrusions[numOldExtr].zMinLayer = i;
                        objECAD.Boards[0].Shape.Extrusions[numOldExtr].zMin = objECAD.Layers[i].lowerBound;
                        objECAD.Boards[0].Shape.Extrusions[numOldExtr].zMax = objECAD.Layers[i].upperBound;
                        objECAD.Boards[0].Shape.Extrusions[numOldExtr].zMaxDef = clsExtrusion.enmZdefinition.ZDEF_LayerNo;
                        objECAD.Boards[0].Shape.Extrusions[numOldExtr].zMinDef = clsExtrusion.enmZdefinition.ZDEF_LayerBase;
                        objECAD.Boards[0].Shape.Extrusions[numOldExtr].Name = "Board_Outline_" + (i + 1).ToString();
                    }
                }
            }
        }

        /// <summary>
        /// Looks for an existing pad or filled area on Boards[0] whose first extrusion's first
        /// segment starts at points[0] after unit conversion. Returns null for null points, for any
        /// other component type, for an empty list or when nothing matches. A non-empty objName
        /// must also equal the component's Name.
        /// </summary>
        private cwUDTDEF.clsBaseComponent GetObjectFromPoints(cwUDTDEF.clsBaseComponent.ComponentType compType, cwUDTDEF.clsUDTDEF udtObj, EDMDCartesianPoint[] points, string objName)
        {
            clsBaseComponent[] comps = null;
            if (points == null)
                return null;

            switch (compType)
            {
                case cwUDTDEF.clsBaseComponent.ComponentType.PAD:
                    comps = udtObj.Boards[0].Pads;
                    break;
                case cwUDTDEF.clsBaseComponent.ComponentType.FILLEDAREA:
                    comps = udtObj.Boards[0].FilledAreas;
                    break;
            }

            if (comps != null)
            {
                foreach (clsBaseComponent comp in comps)
                {
                    if (string.IsNullOrEmpty(objName) || objName == comp.Name)
                    {
                        // The comparison is exact on doubles and reads each candidate's first
                        // extrusion and first segment. The point values are parsed from their text
                        // for each candidate.
                        if (comp.Shape.Extrusions[0].LineSegments[0].x1 == EDMDBase.ConvertUnits(double.Parse(points[0].X.Value), mUnits, EDMDBase.UnitsEnum.Metric) && comp.Shape.Extrusions[0].LineSegments[0].y1 == EDMDBase.ConvertUnits(double.Parse(points[0].Y.Value), mUnits, EDMDBase.UnitsEnum.Metric))
                            return comp;
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Chooses or creates the component a curve belongs to, registers it on layer and returns
        /// it, so the caller can add an extrusion to it. The rules are tried in order. A dielectric
        /// layer gives the board, and a CUTOUT id gives prevObj back. A PAD id or a pads stratum
        /// gives a pad. A TRACE id, or a trace stratum with positive thickness, gives a trace. A
        /// FILLEDAREA id, or a curve without positive thickness, gives a filled area. Anything else
        /// gives null.
        /// </summary>
        public cwUDTDEF.clsBaseComponent AddObjectFromCompositeCurve(cwUDTDEF.clsUDTDEF udtObj, EDMDCompositeCurve curve, cwUDTDEF.clsLayer layer, ref bool clearBoardGeometry, cwUDTDEF.clsBaseComponent prevObj, EDMDStratum stratum, ref double centreX, ref double centreY)
        {
            string compId = "";
            string compName = "";
            // Stays true when the curve has none of the three curve objects; otherwise it is true
            // only for a positive thickness.
            bool isMetaDcs = true;

            // metamorphic toplevel curve wont have thickness. causing design fails to load in PADS
            // adding check here to remove empty curves
            if (curve.polyLineObj != null)
            {
                isMetaDcs = curve.polyLineObj.GetThickness() > 0;
            }
            else if (curve.angleObj != null)
            {
                isMetaDcs = curve.angleObj.GetThickness() > 0;
            }
            else if (curve.circleCentreObj != null)
            {
                isMetaDcs = curve.circleCentreObj.GetThickness() > 0;
            }

            // The component id is the first curve reference, and it stays empty when Curve is
            // null.
            if (curve.Curve != null)
                compId = curve.Curve[0];

            if (layer.type == clsLayer.layerType.LAYERTYPE_DIELECTRIC)
            {
                //We need to clear the board geometry for the first layer
                if (clearBoardGeometry)
                {
                    // Clearing happens once per conversion run, because the caller's flag is set
                    // to false through the ref parameter.
                    udtObj.Boards[0].Shape.Extrusions = null;
                    udtObj.Boards[0].Shape.nExtrusions = 0;

                    clearBoardGeometry = false;
                }

                return udtObj.Boards[0];
            }
            else
            {
                // The id tests use an upper-cased copy, so lower-case ids match too. CUTOUT is
                // matched anywhere in the id, while PAD, TRACE and FILLEDAREA are matched only at
                // its start.
                if (compId.ToUpper().Contains("CUTOUT"))
                {
                    return prevObj;
                }
                else if (compId.ToUpper().StartsWith("PAD") || stratum.IsPadsLayer())
                {
                    cwUDTDEF.clsPad newPad = null;
                    EDMDCartesianPoint[] centrePoints = GetPointsFromCurve(curve, out compName);
                    // An existing pad that starts at the same first point, with the same name when
                    // one is known, is reused instead of adding a duplicate.
                    newPad = (cwUDTDEF.clsPad)GetObjectFromPoints(cwUDTDEF.clsBaseComponent.ComponentType.PAD, udtObj, centrePoints, compName);

                    if (newPad == null)
                    {
                        newPad = udtObj.Boards[0].AddPad();
                    }

                    // The shape description takes precedence as the name; compId is used only when
                    // that leaves the name empty.
                    if (stratum.ShapeElementObj != null)
                        newPad.Name = stratum.ShapeElementObj.Description;

                    if (string.IsNullOrEmpty(newPad.Name))
                        newPad.Name = compId;

                    if (newPad.Name != "" && newPad.Name.Contains("PIN_NUMBER"))
                    {
                        // The pin id is the text 11 characters past the start of PIN_NUMBER with
                        // quotes removed. The item instance name is the part before its last dot;
                        // with no dot, no item instance is looked up.
                        newPad.AssPinID = newPad.Name.Substring(newPad.Name.IndexOf("PIN_NUMBER") + 11).Replace("\"", "");
                        // For example, a name containing PIN_NUMBER="U5.12" gives the pin id U5.12
                        // and looks up the item instance U5.
                        EDMDItemInstance item = newPad.AssPinID.LastIndexOf(".") < 0 ? null : GetItemInstanceByName(newPad.AssPinID.Substring(0, newPad.AssPinID.LastIndexOf(".")), Items());

                        if (item != null)
                        {
                            // The pad takes the instance's rotation in degrees, and the instance
                            // position is written back to the caller through centreX and centreY
                            // in metric.
                            newPad.Shape.Rotation = item.GetRotation(EDMDBase.AngularUnitsEnum.Degs);
                            centreX = item.GetX(mUnits, EDMDBase.UnitsEnum.Metric);
                            centreY = item.GetY(mUnits, EDMDBase.UnitsEnum.Metric);
                        }
                    }

                    layer.AddExistingPad(newPad);
                    // Any layer other than number 0 marks the pad as top side; traces and filled
                    // areas use the same rule.
                    newPad.OnTop = (layer.number != 0);

                    return newPad;
                }
                else if (compId.ToUpper().StartsWith("TRACE") || (stratum.IsTraceLayer() && isMetaDcs))
                {
                    cwUDTDEF.clsTrace newTrace = null;

                    // Unlike pads, which may be reused, a trace is always added new.
                    newTrace = udtObj.Boards[0].AddTrace();

                    if (stratum.ShapeElementObj != null)
                        newTrace.Name = stratum.ShapeElementObj.Description;

                    if (string.IsNullOrEmpty(newTrace.Name))
                        newTrace.Name = compId;

                    newTrace.OnTop = (layer.number != 0);

                    layer.AddExistingTrace(newTrace);
                    return newTrace;
                }
                else if (compId.ToUpper().StartsWith("FILLEDAREA") || !isMetaDcs)
                {
                    //Create a new filled area
                    cwUDTDEF.clsFilledArea newFilled = null;
                    // Reached by a FILLEDAREA id or by any curve without positive thickness,
                    // including one on a trace stratum. The filled area is always new and is named
                    // after compId, which may be empty.
                    newFilled = udtObj.Boards[0].AddFilledArea();
                    
                    newFilled.Name = compId;
                    newFilled.OnTop = (layer.number != 0);

                    layer.AddExistingFilledArea(newFilled);
                    return newFilled;
                }

                // A curve matching none of the kinds returns null, and the caller then adds no
                // extrusion for it.
                return null;
            }
        }
    }
}
