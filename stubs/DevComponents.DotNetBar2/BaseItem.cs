// Stand-in for the commercial WinForms control suite: BaseItem, the item every toolbar, ribbon and menu entry derives
// from, and its collection. Items are shown through WinForms ToolStrip items (see ItemStrip).
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    /// <summary>One entry of a bar, ribbon or menu. The views that show it are ToolStrip items made by CreateView.</summary>
    [ToolboxItem(false), DesignTimeVisible(false)]
    public class BaseItem : Component
    {
        private string m_Text = "";
        private bool m_Visible = true;
        private bool m_Enabled = true;
        private string m_Tooltip = "";
        private readonly List<ToolStripItem> m_Views = new List<ToolStripItem>();

        /// <summary>The item's area as the last paint placed it.</summary>
        protected Rectangle m_Rect = Rectangle.Empty;

        public BaseItem()
        {
            SubItems = new SubItemsCollection(this);
        }

        public BaseItem(string name) : this() { Name = name; }
        public BaseItem(string name, string text) : this() { Name = name; m_Text = text ?? ""; }

        public event EventHandler Click;
        public event EventHandler TextChanged;
        public event MouseEventHandler MouseDown;
        public event MouseEventHandler MouseMove;
        public event MouseEventHandler MouseUp;
        public event EventHandler MouseEnter;

        public string Name { get; set; } = "";
        public string GlobalName { get; set; } = "";
        public string Category { get; set; } = "";
        public object Tag { get; set; }
        public bool BeginGroup { get; set; }
        public bool GlobalItem { get; set; }
        public bool CanCustomize { get; set; } = true;
        public bool Stretch { get; set; }
        public bool AutoCollapseOnClick { get; set; } = true;
        public eItemAlignment ItemAlignment { get; set; }
        public eDotNetBarStyle Style { get; set; } = eDotNetBarStyle.Office2007;
        public string Description { get; set; } = "";
        public eMenuVisibility MenuVisibility { get; set; }
        public bool RecentlyUsed { get; set; }
        public AccessibleRole AccessibleRole { get; set; } = AccessibleRole.Default;
        public string AccessibleName { get; set; }
        public string AccessibleDescription { get; set; }
        public Cursor Cursor { get; set; }
        public ShortcutsCollection Shortcuts { get; } = new ShortcutsCollection();
        public SubItemsCollection SubItems { get; }
        public BaseItem Parent { get; internal set; }

        /// <summary>The control that shows this item (or its top-level parent item).</summary>
        public Control ContainerControl
        {
            get
            {
                BaseItem i = this;
                while (i.Parent != null) i = i.Parent;
                return i.OwnerControl;
            }
        }

        internal Control OwnerControl { get; set; }

        public virtual string Text
        {
            get { return m_Text; }
            set
            {
                value = value ?? "";
                if (m_Text == value) return;
                m_Text = value;
                RefreshViews();
                TextChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public bool Visible
        {
            get { return m_Visible; }
            set
            {
                if (m_Visible == value) return;
                m_Visible = value;
                RefreshViews();
                NotifyLayoutChanged();
            }
        }

        public bool Enabled
        {
            get { return m_Enabled; }
            set
            {
                if (m_Enabled == value) return;
                m_Enabled = value;
                RefreshViews();
            }
        }

        public string Tooltip
        {
            get { return m_Tooltip; }
            set { m_Tooltip = value ?? ""; RefreshViews(); }
        }

        /// <summary>True while a view of the item is shown.</summary>
        public bool Displayed
        {
            get
            {
                foreach (ToolStripItem v in m_Views) if (v.Visible) return true;
                return false;
            }
        }

        /// <summary>True while the mouse is over a view of the item.</summary>
        protected bool IsMouseOver
        {
            get
            {
                foreach (ToolStripItem v in m_Views) if (v.Selected) return true;
                return false;
            }
        }

        public Rectangle Bounds
        {
            get
            {
                foreach (ToolStripItem v in m_Views) if (v.Visible) return v.Bounds;
                return m_Rect;
            }
        }

        public Rectangle DisplayRectangle => Bounds;

        private Size m_FixedViewSize = Size.Empty;

        /// <summary>The item's size as shown; setting it fixes the size of its views.</summary>
        public Size Size
        {
            get { return Bounds.Size; }
            set
            {
                m_FixedViewSize = value;
                m_Rect.Size = value;
                RefreshViews();
            }
        }


        /// <summary>Draws the item; the default view paints itself, so this only records the area.</summary>
        public virtual void Paint(ItemPaintArgs p)
        {
        }

        /// <summary>Works out the item's size; kept in m_Rect.</summary>
        public virtual void RecalcSize()
        {
            Size s = TextRenderer.MeasureText(Text ?? "", SystemFonts.MenuFont);
            m_Rect.Size = new Size(s.Width + 8, Math.Max(s.Height + 6, 22));
        }

        public void Refresh() { RefreshViews(); }

        internal void SetRect(Rectangle r) { m_Rect = r; }

        public void RaiseClick() { OnClick(); }

        protected virtual void OnClick()
        {
            Click?.Invoke(this, EventArgs.Empty);
            for (Control c = ContainerControl; c != null; c = c.Parent)
                if (c is RibbonControl r) { r.RaiseItemClick(this); break; }
        }

        internal void RaiseMouseDown(MouseEventArgs e) { MouseDown?.Invoke(this, e); }
        internal void RaiseMouseMove(MouseEventArgs e) { MouseMove?.Invoke(this, e); }
        internal void RaiseMouseUp(MouseEventArgs e) { MouseUp?.Invoke(this, e); }
        internal void RaiseMouseEnter() { MouseEnter?.Invoke(this, EventArgs.Empty); }
        internal event EventHandler ViewMouseLeave;
        internal void RaiseMouseLeave() { ViewMouseLeave?.Invoke(this, EventArgs.Empty); }

        public virtual BaseItem Copy()
        {
            var c = (BaseItem)Activator.CreateInstance(GetType());
            CopyToItem(c);
            return c;
        }

        protected virtual void CopyToItem(BaseItem copy)
        {
            copy.Name = Name;
            copy.Text = Text;
            copy.Tooltip = Tooltip;
            copy.Visible = Visible;
            copy.Enabled = Enabled;
            copy.Tag = Tag;
            copy.BeginGroup = BeginGroup;
            copy.Click += (s, e) => OnClick();
            foreach (BaseItem sub in SubItems) copy.SubItems.Add(sub.Copy());
        }

        // ---- views ----

        /// <summary>Makes the ToolStrip items that show this item; a container adds those of its sub items.</summary>
        internal virtual void CreateViews(IList<ToolStripItem> into)
        {
            if (!Visible) return;
            if (BeginGroup && into.Count > 0) into.Add(new ToolStripSeparator());
            ToolStripItem v = CreateView();
            if (v == null) return;
            AttachView(v);
            into.Add(v);
        }

        /// <summary>The view of a single item; a plain label by default.</summary>
        internal virtual ToolStripItem CreateView()
        {
            return new ItemLabelView(this);
        }

        internal void AttachView(ToolStripItem v)
        {
            m_Views.Add(v);
            // Mono's control host disposes its control when it is finalized, laying out its strip on the finalizer
            // thread, where measuring text fails and ends the program: a view goes with its strip instead.
            if (v is ToolStripControlHost) GC.SuppressFinalize(v);
            v.Disposed += (s, e) => m_Views.Remove(v);
            v.MouseEnter += (s, e) => RaiseMouseEnter();
            v.MouseLeave += (s, e) => RaiseMouseLeave();
            v.MouseDown += (s, e) => RaiseMouseDown(e);
            v.MouseMove += (s, e) => RaiseMouseMove(e);
            v.MouseUp += (s, e) => RaiseMouseUp(e);
            UpdateView(v);
        }

        internal IEnumerable<ToolStripItem> Views => m_Views.ToArray();

        /// <summary>Brings the item's views up to date with its properties.</summary>
        protected internal virtual void UpdateView(ToolStripItem v)
        {
            if (!(v is ToolStripSeparator))
            {
                bool bold;
                v.Text = TextMarkup.ToPlain(Text, out bold);
                if (bold && v.Font != null && !v.Font.Bold) v.Font = new Font(v.Font, FontStyle.Bold);
            }
            v.Enabled = Enabled;
            v.ToolTipText = Tooltip;
            v.Name = Name;
            v.AccessibleName = AccessibleName;
            v.AccessibleDescription = AccessibleDescription;
            if (!m_FixedViewSize.IsEmpty)
            {
                v.AutoSize = false;
                v.Size = m_FixedViewSize;
            }
        }

        protected void RefreshViews()
        {
            foreach (ToolStripItem v in m_Views.ToArray()) UpdateView(v);
        }

        /// <summary>Asks the control that shows the item to build its views again.</summary>
        internal void NotifyLayoutChanged()
        {
            (ContainerControl as IItemHost)?.ItemsChanged();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
                foreach (ToolStripItem v in m_Views.ToArray()) v.Dispose();
            base.Dispose(disposing);
        }

        public override string ToString() => string.IsNullOrEmpty(Name) ? Text : Name;
    }

    /// <summary>Item texts may carry simple markup (&lt;b&gt;, &lt;div&gt;, &lt;br/&gt;): shown as plain lines.</summary>
    internal static class TextMarkup
    {
        /// <summary>The text without its tags, a block or line break tag starting a new line; bold is true when
        /// the whole text is inside one &lt;b&gt; tag.</summary>
        internal static string ToPlain(string text, out bool bold)
        {
            bold = false;
            if (string.IsNullOrEmpty(text) || text.IndexOf('<') < 0) return text ?? "";
            string t = text.Trim();
            bold = t.StartsWith("<b>", StringComparison.OrdinalIgnoreCase) && t.EndsWith("</b>", StringComparison.OrdinalIgnoreCase)
                   && t.IndexOf("<b>", 3, StringComparison.OrdinalIgnoreCase) < 0;
            var sb = new System.Text.StringBuilder();
            int i = 0;
            while (i < text.Length)
            {
                int open = text.IndexOf('<', i);
                if (open < 0) { sb.Append(text, i, text.Length - i); break; }
                int close = text.IndexOf('>', open);
                if (close < 0) { sb.Append(text, i, text.Length - i); break; }
                sb.Append(text, i, open - i);
                string tag = text.Substring(open + 1, close - open - 1).Trim().ToLowerInvariant();
                if ((tag.StartsWith("div") || tag.StartsWith("br")) && sb.Length > 0) sb.Append(Environment.NewLine);
                i = close + 1;
            }
            return System.Net.WebUtility.HtmlDecode(sb.ToString());
        }
    }

    /// <summary>A control that shows items: told when they change so it can show them anew.</summary>
    internal interface IItemHost
    {
        void ItemsChanged();
    }

    /// <summary>The sub items of an item, or the items of a control.</summary>
    public class SubItemsCollection : CollectionBase
    {
        private readonly BaseItem m_Owner;
        private Control m_OwnerControl;

        public SubItemsCollection(BaseItem owner) { m_Owner = owner; }
        internal SubItemsCollection(Control ownerControl) { m_OwnerControl = ownerControl; }

        public BaseItem this[int index] => (BaseItem)List[index];

        public BaseItem this[string name]
        {
            get
            {
                foreach (BaseItem i in List) if (i.Name == name) return i;
                return null;
            }
        }

        public int Add(BaseItem item) => List.Add(item);

        public int Add(BaseItem item, int position)
        {
            if (position < 0 || position >= Count) return List.Add(item);
            List.Insert(position, item);
            return position;
        }

        public void AddRange(BaseItem[] items)
        {
            foreach (BaseItem i in items) List.Add(i);
        }

        public void Insert(int index, BaseItem item) => List.Insert(index, item);
        public void Remove(BaseItem item) { if (List.Contains(item)) List.Remove(item); }

        public void Remove(string name)
        {
            BaseItem i = this[name];
            if (i != null) Remove(i);
        }

        public bool Contains(BaseItem item) => List.Contains(item);
        public bool Contains(string name) => this[name] != null;
        public int IndexOf(BaseItem item) => List.IndexOf(item);

        protected override void OnInsertComplete(int index, object value)
        {
            var item = (BaseItem)value;
            item.Parent = m_Owner;
            if (m_OwnerControl != null) item.OwnerControl = m_OwnerControl;
            Changed();
        }

        protected override void OnRemoveComplete(int index, object value)
        {
            var item = (BaseItem)value;
            if (item.Parent == m_Owner) item.Parent = null;
            if (m_OwnerControl != null && item.OwnerControl == m_OwnerControl) item.OwnerControl = null;
            Changed();
        }

        protected override void OnClearComplete() { Changed(); }

        protected override void OnClear()
        {
            foreach (BaseItem i in List)
            {
                if (i.Parent == m_Owner) i.Parent = null;
                if (m_OwnerControl != null && i.OwnerControl == m_OwnerControl) i.OwnerControl = null;
            }
        }

        private void Changed()
        {
            if (m_OwnerControl is IItemHost h) h.ItemsChanged();
            else m_Owner?.NotifyLayoutChanged();
        }
    }

    /// <summary>The keyboard shortcuts of an item.</summary>
    public class ShortcutsCollection : List<eShortcut>
    {
    }

    /// <summary>What an item's Paint gets.</summary>
    public class ItemPaintArgs : EventArgs
    {
        public ItemPaintArgs(Control control, Graphics g)
        {
            ContainerControl = control;
            Graphics = g;
        }

        public Graphics Graphics { get; }
        public Control ContainerControl { get; }
        public Font Font => ContainerControl?.Font ?? SystemFonts.MenuFont;
    }

    /// <summary>The default view: the item's text, and its Paint drawn over it.</summary>
    internal class ItemLabelView : ToolStripLabel
    {
        internal readonly BaseItem Item;

        public ItemLabelView(BaseItem item) { Item = item; }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            PaintItem(Item, this, e);
        }

        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            Item.RaiseClick();
        }

        /// <summary>Lets an item that draws itself paint over its view, in the view's own coordinates.</summary>
        internal static void PaintItem(BaseItem item, ToolStripItem view, PaintEventArgs e)
        {
            item.SetRect(new Rectangle(Point.Empty, view.Size));
            item.Paint(new ItemPaintArgs(view.Owner, e.Graphics));
        }
    }

}
