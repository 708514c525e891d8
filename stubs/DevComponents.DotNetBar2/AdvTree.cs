// Stand-in for the commercial WinForms control suite: the tree with columns (AdvTree, Node, Cell, ColumnHeader,
// NodeConnector and their events). A WinForms control that draws its column
// headers and rows, expands and collapses nodes, selects nodes and cells and edits a cell in a TextBox.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevComponents.DotNetBar;

namespace DevComponents.AdvTree
{
    /// <summary>Width of a column: a fixed number of pixels, or sized to its contents.</summary>
    [TypeConverter(typeof(ExpandableObjectConverter))]
    public class ColumnWidth
    {
        private int m_Absolute = 100;
        internal ColumnHeader Owner;

        public int Absolute
        {
            get { return m_Absolute; }
            set { m_Absolute = Math.Max(0, value); Owner?.Changed(); }
        }

        /// <summary>
        /// Relative and AutoSize are only stored here: ColumnRects and ContentWidth take a column's
        /// width from Absolute alone, and only the AutoSize() method of ColumnHeader changes it. In
        /// the library, Relative gives the width as a percentage of the tree's width, and AutoSize
        /// sizes the column to its content.
        /// </summary>
        public int Relative { get; set; }
        public bool AutoSize { get; set; }
        public bool AutoSizeMinHeader { get; set; }
    }

    /// <summary>One column of the tree.</summary>
    public class ColumnHeader : Component
    {
        private string m_Text = "";
        private bool m_Visible = true;

        public ColumnHeader() { Width = new ColumnWidth { Owner = this }; }
        public ColumnHeader(string text) : this() { m_Text = text ?? ""; }

        public string Name { get; set; } = "";
        public string Text { get { return m_Text; } set { m_Text = value ?? ""; Changed(); } }
        public ColumnWidth Width { get; }
        public bool Editable { get; set; } = true;
        public object Tag { get; set; }
        public Color CellsBackColor { get; set; } = Color.Empty;
        public StringAlignment TextAlignment { get; set; }
        public bool Visible { get { return m_Visible; } set { m_Visible = value; Changed(); } }
        public AdvTree Tree { get; internal set; }

        /// <summary>Where the column's header stands in the tree's client area.</summary>
        public Rectangle Bounds { get; internal set; }

        /// <summary>Sizes the column to the widest of its header and cells.</summary>
        public void AutoSize()
        {
            if (Tree == null) return;
            int idx = Tree.Columns.IndexOf(this);
            int w = TextRenderer.MeasureText(Text, Tree.Font).Width + 10;
            foreach (Node n in Tree.VisibleNodes())
            {
                if (idx >= n.Cells.Count) continue;
                int indent = idx == 0 ? Tree.IndentOf(n) : 0;
                w = Math.Max(w, indent + TextRenderer.MeasureText(n.Cells[idx].Text, Tree.Font).Width + 10);
            }
            Width.Absolute = w;
        }

        internal void Changed() { Tree?.Invalidate(); }

        public void Sort() { Sort(false); }

        /// <summary>Orders the nodes at each level by their cell text in this column.</summary>
        public void Sort(bool reverse)
        {
            if (Tree == null) return;
            int idx = Tree.Columns.IndexOf(this);
            Comparison<Node> cmp = (a, b) =>
            {
                string x = idx < a.Cells.Count ? a.Cells[idx].Text : "";
                string y = idx < b.Cells.Count ? b.Cells[idx].Text : "";
                int c = string.Compare(x, y, StringComparison.CurrentCultureIgnoreCase);
                return reverse ? -c : c;
            };
            Tree.Nodes.SortBy(cmp);
            Tree.NodesChanged();
        }
    }

    public class ColumnHeaderCollection : CollectionBase
    {
        private readonly AdvTree m_Tree;
        internal ColumnHeaderCollection(AdvTree tree) { m_Tree = tree; }

        public ColumnHeader this[int index] => (ColumnHeader)List[index];

        public ColumnHeader this[string name]
        {
            get
            {
                foreach (ColumnHeader c in List) if (c.Name == name) return c;
                return null;
            }
        }

        public int Add(ColumnHeader column) => List.Add(column);
        public void AddRange(ColumnHeader[] columns) { foreach (ColumnHeader c in columns) List.Add(c); }
        public void Insert(int index, ColumnHeader column) => List.Insert(index, column);
        public void Remove(ColumnHeader column) => List.Remove(column);
        public bool Contains(ColumnHeader column) => List.Contains(column);
        public int IndexOf(ColumnHeader column) => List.IndexOf(column);

        protected override void OnInsertComplete(int index, object value) { ((ColumnHeader)value).Tree = m_Tree; m_Tree?.Invalidate(); }
        protected override void OnRemoveComplete(int index, object value) { ((ColumnHeader)value).Tree = null; m_Tree?.Invalidate(); }
        protected override void OnClearComplete() { m_Tree?.Invalidate(); }
    }

    /// <summary>One cell of a node: the node's own text is its first cell.</summary>
    public class Cell
    {
        private string m_Text = "";
        private CheckState m_CheckState;

        public Cell() { }
        public Cell(string text) { m_Text = text ?? ""; }

        public string Name { get; set; } = "";
        public object Tag { get; set; }
        public bool Editable { get; set; } = true;
        public bool Enabled { get; set; } = true;
        public ElementStyle StyleMouseOver { get; set; }
        public Image Image { get; set; }
        public bool CheckBoxVisible { get; set; }
        public Node Parent { get; internal set; }

        public string Text
        {
            get { return m_Text; }
            set { m_Text = value ?? ""; Parent?.TreeControl?.Invalidate(); }
        }

        public bool Checked
        {
            get { return m_CheckState != CheckState.Unchecked; }
            set { CheckState = value ? CheckState.Checked : CheckState.Unchecked; }
        }

        public CheckState CheckState
        {
            get { return m_CheckState; }
            set { m_CheckState = value; Parent?.TreeControl?.Invalidate(); }
        }

        /// <summary>When true a click steps the check box through checked, indeterminate and unchecked.</summary>
        public bool CheckBoxThreeState { get; set; }
        public bool Selectable { get; set; } = true;

        /// <summary>True when the cell, its column and its tree all allow editing.</summary>
        public bool IsEditable
        {
            get
            {
                if (!Editable || !Enabled || Parent == null) return false;
                AdvTree t = Parent.TreeControl;
                if (t == null) return Parent.Editable;
                int idx = Parent.Cells.IndexOf(this);
                if (idx < t.Columns.Count && !t.Columns[idx].Editable) return false;
                return t.CellEdit && Parent.Editable;
            }
        }

        public bool IsEditing => Parent?.TreeControl != null && Parent.TreeControl.EditedCell == this;

        public bool IsSelected => Parent != null && Parent.SelectedCell == this && Parent.IsSelected;

        public override string ToString() => Text;
    }

    public class CellCollection : CollectionBase
    {
        private readonly Node m_Node;
        internal CellCollection(Node node) { m_Node = node; }

        public Cell this[int index] => (Cell)List[index];

        public Cell this[string name]
        {
            get
            {
                foreach (Cell c in List) if (c.Name == name) return c;
                return null;
            }
        }

        public int Add(Cell cell) => List.Add(cell);
        public void AddRange(Cell[] cells) { foreach (Cell c in cells) List.Add(c); }
        public void Insert(int index, Cell cell) => List.Insert(index, cell);
        public void Remove(Cell cell) => List.Remove(cell);
        public int IndexOf(Cell cell) => List.IndexOf(cell);
        public bool Contains(Cell cell) => List.Contains(cell);

        protected override void OnInsertComplete(int index, object value) { ((Cell)value).Parent = m_Node; m_Node.TreeControl?.Invalidate(); }
        protected override void OnRemoveComplete(int index, object value) { ((Cell)value).Parent = null; m_Node.TreeControl?.Invalidate(); }
    }

    /// <summary>A row of the tree, with its cells and its child nodes.</summary>
    public class Node : Component
    {
        private bool m_Expanded;
        private bool m_Visible = true;
        private Cell m_SelectedCell;

        public Node()
        {
            Cells = new CellCollection(this);
            Nodes = new NodeCollection(this);
            Cells.Add(new Cell());
        }

        public Node(string text) : this() { Cells[0].Text = text; }

        public string Name { get; set; } = "";
        public object Tag { get; set; }
        public string Tooltip { get; set; }
        public CellCollection Cells { get; }
        public NodeCollection Nodes { get; }
        public Node Parent { get; internal set; }
        internal AdvTree OwnerTree { get; set; }
        /// <summary>
        /// Style is only stored in this stub, and OnPaint never reads it; rows are drawn with the
        /// control's own font and colours. The library uses a node's style when it draws the node.
        /// </summary>
        public ElementStyle Style { get; set; }
        public Image Image { get; set; }
        public int ImageIndex { get; set; } = -1;
        public bool Editable { get; set; } = true;
        public bool Selectable { get; set; } = true;
        public bool Enabled { get; set; } = true;
        public bool CheckBoxVisible { get { return Cells[0].CheckBoxVisible; } set { Cells[0].CheckBoxVisible = value; } }
        public bool Checked { get { return Cells[0].Checked; } set { Cells[0].Checked = value; } }
        public Rectangle Bounds { get; internal set; }

        public string Text
        {
            get { return Cells[0].Text; }
            set { Cells[0].Text = value; }
        }

        public bool Visible
        {
            get { return m_Visible; }
            set { m_Visible = value; TreeControl?.Invalidate(); }
        }

        public AdvTree TreeControl
        {
            get
            {
                Node n = this;
                while (n.Parent != null) n = n.Parent;
                return n.OwnerTree;
            }
        }

        public int Level => Parent == null ? 0 : Parent.Level + 1;

        public int Index => Parent != null ? Parent.Nodes.IndexOf(this) : OwnerTree != null ? OwnerTree.Nodes.IndexOf(this) : -1;

        public bool HasChildNodes => Nodes.Count > 0;

        public bool IsSelected => TreeControl != null && TreeControl.SelectedNodes.Contains(this);

        public string FullPath
        {
            get
            {
                string sep = TreeControl?.PathSeparator ?? "\\";
                return Parent == null ? Text : Parent.FullPath + sep + Text;
            }
        }

        public Node NextNode
        {
            get
            {
                NodeCollection c = Parent != null ? Parent.Nodes : OwnerTree?.Nodes;
                int i = Index;
                return c != null && i >= 0 && i + 1 < c.Count ? c[i + 1] : null;
            }
        }

        public Node PrevNode
        {
            get
            {
                NodeCollection c = Parent != null ? Parent.Nodes : OwnerTree?.Nodes;
                int i = Index;
                return c != null && i > 0 ? c[i - 1] : null;
            }
        }

        public Node FirstNode => Nodes.Count > 0 ? Nodes[0] : null;
        public Node LastNode => Nodes.Count > 0 ? Nodes[Nodes.Count - 1] : null;

        /// <summary>The selected cell of the node; its first cell when none was chosen.</summary>
        public Cell SelectedCell
        {
            get { return m_SelectedCell ?? (Cells.Count > 0 ? Cells[0] : null); }
            set
            {
                m_SelectedCell = value;
                TreeControl?.Invalidate();
            }
        }

        public bool Expanded
        {
            get { return m_Expanded; }
            set
            {
                if (m_Expanded == value) return;
                AdvTree t = TreeControl;
                if (t != null) t.SetExpanded(this, value, eTreeAction.Code);
                else m_Expanded = value;
            }
        }

        internal void SetExpandedValue(bool value) { m_Expanded = value; }

        public void Expand() { Expanded = true; }
        public void Collapse() { Expanded = false; }
        public void Toggle() { Expanded = !Expanded; }

        public void ExpandAll()
        {
            Expand();
            foreach (Node n in Nodes) n.ExpandAll();
        }


        public void EnsureVisible()
        {
            for (Node p = Parent; p != null; p = p.Parent) p.Expanded = true;
            TreeControl?.ScrollIntoView(this);
        }

        /// <summary>Starts editing the first cell.</summary>
        public void BeginEdit() { BeginEdit(0); }

        /// <summary>Starts editing the cell at the index.</summary>
        public void BeginEdit(int cellIndex)
        {
            if (cellIndex >= 0 && cellIndex < Cells.Count) TreeControl?.EditCell(Cells[cellIndex], eTreeAction.Code);
        }

        public void EndEdit(bool cancel) { TreeControl?.EndCellEditing(cancel); }

        public void Remove()
        {
            if (Parent != null) Parent.Nodes.Remove(this);
            else OwnerTree?.Nodes.Remove(this);
        }

        public Node Copy()
        {
            var n = new Node { Name = Name, Tag = Tag, Image = Image, Expanded = false };
            n.Cells.Clear();
            foreach (Cell c in Cells) n.Cells.Add(new Cell(c.Text) { Editable = c.Editable, Tag = c.Tag, Image = c.Image });
            return n;
        }


        public override string ToString() => Text;
    }


    /// <summary>The child nodes of a node or the root nodes of a tree.</summary>
    public class NodeCollection : CollectionBase
    {
        private readonly Node m_Owner;
        private readonly AdvTree m_Tree;

        public NodeCollection() { }
        internal NodeCollection(Node owner) { m_Owner = owner; }
        internal NodeCollection(AdvTree tree) { m_Tree = tree; }

        public Node this[int index] => (Node)List[index];

        public Node this[string name]
        {
            get
            {
                foreach (Node n in List) if (n.Name == name) return n;
                return null;
            }
        }

        public int Add(Node node) => List.Add(node);

        internal void InnerAdd(Node node) => InnerList.Add(node);

        public int Add(Node node, eTreeAction action) => List.Add(node);

        public void AddRange(Node[] nodes) { foreach (Node n in nodes) List.Add(n); }
        public void Insert(int index, Node node) => List.Insert(index, node);
        public void Remove(Node node) { if (List.Contains(node)) List.Remove(node); }
        public void Remove(Node node, eTreeAction action) => Remove(node);
        public bool Contains(Node node) => List.Contains(node);
        public int IndexOf(Node node) => List.IndexOf(node);

        public Node[] Find(string name, bool searchAllChildren)
        {
            var r = new List<Node>();
            foreach (Node n in List)
            {
                if (n.Name == name) r.Add(n);
                if (searchAllChildren) r.AddRange(n.Nodes.Find(name, true));
            }
            return r.ToArray();
        }

        public void Sort()
        {
            var items = new List<Node>();
            foreach (Node n in List) items.Add(n);
            items.Sort((a, b) => string.Compare(a.Text, b.Text, StringComparison.CurrentCulture));
            InnerList.Clear();
            foreach (Node n in items) InnerList.Add(n);
            Tree?.Invalidate();
        }

        private AdvTree Tree => m_Tree ?? m_Owner?.TreeControl;

        /// <summary>The node these are the children of; Nothing for a tree's root nodes.</summary>
        public Node ParentNode => m_Owner;

        internal void SortBy(Comparison<Node> comparison)
        {
            var items = new List<Node>();
            foreach (Node n in List) items.Add(n);
            var keyed = new List<KeyValuePair<int, Node>>();
            for (int i = 0; i < items.Count; i++) keyed.Add(new KeyValuePair<int, Node>(i, items[i]));
            keyed.Sort((a, b) => { int c = comparison(a.Value, b.Value); return c != 0 ? c : a.Key.CompareTo(b.Key); });
            InnerList.Clear();
            foreach (var k in keyed) InnerList.Add(k.Value);
            foreach (Node n in items) n.Nodes.SortBy(comparison);
        }

        protected override void OnInsertComplete(int index, object value)
        {
            var n = (Node)value;
            if (m_Owner != null) { n.Parent = m_Owner; n.OwnerTree = null; }
            if (m_Tree != null) { n.Parent = null; n.OwnerTree = m_Tree; }
            Tree?.NodesChanged();
        }

        protected override void OnRemoveComplete(int index, object value)
        {
            var n = (Node)value;
            AdvTree t = Tree;
            if (m_Owner != null && n.Parent == m_Owner) n.Parent = null;
            if (m_Tree != null && n.OwnerTree == m_Tree) n.OwnerTree = null;
            t?.NodeRemoved(n);
        }

        protected override void OnClear()
        {
            AdvTree t = Tree;
            foreach (Node n in List)
            {
                if (m_Owner != null) n.Parent = null;
                if (m_Tree != null) n.OwnerTree = null;
                t?.NodeRemoved(n);
            }
        }

        protected override void OnClearComplete() { Tree?.NodesChanged(); }
    }

    /// <summary>How the lines between nodes are drawn.</summary>
    public class NodeConnector : Component
    {
        public Color LineColor { get; set; } = SystemColors.ControlDark;
        public int LineWidth { get; set; } = 1;
    }


    public class AdvTreeNodeEventArgs : EventArgs
    {
        public AdvTreeNodeEventArgs(eTreeAction action, Node node) { Action = action; Node = node; }
        public eTreeAction Action { get; }
        public Node Node { get; }
    }

    public class AdvTreeNodeCancelEventArgs : AdvTreeNodeEventArgs
    {
        public AdvTreeNodeCancelEventArgs(eTreeAction action, Node node) : base(action, node) { }
        public bool Cancel { get; set; }
    }

    public class AdvTreeCellEventArgs : EventArgs
    {
        public AdvTreeCellEventArgs(eTreeAction action, Cell cell) { Action = action; Cell = cell; }
        public eTreeAction Action { get; }
        public Cell Cell { get; }
    }

    public class AdvTreeCellBeforeCheckEventArgs : AdvTreeCellEventArgs
    {
        public AdvTreeCellBeforeCheckEventArgs(eTreeAction action, Cell cell) : base(action, cell) { }
        public bool Cancel { get; set; }
    }

    public class CellEditEventArgs : EventArgs
    {
        public CellEditEventArgs(Cell cell, eTreeAction action, string newText) { Cell = cell; Action = action; NewText = newText; }
        public Cell Cell { get; }
        public eTreeAction Action { get; }
        public string NewText { get; set; }
        public bool Cancel { get; set; }
    }

    public class PrepareCellEditorEventArgs : EventArgs
    {
        public PrepareCellEditorEventArgs(Cell cell, Control editor) { EditedCell = cell; Editor = editor; }
        public Cell EditedCell { get; }
        public Control Editor { get; }
    }


    public delegate void AdvTreeNodeEventHandler(object sender, AdvTreeNodeEventArgs e);
    public delegate void AdvTreeNodeCancelEventHandler(object sender, AdvTreeNodeCancelEventArgs e);
    public delegate void AdvTreeCellEventHandler(object sender, AdvTreeCellEventArgs e);
    public delegate void AdvTreeCellBeforeCheckEventHandler(object sender, AdvTreeCellBeforeCheckEventArgs e);
    public delegate void CellEditEventHandler(object sender, CellEditEventArgs e);
    public delegate void PrepareCellEditorEventHandler(object sender, PrepareCellEditorEventArgs e);


    /// <summary>A tree whose nodes have cells under columns. Click selects a node and a cell, the box before a node
    /// with children expands or collapses it, a double click or F2 edits an editable cell.</summary>
    public class AdvTree : Control, ISupportInitialize
    {
        private const int Indent = 16;
        private readonly List<Node> m_Selected = new List<Node>();
        private readonly NodeCollection m_Nodes;
        private TextBox m_Editor;
        private Cell m_EditedCell;
        private readonly VScrollBar m_VScroll = new VScrollBar { Dock = DockStyle.Right, Visible = false };
        private readonly HScrollBar m_HScroll = new HScrollBar { Dock = DockStyle.Bottom, Visible = false };
        private ColumnHeader m_Resizing;
        private int m_ResizeStart, m_ResizeWidth;
        private int m_InitCount;
        private Node m_PendingEditNode;

        public AdvTree()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw
                     | ControlStyles.UserPaint | ControlStyles.Selectable, true);
            m_Nodes = new NodeCollection(this);
            Columns = new ColumnHeaderCollection(this);
            Styles = new ElementStyleCollection();
            BackgroundStyle = new ElementStyle();
            BackColor = SystemColors.Window;
            Controls.Add(m_VScroll);
            Controls.Add(m_HScroll);
            m_VScroll.ValueChanged += (s, e) => { EndCellEditing(false); Invalidate(); };
            m_HScroll.ValueChanged += (s, e) => { EndCellEditing(false); Invalidate(); };
        }

        public event AdvTreeNodeCancelEventHandler BeforeExpand;
        public event AdvTreeNodeCancelEventHandler BeforeCollapse;
        public event EventHandler SelectionChanged;
        public event CellEditEventHandler CellEditEnding;
        public event PrepareCellEditorEventHandler PrepareCellEditorControl;
        public event AdvTreeCellBeforeCheckEventHandler BeforeCheck;
        public event AdvTreeCellEventHandler AfterCheck;
        public event EventHandler ColumnResizing;
        public event EventHandler ColumnResized;
        public event MouseEventHandler ColumnHeaderMouseUp;

        public Image CheckBoxImageChecked { get; set; }
        public Image CheckBoxImageUnChecked { get; set; }
        public Image CheckBoxImageIndeterminate { get; set; }

        public NodeCollection Nodes => m_Nodes;
        public ColumnHeaderCollection Columns { get; }
        public ElementStyleCollection Styles { get; }
        public ElementStyle BackgroundStyle { get; }
        public ElementStyle NodeStyle { get; set; }
        public NodeConnector NodesConnector { get; set; }
        public ImageList ImageList { get; set; }
        public string PathSeparator { get; set; } = "\\";
        public bool CellEdit { get; set; }
        public bool MultiSelect { get; set; }
        private const bool ExpandButtonVisible = true;
        public bool ColumnsVisible { get; set; } = true;
        /// <summary>
        /// GridColumnLines is a constant in this stub, so OnPaint always draws the column lines
        /// when there are columns. In the library it is a settable property that defaults to true.
        /// </summary>
        private const bool GridColumnLines = true;
        public bool GridRowLines { get; set; }
        public Color GridLinesColor { get; set; } = SystemColors.ControlLight;
        public bool FullRowSelect { get; set; } = true;
        public bool HideSelection { get; set; }
        public string LicenseKey { get; set; }
        public bool SelectionFocusAware { get; set; } = true;
        public bool KeyboardSearchEnabled { get; set; } = true;
        public int ExpandWidth { get; set; } = Indent;
        public bool AutoScroll { get; set; } = true;
        public bool SelectionPerCell { get; set; }

        internal int NodeHeight => Math.Max(18, Font.Height + 4);
        private int HeaderHeight => ColumnsVisible && Columns.Count > 0 ? Math.Max(20, Font.Height + 6) : 0;

        public bool IsCellEditing => m_EditedCell != null;
        internal Cell EditedCell => m_EditedCell;

        public NodeCollection SelectedNodes
        {
            get
            {
                var c = new NodeCollection();
                foreach (Node n in m_Selected) c.InnerAdd(n);
                return c;
            }
        }

        public Node SelectedNode
        {
            get { return m_Selected.Count > 0 ? m_Selected[0] : null; }
            set { SelectNode(value, eTreeAction.Code); }
        }

        public int SelectedIndex
        {
            get { Node n = SelectedNode; return n == null ? -1 : n.Index; }
            set { SelectedNode = value >= 0 && value < Nodes.Count ? Nodes[value] : null; }
        }

        public void BeginInit() { m_InitCount++; }

        public void EndInit()
        {
            if (m_InitCount > 0) m_InitCount--;
            if (m_InitCount == 0) NodesChanged();
        }



        public void RecalcLayout() { NodesChanged(); }
        public override void Refresh() { NodesChanged(); base.Refresh(); }

        public void ExpandAll() { foreach (Node n in Nodes) n.ExpandAll(); }



        private static IEnumerable<Node> AllNodes(NodeCollection nodes)
        {
            foreach (Node n in nodes)
            {
                yield return n;
                foreach (Node c in AllNodes(n.Nodes)) yield return c;
            }
        }

        public Node GetNodeAt(Point p) => GetNodeAt(p.X, p.Y);

        public Node GetNodeAt(int x, int y)
        {
            int row = RowAt(y);
            List<Node> rows = VisibleNodes();
            return row >= 0 && row < rows.Count ? rows[row] : null;
        }


        internal void NodesChanged()
        {
            if (m_InitCount > 0) return;
            foreach (Node n in m_Selected.ToArray())
                if (n.TreeControl != this) m_Selected.Remove(n);
            UpdateScrollBars();
            Invalidate();
        }

        internal void NodeRemoved(Node n)
        {
            if (m_EditedCell != null && (m_EditedCell.Parent == n || IsAncestor(n, m_EditedCell.Parent))) EndCellEditing(true);
            bool changed = false;
            foreach (Node s in m_Selected.ToArray())
                if (s == n || IsAncestor(n, s)) { m_Selected.Remove(s); changed = true; }
            NodesChanged();
            if (changed) SelectionChanged?.Invoke(this, EventArgs.Empty);
        }

        private static bool IsAncestor(Node ancestor, Node n)
        {
            for (Node p = n?.Parent; p != null; p = p.Parent) if (p == ancestor) return true;
            return false;
        }

        internal int IndentOf(Node n) => (ExpandButtonVisible ? Indent : 4) + n.Level * Indent;

        /// <summary>The nodes shown, top to bottom: the roots and the children of expanded nodes.</summary>
        internal List<Node> VisibleNodes()
        {
            var list = new List<Node>();
            AddVisible(Nodes, list);
            return list;
        }

        private static void AddVisible(NodeCollection nodes, List<Node> list)
        {
            foreach (Node n in nodes)
            {
                if (!n.Visible) continue;
                list.Add(n);
                if (n.Expanded) AddVisible(n.Nodes, list);
            }
        }

        private int ContentWidth
        {
            get
            {
                int w = 0;
                foreach (ColumnHeader c in Columns) if (c.Visible) w += c.Width.Absolute;
                return w;
            }
        }

        private int ViewWidth => ClientSize.Width - (m_VScroll.Visible ? m_VScroll.Width : 0);
        private int ViewHeight => ClientSize.Height - HeaderHeight - (m_HScroll.Visible ? m_HScroll.Height : 0);

        private void UpdateScrollBars()
        {
            int rows = VisibleNodes().Count;
            int needH = rows * NodeHeight;
            m_HScroll.Visible = Columns.Count > 0 && ContentWidth > ClientSize.Width;
            m_VScroll.Visible = needH > ClientSize.Height - HeaderHeight - (m_HScroll.Visible ? m_HScroll.Height : 0);
            if (m_VScroll.Visible)
            {
                m_VScroll.Maximum = Math.Max(0, rows - 1);
                m_VScroll.LargeChange = Math.Max(1, ViewHeight / NodeHeight);
                if (m_VScroll.Value > m_VScroll.Maximum) m_VScroll.Value = m_VScroll.Maximum;
            }
            else m_VScroll.Value = 0;
            if (m_HScroll.Visible)
            {
                m_HScroll.Maximum = ContentWidth;
                m_HScroll.LargeChange = Math.Max(1, ViewWidth);
            }
            else m_HScroll.Value = 0;
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            UpdateScrollBars();
        }

        private int FirstRow => m_VScroll.Visible ? m_VScroll.Value : 0;
        private int XOffset => m_HScroll.Visible ? m_HScroll.Value : 0;

        private int RowAt(int y)
        {
            if (y < HeaderHeight) return -1;
            return FirstRow + (y - HeaderHeight) / NodeHeight;
        }

        /// <summary>Left and width of each column on screen.</summary>
        private List<Rectangle> ColumnRects()
        {
            var r = new List<Rectangle>();
            int x = -XOffset;
            foreach (ColumnHeader c in Columns)
            {
                int w = c.Visible ? c.Width.Absolute : 0;
                var rect = new Rectangle(x, 0, w, HeaderHeight);
                c.Bounds = rect;
                r.Add(rect);
                x += w;
            }
            return r;
        }

        private Rectangle CellRect(Node n, int cellIndex, int row)
        {
            int y = HeaderHeight + (row - FirstRow) * NodeHeight;
            if (Columns.Count == 0)
            {
                int left = IndentOf(n);
                return new Rectangle(left, y, Math.Max(20, ViewWidth - left), NodeHeight);
            }
            List<Rectangle> cols = ColumnRects();
            if (cellIndex >= cols.Count) return Rectangle.Empty;
            Rectangle c = cols[cellIndex];
            int indent = cellIndex == 0 ? IndentOf(n) : 0;
            return new Rectangle(c.X + indent, y, Math.Max(0, c.Width - indent), NodeHeight);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            g.Clear(Enabled ? BackColor : SystemColors.Control);
            List<Rectangle> cols = ColumnRects();
            List<Node> rows = VisibleNodes();
            int h = NodeHeight;
            int last = Math.Min(rows.Count, FirstRow + ViewHeight / h + 2);
            bool focused = Focused || (m_Editor != null && m_Editor.Focused);
            for (int r = FirstRow; r < last; r++)
            {
                Node n = rows[r];
                int y = HeaderHeight + (r - FirstRow) * h;
                n.Bounds = new Rectangle(0, y, ViewWidth, h);
                bool sel = m_Selected.Contains(n);
                if (Columns.Count > 0)
                    for (int c = 0; c < cols.Count; c++)
                    {
                        if (!Columns[c].CellsBackColor.IsEmpty)
                            using (var b = new SolidBrush(Columns[c].CellsBackColor))
                                g.FillRectangle(b, cols[c].X, y, cols[c].Width, h);
                    }
                if (sel && (focused || !HideSelection))
                {
                    Rectangle sr = FullRowSelect ? new Rectangle(0, y, ViewWidth, h) : CellRect(n, 0, r);
                    g.FillRectangle(focused ? SystemBrushes.Highlight : SystemBrushes.ControlLight, sr);
                }
                if (ExpandButtonVisible && n.Nodes.Count > 0)
                {
                    int bx = IndentOf(n) - Indent + 4 - (Columns.Count > 0 ? XOffset : 0);
                    var box = new Rectangle(bx, y + (h - 9) / 2, 8, 8);
                    g.DrawRectangle(SystemPens.ControlDark, box);
                    g.DrawLine(SystemPens.ControlText, box.Left + 2, box.Top + 4, box.Right - 2, box.Top + 4);
                    if (!n.Expanded) g.DrawLine(SystemPens.ControlText, box.Left + 4, box.Top + 2, box.Left + 4, box.Bottom - 2);
                }
                int cellCount = Columns.Count == 0 ? 1 : Math.Min(n.Cells.Count, cols.Count);
                for (int c = 0; c < cellCount; c++)
                {
                    Cell cell = n.Cells[c];
                    Rectangle cr = CellRect(n, c, r);
                    if (cr.Width <= 0 || cell == m_EditedCell) continue;
                    bool lit = sel && focused && (FullRowSelect || c == 0);
                    Color fore = lit ? SystemColors.HighlightText : (n.Enabled && cell.Enabled ? ForeColor : SystemColors.GrayText);
                    Image img = c == 0 ? n.Image ?? cell.Image : cell.Image;
                    if (img == null && c == 0 && ImageList != null && n.ImageIndex >= 0 && n.ImageIndex < ImageList.Images.Count)
                        img = ImageList.Images[n.ImageIndex];
                    int tx = cr.X + 2;
                    if (cell.CheckBoxVisible)
                    {
                        var box = new Rectangle(tx, cr.Y + (h - 13) / 2, 13, 13);
                        Image ci = cell.CheckState == CheckState.Checked ? CheckBoxImageChecked : cell.CheckState == CheckState.Indeterminate ? CheckBoxImageIndeterminate : CheckBoxImageUnChecked;
                        if (ci != null) g.DrawImage(ci, box);
                        else
                        {
                            ControlPaint.DrawCheckBox(g, box, cell.CheckState == CheckState.Checked ? ButtonState.Checked : ButtonState.Normal);
                            if (cell.CheckState == CheckState.Indeterminate) g.FillRectangle(SystemBrushes.ControlDark, Rectangle.Inflate(box, -3, -3));
                        }
                        tx += 16;
                    }
                    if (img != null)
                    {
                        int ih = Math.Min(img.Height, h - 2);
                        int iw = img.Width * ih / Math.Max(1, img.Height);
                        g.DrawImage(img, new Rectangle(tx, cr.Y + (h - ih) / 2, iw, ih));
                        tx += iw + 2;
                    }
                    if (sel && n.SelectedCell == cell && Columns.Count > 1 && (SelectionPerCell || CellEdit))
                        ControlPaint.DrawFocusRectangle(g, new Rectangle(cr.X, cr.Y, cr.Width - 1, cr.Height - 1));
                    var tr = new Rectangle(tx, cr.Y, Math.Max(0, cr.Right - tx), cr.Height);
                    TextRenderer.DrawText(g, cell.Text, Font, tr, fore,
                        TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix | TextFormatFlags.SingleLine);
                }
                if (GridRowLines)
                    using (var p = new Pen(GridLinesColor)) g.DrawLine(p, 0, y + h - 1, ViewWidth, y + h - 1);
            }
            if (Columns.Count > 0 && GridColumnLines)
                using (var p = new Pen(GridLinesColor))
                    foreach (Rectangle c in cols) g.DrawLine(p, c.Right - 1, HeaderHeight, c.Right - 1, ClientSize.Height);
            if (HeaderHeight > 0)
                for (int c = 0; c < cols.Count; c++)
                {
                    if (!Columns[c].Visible) continue;
                    Rectangle hr = cols[c];
                    g.FillRectangle(SystemBrushes.Control, hr);
                    ControlPaint.DrawBorder3D(g, hr, Border3DStyle.Etched, Border3DSide.Right | Border3DSide.Bottom);
                    TextRenderer.DrawText(g, Columns[c].Text, Font, new Rectangle(hr.X + 3, hr.Y, hr.Width - 6, hr.Height), SystemColors.ControlText,
                        TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix | TextFormatFlags.SingleLine);
                }
            ControlPaint.DrawBorder(g, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid);
        }

        private ColumnHeader ColumnEdgeAt(Point p)
        {
            if (p.Y >= HeaderHeight) return null;
            List<Rectangle> cols = ColumnRects();
            for (int i = 0; i < cols.Count; i++)
                if (Columns[i].Visible && Math.Abs(p.X - cols[i].Right) <= 3) return Columns[i];
            return null;
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            Focus();
            ColumnHeader edge = ColumnEdgeAt(e.Location);
            if (edge != null && e.Button == MouseButtons.Left)
            {
                m_Resizing = edge;
                m_ResizeStart = e.X;
                m_ResizeWidth = edge.Width.Absolute;
                Capture = true;
                return;
            }
            if (e.Y < HeaderHeight) return;
            EndCellEditing(false);
            Node n = GetNodeAt(e.X, e.Y);
            if (n == null) return;
            int row = VisibleNodes().IndexOf(n);
            int bx = IndentOf(n) - Indent - (Columns.Count > 0 ? XOffset : 0);
            if (ExpandButtonVisible && n.Nodes.Count > 0 && e.X >= bx && e.X < bx + Indent)
            {
                SetExpanded(n, !n.Expanded, eTreeAction.Mouse);
                return;
            }
            Cell cell = CellAt(n, row, e.X);
            if (cell != null && cell.CheckBoxVisible)
            {
                Rectangle cr = CellRect(n, n.Cells.IndexOf(cell), row);
                if (e.X >= cr.X + 2 && e.X < cr.X + 16) ToggleCheck(cell, eTreeAction.Mouse);
            }
            bool wasSelected = m_Selected.Contains(n) && n.SelectedCell == cell;
            if (MultiSelect && (ModifierKeys & Keys.Control) != 0 && m_Selected.Contains(n))
            {
                m_Selected.Remove(n);
                Invalidate();
                SelectionChanged?.Invoke(this, EventArgs.Empty);
            }
            else
                SelectNode(n, eTreeAction.Mouse, MultiSelect && (ModifierKeys & Keys.Control) != 0);
            if (cell != null && cell.Selectable && n.SelectedCell != cell)
            {
                n.SelectedCell = cell;
            }
            m_PendingEditNode = wasSelected && e.Clicks == 1 && e.Button == MouseButtons.Left ? n : null;
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (m_Resizing != null)
            {
                m_Resizing.Width.Absolute = Math.Max(8, m_ResizeWidth + e.X - m_ResizeStart);
                ColumnResizing?.Invoke(m_Resizing, EventArgs.Empty);
                UpdateScrollBars();
                Invalidate();
                return;
            }
            Cursor = ColumnEdgeAt(e.Location) != null ? Cursors.VSplit : Cursors.Default;
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (m_Resizing != null)
            {
                ColumnHeader c = m_Resizing;
                m_Resizing = null;
                Capture = false;
                ColumnResized?.Invoke(c, EventArgs.Empty);
                return;
            }
            if (e.Y < HeaderHeight) { ColumnHeaderMouseUp?.Invoke(this, e); return; }
            Node n = GetNodeAt(e.X, e.Y);
            if (n != null && n == m_PendingEditNode && CellEdit && n.SelectedCell != null && n.SelectedCell.IsEditable)
                EditCell(n.SelectedCell, eTreeAction.Mouse);
            m_PendingEditNode = null;
        }

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);
            m_PendingEditNode = null;
            Node n = GetNodeAt(e.X, e.Y);
            if (n == null) return;
            if (n.Nodes.Count > 0 && !CellEdit) SetExpanded(n, !n.Expanded, eTreeAction.Mouse);
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            base.OnMouseWheel(e);
            if (!m_VScroll.Visible) return;
            int v = m_VScroll.Value - Math.Sign(e.Delta) * 3;
            m_VScroll.Value = Math.Max(0, Math.Min(m_VScroll.Maximum - m_VScroll.LargeChange + 1 < 0 ? 0 : m_VScroll.Maximum, v));
        }

        private Cell CellAt(Node n, int row, int x)
        {
            if (Columns.Count == 0) return n.Cells[0];
            List<Rectangle> cols = ColumnRects();
            for (int i = 0; i < cols.Count && i < n.Cells.Count; i++)
                if (x >= cols[i].Left && x < cols[i].Right) return n.Cells[i];
            return n.Cells[0];
        }

        protected override bool IsInputKey(Keys keyData)
        {
            switch (keyData & Keys.KeyCode)
            {
                case Keys.Up: case Keys.Down: case Keys.Left: case Keys.Right: case Keys.Home: case Keys.End:
                    return true;
            }
            return base.IsInputKey(keyData);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.Handled) return;
            List<Node> rows = VisibleNodes();
            Node cur = SelectedNode;
            int i = cur == null ? -1 : rows.IndexOf(cur);
            switch (e.KeyCode)
            {
                case Keys.Down:
                    if (i + 1 < rows.Count) SelectNode(rows[i + 1], eTreeAction.Keyboard);
                    e.Handled = true;
                    break;
                case Keys.Up:
                    if (i > 0) SelectNode(rows[i - 1], eTreeAction.Keyboard);
                    e.Handled = true;
                    break;
                case Keys.Home:
                    if (rows.Count > 0) SelectNode(rows[0], eTreeAction.Keyboard);
                    e.Handled = true;
                    break;
                case Keys.End:
                    if (rows.Count > 0) SelectNode(rows[rows.Count - 1], eTreeAction.Keyboard);
                    e.Handled = true;
                    break;
                case Keys.Right:
                    if (cur == null) break;
                    if (cur.Nodes.Count > 0 && !cur.Expanded) SetExpanded(cur, true, eTreeAction.Keyboard);
                    else if (Columns.Count > 1 && CellEdit) MoveCell(cur, 1);
                    e.Handled = true;
                    break;
                case Keys.Left:
                    if (cur == null) break;
                    if (cur.Nodes.Count > 0 && cur.Expanded) SetExpanded(cur, false, eTreeAction.Keyboard);
                    else if (Columns.Count > 1 && CellEdit && cur.Cells.IndexOf(cur.SelectedCell) > 0) MoveCell(cur, -1);
                    else if (cur.Parent != null) SelectNode(cur.Parent, eTreeAction.Keyboard);
                    e.Handled = true;
                    break;
                case Keys.F2:
                    if (cur != null && CellEdit && cur.SelectedCell != null && cur.SelectedCell.IsEditable) EditCell(cur.SelectedCell, eTreeAction.Keyboard);
                    e.Handled = true;
                    break;
            }
        }

        private void MoveCell(Node n, int delta)
        {
            int idx = n.Cells.IndexOf(n.SelectedCell) + delta;
            if (idx < 0 || idx >= n.Cells.Count) return;
            n.SelectedCell = n.Cells[idx];
        }

        private void ToggleCheck(Cell cell, eTreeAction action)
        {
            CheckState next = cell.CheckState == CheckState.Unchecked ? CheckState.Checked
                : cell.CheckState == CheckState.Checked && cell.CheckBoxThreeState ? CheckState.Indeterminate : CheckState.Unchecked;
            var e = new AdvTreeCellBeforeCheckEventArgs(action, cell);
            BeforeCheck?.Invoke(this, e);
            if (e.Cancel) return;
            cell.CheckState = next;
            AfterCheck?.Invoke(this, new AdvTreeCellEventArgs(action, cell));
        }

        internal void SelectNode(Node n, eTreeAction action, bool add = false)
        {
            if (n != null && !n.Selectable) return;
            if (!add && ((n == null && m_Selected.Count == 0) || (m_Selected.Count == 1 && m_Selected[0] == n))) return;
            EndCellEditing(false);
            if (!add) m_Selected.Clear();
            if (n != null && !m_Selected.Contains(n)) m_Selected.Add(n);
            if (n != null) ScrollIntoView(n);
            Invalidate();
            SelectionChanged?.Invoke(this, EventArgs.Empty);
        }

        internal void ScrollIntoView(Node n)
        {
            if (!m_VScroll.Visible) return;
            int row = VisibleNodes().IndexOf(n);
            if (row < 0) return;
            int visibleRows = Math.Max(1, ViewHeight / NodeHeight);
            if (row < m_VScroll.Value) m_VScroll.Value = row;
            else if (row >= m_VScroll.Value + visibleRows) m_VScroll.Value = Math.Min(m_VScroll.Maximum, row - visibleRows + 1);
        }

        internal void SetExpanded(Node n, bool expand, eTreeAction action)
        {
            if (n.Expanded == expand) return;
            var e = new AdvTreeNodeCancelEventArgs(action, n);
            if (expand) BeforeExpand?.Invoke(this, e); else BeforeCollapse?.Invoke(this, e);
            if (e.Cancel) return;
            EndCellEditing(false);
            n.SetExpandedValue(expand);
            if (!expand)
                foreach (Node s in m_Selected.ToArray())
                    if (IsAncestor(n, s)) m_Selected.Remove(s);
            NodesChanged();
        }

        /// <summary>Opens a TextBox over the cell to edit its text.</summary>
        internal void EditCell(Cell cell, eTreeAction action)
        {
            Node n = cell.Parent;
            if (n == null || n.TreeControl != this) return;
            EndCellEditing(false);
            n.EnsureVisible();
            int row = VisibleNodes().IndexOf(n);
            Rectangle r = CellRect(n, n.Cells.IndexOf(cell), row);
            if (r.Width <= 0) return;
            m_EditedCell = cell;
            m_Editor = new TextBox { BorderStyle = BorderStyle.FixedSingle, Text = cell.Text, Font = Font };
            m_Editor.SetBounds(r.X, r.Y, r.Width, r.Height);
            m_Editor.KeyDown += Editor_KeyDown;
            m_Editor.LostFocus += (s, e) => EndCellEditing(false);
            PrepareCellEditorControl?.Invoke(this, new PrepareCellEditorEventArgs(cell, m_Editor));
            Controls.Add(m_Editor);
            m_Editor.Focus();
            m_Editor.SelectAll();
            Invalidate();
        }

        private void Editor_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter) { e.Handled = true; e.SuppressKeyPress = true; EndCellEditing(false); Focus(); }
            else if (e.KeyCode == Keys.Escape) { e.Handled = true; e.SuppressKeyPress = true; EndCellEditing(true); Focus(); }
        }

        /// <summary>Closes the cell editor, keeping its text unless cancelled or refused by CellEditEnding.</summary>
        internal bool EndCellEditing(bool cancel)
        {
            if (m_EditedCell == null) return true;
            Cell cell = m_EditedCell;
            TextBox ed = m_Editor;
            string text = ed.Text;
            var e = new CellEditEventArgs(cell, eTreeAction.Code, text);
            CellEditEnding?.Invoke(this, e);
            if (e.Cancel && !cancel) return false;
            m_EditedCell = null;
            m_Editor = null;
            if (!cancel && !e.Cancel) cell.Text = e.NewText;
            ed.KeyDown -= Editor_KeyDown;
            Controls.Remove(ed);
            ed.Dispose();
            Invalidate();
            return true;
        }

    }


    /// <summary>Named styles of a tree.</summary>
    public class ElementStyleCollection : CollectionBase
    {
        public ElementStyle this[int index] => (ElementStyle)List[index];

        public ElementStyle this[string name]
        {
            get
            {
                foreach (ElementStyle s in List) if (s.Name == name) return s;
                return null;
            }
        }

        public int Add(ElementStyle style) => List.Add(style);
        public void AddRange(ElementStyle[] styles) { foreach (ElementStyle s in styles) List.Add(s); }
        public void Remove(ElementStyle style) => List.Remove(style);
    }
}
