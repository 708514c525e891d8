/*
 * Builds one ListView row per design item, grouped into one tab per kind, and reports row
 * selection and double-clicks back as tree selections. A load stores either a single revision with
 * a node code or the whole revisions object. Reload then empties every list and, for each stored
 * selection, goes through AddItems, which picks a per-kind adder; each adder ends in Add, which
 * tags the row with its clsSelectedItem and records the first tab that got a row. Afterwards the
 * tab control is rebuilt from only the lists that hold rows. RefreshCurrentView repeats the stored
 * load.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using cwUDTDEF;

namespace cwPropertiesCtl
{
    /// <summary>
    /// Handlers get the row's own clsSelectedItem, so changing its fields changes the row's Tag;
    /// assigning a new object to the parameter only changes the local in OnItemSelected.
    /// </summary>
    public delegate void SelectComponentEventHandler(ref clsSelectedItem objSelectedItem);
    /// <summary>
    /// ObjectType is the node code; ComponentNo counts from 1, and InstanceNo is 0 for every row
    /// that is not a component instance.
    /// </summary>
    public delegate void DoubleClickComponentEventHandler(string ObjectType, int ComponentNo, int InstanceNo);

    /// <summary>
    /// Lists several items of a design at once, one tab per kind (holes, components, outlines, notes,
    /// pads, filled areas, vias, traces, layers, board outlines); only the tabs that hold items are
    /// shown. Each row carries the tree selection of its item (numbers counted from 1).
    /// </summary>
    public partial class ctlGroup : UserControl
    {
        /// <summary>Raised when a row is selected, with the tree selection of its item.</summary>
        public event SelectComponentEventHandler SelectComponent;
        /// <summary>Raised when a row is double-clicked, with the node kind and numbers of its item.</summary>
        public event DoubleClickComponentEventHandler DoubleClickComponent;

        // Image keys "0".."31" as InitializeComponent loads them.
        private const int imgNonPlatedHole = 0, imgPlatedHole = 1, imgComponentFiltered = 8, imgText = 9, imgKeepout = 10,
            imgPad = 11, imgFilledArea = 12, imgInstance = 13, imgVia = 14, imgTrace = 15, imgLayer = 16,
            imgMechanical = 17, imgConductiveLayer = 18, imgNonPlatedFiltered = 19, imgPlatedFiltered = 20,
            imgTextFiltered = 21, imgKeepoutFiltered = 22, imgPadFiltered = 23, imgFilledAreaFiltered = 24,
            imgViaFiltered = 26, imgTraceFiltered = 27, imgMechanicalFiltered = 28, imgLayerHidden = 29,
            imgOutline = 30, imgOutlineFiltered = 31;

        /// <summary>
        /// Holds every tab page in a fixed order, which is also the order tabs reappear in. Pages
        /// without rows are removed from the tab control, so this array is what still references
        /// them and lets Dispose free them.
        /// </summary>
        private readonly TabPage[] arrPages;

        // The last load, repeated by RefreshCurrentView.
        private clsECADRevisions objRevisions;
        /// <summary>
        /// Each load sets either this field or objRevisions and nulls the other; strNode is only
        /// read on this path.
        /// </summary>
        private clsRevision objRevision;
        private string strNode;
        private bool bIncludeFilteredOut;
        /// <summary>
        /// Tab of the first row added by the current Reload; it stays null when nothing was listed.
        /// </summary>
        private TabPage pgFirst;

        public ctlGroup()
        {
            // Must run first, because the tab pages and lists placed in arrPages are created here.
            InitializeComponent();
            arrPages = new TabPage[] { tbPlated, tbNonPlated, tbComponents, tbOutlines, tbAnnotations, tbPads, tbFilledAreas, tbVias, tbTraces, tbLayers, tbBoardOutlines };
            // Plated and non-plated holes share one column layout.
            string[] holeColumns = { "Name", "ID", "Diameter", "Hole type", "X", "Y", "Owner", "Associated part" };
            SetColumns(lvPlated, holeColumns);
            SetColumns(lvNonPlated, holeColumns);
            SetColumns(lvComponents, "Reference designator", "Name", "Part number", "X", "Y", "Rotation", "Side", "Height");
            SetColumns(lvOutlines, "Name", "ID", "Kind", "Routing layers", "Side", "Height", "Area", "Owner");
            SetColumns(lvAnnotations, "Text", "ID", "Font", "X", "Y", "Rotation", "Text height", "Side");
            SetColumns(lvPads, "Name", "ID", "Pin", "X", "Y", "Rotation", "Layer", "Side");
            SetColumns(lvFilledAreas, "Name", "ID", "Layer", "Area", "Thickness", "Side", "X", "Y");
            SetColumns(lvVias, "Name", "ID", "X", "Y", "Diameter", "From layer", "To layer", "Height");
            SetColumns(lvTraces, "Name", "ID", "Layer", "Width", "Length", "Segments", "Thickness", "Side");
            SetColumns(lvLayers, "Name", "Number", "Type", "Thickness", "Lower bound", "Upper bound", "Copper cover (%)", "Visible");
            SetColumns(lvBoardOutlines, "Name", "Kind", "Z min", "Z max", "Segments", "Area", "Closed", "Layer");
            // Handlers are attached once here. ListOf relies on each page having its ListView as
            // its first control.
            foreach (TabPage page in arrPages)
            {
                ListView lv = ListOf(page);
                lv.ItemSelectionChanged += List_ItemSelectionChanged;
                lv.DoubleClick += List_DoubleClick;
            }
        }

        private static void SetColumns(ListView List, params string[] Captions)
        {
            // Extra captions are ignored, and columns beyond the captions keep their text and
            // width.
            for (int i = 0; i < Captions.Length && i < List.Columns.Count; i++)
            {
                List.Columns[i].Text = Captions[i];
                List.Columns[i].Width = 90;
            }
        }

        private static ListView ListOf(TabPage Page)
        {
            // The cast throws when a page's first control is not a ListView.
            return (ListView)Page.Controls[0];
        }

        /// <summary>
        /// Lists the items of one kind (a node code of the design tree, e.g. "PH") on the board of a
        /// revision; filtered-out items only with IncludeFilteredOut. False when there is none.
        /// </summary>
        public bool LoadObjECAD(clsRevision RevisionIn, string NodeIn, bool IncludeFilteredOut)
        {
            // Clearing objRevisions makes Reload take the single-node branch.
            objRevisions = null;
            objRevision = RevisionIn;
            strNode = NodeIn;
            bIncludeFilteredOut = IncludeFilteredOut;
            // No tab is kept, so the tab of the first row listed comes to the front.
            return Reload(null);
        }

        /// <summary>
        /// Lists the items selected in the design tree: a selected group node brings all its items.
        /// Filtered-out items are listed only with IncludeFilteredOut; with SelectFirstTab the tab of the
        /// first item listed is brought to the front. False when there is nothing to list.
        /// </summary>
        public bool LoadObjECAD(clsECADRevisions RevisionsIn, bool IncludeFilteredOut, bool SelectFirstTab)
        {
            objRevisions = RevisionsIn;
            objRevision = null;
            strNode = null;
            bIncludeFilteredOut = IncludeFilteredOut;
            // Without SelectFirstTab, the current tab stays in front if it still has rows after
            // the reload.
            return Reload(SelectFirstTab ? null : tabControl.SelectedTab);
        }

        /// <summary>Lists again what the last load listed (the items may have changed), keeping the tab shown.</summary>
        public void RefreshCurrentView()
        {
            // Does nothing before the first load.
            if (objRevisions != null || objRevision != null)
                Reload(tabControl.SelectedTab);
        }

        private bool Reload(TabPage Keep)
        {
            foreach (TabPage page in arrPages)
            {
                // Each BeginUpdate here is matched by the EndUpdate in the loop after the adds,
                // which covers the same pages; the two loops must stay paired.
                ListOf(page).BeginUpdate();
                ListOf(page).Items.Clear();
            }
            // Reset so that Add records the first row of this load, not one from an earlier load.
            pgFirst = null;
            if (objRevisions != null)
            {
                for (int i = 0; i < objRevisions.nSelectedItems; i++)
                {
                    clsSelectedItem sel = objRevisions.selectedItems[i];
                    if (sel == null)
                        continue;
                    // Revision numbers 0 and 1 mean the latest revision, and n from 2 up means
                    // Revisions[n - 2]. For example, revisionID 3 reads Revisions[1].
                    clsRevision rev = sel.revisionID < 2 ? objRevisions.latest : ctlPropertiesBase.ItemAt(objRevisions.Revisions, sel.revisionID - 2);
                    // The original revisionID is passed on, so new rows carry the same revision
                    // numbering as the selection.
                    AddItems(rev, sel.revisionID, sel.nodeType, sel.cptID, sel.instID);
                }
            }
            else if (objRevision != null)
            {
                // A single-node load is tagged as revision 1, which maps back to the latest
                // revision. CptID 0 lists every item of the node.
                AddItems(objRevision, 1, strNode, 0, 0);
            }

            tabControl.SuspendLayout();
            // The tabs are rebuilt from scratch, so only lists with rows are shown, in arrPages
            // order.
            tabControl.TabPages.Clear();
            foreach (TabPage page in arrPages)
            {
                ListView lv = ListOf(page);
                lv.EndUpdate();
                if (lv.Items.Count > 0)
                    tabControl.TabPages.Add(page);
            }
            tabControl.ResumeLayout();
            // The kept tab is used only if it survived the rebuild; otherwise the tab of the first
            // row is brought forward.
            if (Keep != null && tabControl.TabPages.Contains(Keep))
                tabControl.SelectedTab = Keep;
            else if (pgFirst != null)
                tabControl.SelectedTab = pgFirst;
            // True when at least one row was added.
            return pgFirst != null;
        }

        /// <summary>
        /// Adds the items of a tree node of a revision: all of its kind when CptID is 0, otherwise item
        /// CptID (and, for components, instance InstID, or all its instances when InstID is 0).
        /// </summary>
        private void AddItems(clsRevision Revision, int RevisionID, string Node, int CptID, int InstID)
        {
            clsBoard board = ctlPropertiesBase.FirstBoard(Revision);
            // Node is null, for example, when a single-node load passes no node code.
            if (board == null || Node == null)
                return;
            clsUDTDEF design = Revision.objECAD;
            switch (Node)
            {
                // These nodes have no rows of their own.
                case clsECADRevisions.strIDF:
                case clsECADRevisions.strREVISIONS:
                    return;
                case clsECADRevisions.strLAYERS:
                    // Layers are numbered from 1, so CptID 2 lists Layers[1]. Layers are not
                    // checked for being filtered out.
                    for (int i = 0; i < design.nLayers; i++)
                    {
                        if (CptID == 0 || CptID == i + 1)
                            AddLayer(design.Layers[i], Row(RevisionID, Node, i + 1, 0, 0));
                    }
                    return;
                case clsECADRevisions.strBOARD:
                case clsECADRevisions.strBOARD_OUTLINES:
                    // Every extrusion of the board shape is listed, whatever CptID is. The row
                    // numbers it with ExtrudeID from 1 under CptID 1. The board's filter state
                    // only changes the image, and a filtered board's outlines are still listed.
                    for (int i = 0; i < board.Shape.nExtrusions; i++)
                        AddBoardOutline(design, board.Shape.Extrusions[i], board.IsFilteredOut(), Row(RevisionID, Node, 1, 0, i + 1));
                    return;
                case clsECADRevisions.strCOMPONENTS:
                    // CptID picks the component, and InstID is passed on to pick its instances.
                    for (int i = 0; i < board.nComponents; i++)
                    {
                        if (CptID == 0 || CptID == i + 1)
                            AddComponent(board.Components[i], RevisionID, i + 1, InstID);
                    }
                    return;
            }
            // Every other node is resolved through EntitiesOfNode, and an item's array position +
            // 1 becomes its CptID.
            clsBaseComponent[] items = board.EntitiesOfNode(Node);
            if (items == null)
                return;
            for (int i = 0; i < items.Length; i++)
            {
                clsBaseComponent item = items[i];
                // Null entries are skipped but still counted, so the numbering keeps matching
                // array positions.
                if (item == null || (CptID != 0 && CptID != i + 1) || (item.IsFilteredOut() && !bIncludeFilteredOut))
                    continue;
                AddEntity(design, Node, item, Row(RevisionID, Node, i + 1, 0, 0));
            }
        }

        /// <summary>
        /// Builds the tree selection stored in a row's Tag and later handed to the events.
        /// </summary>
        private static clsSelectedItem Row(int RevisionID, string Node, int CptID, int InstID, int ExtrudeID)
        {
            clsSelectedItem sel = new clsSelectedItem();
            sel.revisionID = RevisionID;
            sel.nodeType = Node;
            sel.cptID = CptID;
            sel.instID = InstID;
            sel.extrudeID = ExtrudeID;
            return sel;
        }

        private void Add(ListView List, clsSelectedItem Selection, int Image, params string[] Texts)
        {
            // Texts fill the columns in order, and Image is an index into the list's images (the
            // img constants).
            ListViewItem lvi = new ListViewItem(Texts, Image);
            lvi.Tag = Selection;
            List.Items.Add(lvi);
            // The first row added fixes pgFirst; a list's parent is its tab page.
            if (pgFirst == null)
                pgFirst = (TabPage)List.Parent;
        }

        private static string Num(double Value)
        {
            // Shows up to four decimals with trailing zeros dropped, in the current culture: 2.5
            // gives "2.5", and 0.123456 gives "0.1235".
            return Value.ToString("0.####", System.Globalization.CultureInfo.CurrentCulture);
        }

        private static string Side(bool OnTop)
        {
            return OnTop ? "Top" : "Bottom";
        }

        private void AddComponent(clsComponent Component, int RevisionID, int CptID, int InstID)
        {
            if (Component == null)
                return;
            for (int j = 0; j < Component.nInstances; j++)
            {
                clsInstance inst = Component.Instances[j];
                // Instances count from 1, and InstID 0 takes all of them.
                if (inst == null || (InstID != 0 && InstID != j + 1))
                    continue;
                bool filtered = inst.IsFilteredOut();
                if (filtered && !bIncludeFilteredOut)
                    continue;
                // Mechanical instances get their own images, in both a normal and a filtered
                // version.
                int image = inst.isMechComp ? (filtered ? imgMechanicalFiltered : imgMechanical) : (filtered ? imgComponentFiltered : imgInstance);
                Add(lvComponents, Row(RevisionID, clsECADRevisions.strCOMPONENTS, CptID, j + 1, 0), image,
                    inst.RefDes, Component.Name, Component.PartNumber, Num(inst.Xpos), Num(inst.Ypos), Num(inst.Rotation), Side(inst.OnTop), Num(Component.Height));
            }
        }

        private void AddLayer(clsLayer Layer, clsSelectedItem Selection)
        {
            if (Layer == null)
                return;
            // Hidden layers get the hidden image first, so an invisible conductor layer still
            // shows as hidden.
            int image = !Layer.visible ? imgLayerHidden : Layer.type == clsLayer.layerType.Conductor ? imgConductiveLayer : imgLayer;
            Add(lvLayers, Selection, image, Layer.name, Layer.number.ToString(), ctlPropertiesBase.EnumName(Layer.type), Num(Layer.height),
                Num(Layer.lowerBound), Num(Layer.upperBound), Num(Layer.conductivePercentage), Layer.visible ? "Yes" : "No");
        }

        private void AddBoardOutline(clsUDTDEF Design, clsExtrusion Outline, bool Filtered, clsSelectedItem Selection)
        {
            if (Outline == null)
                return;
            // When the outline has an empty name, its identifier is shown instead.
            Add(lvBoardOutlines, Selection, Filtered ? imgOutlineFiltered : imgOutline, Outline.Name == "" ? Outline.Identifier : Outline.Name,
                ctlPropertiesBase.EnumName(Outline.ExtrudeType), Num(Outline.zMin), Num(Outline.zMax), Outline.nLineSegments.ToString(),
                Num(Outline.GetSurfaceArea()), Outline.ClosedProfile ? "Yes" : "No", ctlPropertiesBase.LayerName(Design, Outline.zMinLayer));
        }

        private void AddEntity(clsUDTDEF Design, string Node, clsBaseComponent Item, clsSelectedItem Selection)
        {
            bool filtered = Item.IsFilteredOut();
            // Worked out for every kind, but only pad, filled-area and trace rows show it.
            string layer = ctlPropertiesBase.LayerName(Design, Item.Shape.layer);
            switch (Node)
            {
                case clsECADRevisions.strPLATEDHOLES:
                case clsECADRevisions.strNONPLATEDHOLES:
                    clsHole hole = (clsHole)Item;
                    bool plated = Node == clsECADRevisions.strPLATEDHOLES;
                    Add(plated ? lvPlated : lvNonPlated, Selection,
                        plated ? (filtered ? imgPlatedFiltered : imgPlatedHole) : (filtered ? imgNonPlatedFiltered : imgNonPlatedHole),
                        hole.customName ?? "", hole.ID, Num(ctlPropertiesBase.ShapeDiameter(hole.Shape)), ctlPropertiesBase.EnumName(hole.HoleType),
                        Num(hole.Xpos), Num(hole.Ypos), hole.HoleOwner == clsHole.enmHoleOwner.Unknown ? "" : ctlPropertiesBase.EnumName(hole.HoleOwner), hole.AssociatedPart);
                    return;
                case clsECADRevisions.strNOTES:
                    clsNote note = (clsNote)Item;
                    Add(lvAnnotations, Selection, filtered ? imgTextFiltered : imgText, note.Text, note.ID, note.Font,
                        Num(note.Xpos), Num(note.Ypos), Num(note.Rotation), Num(note.Height), Side(note.OnTop));
                    return;
                case clsECADRevisions.strPADS:
                    clsPad pad = (clsPad)Item;
                    Add(lvPads, Selection, filtered ? imgPadFiltered : imgPad, pad.Name, pad.ID, pad.AssPinID,
                        Num(pad.Xpos), Num(pad.Ypos), Num(pad.Rotation), layer, Side(pad.OnTop));
                    return;
                case clsECADRevisions.strFILLEDAREAS:
                    Add(lvFilledAreas, Selection, filtered ? imgFilledAreaFiltered : imgFilledArea, Item.Name, Item.ID, layer,
                        Num(Item.GetSurfaceArea(true)), Num(Item.Height), Side(Item.OnTop), Num(Item.Xpos), Num(Item.Ypos));
                    return;
                case clsECADRevisions.strVIAS:
                    int fromLayer = 0, toLayer = 0;
                    // The via's layers come from its first non-null extrusion, and stay 0 when
                    // there is none.
                    foreach (clsExtrusion ext in Item.Shape.Extrusions)
                    {
                        if (ext == null)
                            continue;
                        fromLayer = ext.zMinLayer;
                        toLayer = ext.zMaxLayer;
                        break;
                    }
                    Add(lvVias, Selection, filtered ? imgViaFiltered : imgVia, Item.Name, Item.ID, Num(Item.Xpos), Num(Item.Ypos),
                        Num(ctlPropertiesBase.ShapeDiameter(Item.Shape)), ctlPropertiesBase.LayerName(Design, fromLayer),
                        ctlPropertiesBase.LayerName(Design, toLayer), Num(Item.Shape.Height));
                    return;
                case clsECADRevisions.strTRACES:
                    Add(lvTraces, Selection, filtered ? imgTraceFiltered : imgTrace, Item.Name, Item.ID, layer,
                        Num(ctlPropertiesBase.LineWidth(Item.Shape)), Num(ctlPropertiesBase.PathLength(Item.Shape)),
                        ctlPropertiesBase.SegmentCount(Item.Shape).ToString(), Num(Item.Height), Side(Item.OnTop));
                    return;
            }
            // Any remaining node is listed only when its item is a clsKeepout; other items add no
            // row.
            clsKeepout keepout = Item as clsKeepout;
            if (keepout == null)
                return;
            // Other outlines and component groups use the outline images, and all other keepouts
            // use the keepout images.
            bool outline = Node == clsECADRevisions.strOTHEROUTLINES || Node == clsECADRevisions.strCOMPONENT_GROUPS;
            Add(lvOutlines, Selection, outline ? (filtered ? imgOutlineFiltered : imgOutline) : (filtered ? imgKeepoutFiltered : imgKeepout),
                keepout.Name, keepout.ID, ctlOutline.KindName(keepout.TypeCode), keepout.RoutingLayersAsString(), Side(keepout.OnTop),
                Num(keepout.Height), Num(keepout.GetSurfaceArea(true)),
                keepout.Owner == clsKeepout.KeepoutOwner.NoOwner ? "" : ctlPropertiesBase.EnumName(keepout.Owner));
        }

        private void List_ItemSelectionChanged(object sender, ListViewItemSelectionChangedEventArgs e)
        {
            // Only newly selected rows are reported; deselection raises nothing.
            if (e.IsSelected)
                OnItemSelected(e.Item);
        }

        /// <summary>Hands the tree selection of a row to the owner.</summary>
        internal void OnItemSelected(ListViewItem Item)
        {
            // Rows without a clsSelectedItem tag raise nothing.
            clsSelectedItem sel = Item.Tag as clsSelectedItem;
            if (sel != null)
                SelectComponent?.Invoke(ref sel);
        }

        private void List_DoubleClick(object sender, EventArgs e)
        {
            ListView lv = (ListView)sender;
            // A double-click with nothing selected is ignored, and only the first selected row is
            // reported.
            if (lv.SelectedItems.Count == 0)
                return;
            clsSelectedItem sel = lv.SelectedItems[0].Tag as clsSelectedItem;
            if (sel != null)
                DoubleClickComponent?.Invoke(sel.nodeType, sel.cptID, sel.instID);
        }
    }
}
