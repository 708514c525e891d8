// Stand-in for the commercial WinForms control suite: bars and docking (DotNetBarManager, DockSite, Bar,
// DockContainerItem, PanelDockContainer, DocumentDockContainer). Bars are WinForms controls with a caption,
// a close and a pin button; a dock site lays its visible bars out side by side or one above the other.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    /// <summary>
    /// Imitates bars and docking with plain WinForms controls. A Bar either shows an item strip,
    /// or, in dock-container layout, the control of its selected DockContainerItem, with a tab
    /// strip when more than one item is visible. The Bar paints its own caption with close and pin
    /// glyphs, and clicks are tested against the rectangles recorded during that painting. A
    /// DockSite sizes itself to its visible bars, taking each size from its DocumentDockContainer
    /// tree when the bar appears there, and the last bar fills the space that remains.
    /// DotNetBarManager only holds references and gathers bars from its dock sites.
    /// </summary>
    public class RenderBarEventArgs : EventArgs
    {
        public RenderBarEventArgs(Bar bar, Graphics g, eBarRenderPart part, Rectangle bounds)
        {
            Bar = bar;
            Graphics = g;
            Part = part;
            Bounds = bounds;
        }

        public Bar Bar { get; }
        public Graphics Graphics { get; }
        public eBarRenderPart Part { get; }

        /// <summary>Where the part is drawn; a handler may move it.</summary>
        public Rectangle Bounds;

        public bool Cancel { get; set; }
    }

    public delegate void RenderBarEventHandler(object sender, RenderBarEventArgs e);

    public class BarClosingEventArgs : EventArgs
    {
        public bool Cancel { get; set; }
    }

    public delegate void BarClosingEventHandler(object sender, BarClosingEventArgs e);

    public class AutoHideDisplayEventArgs : EventArgs
    {
        public AutoHideDisplayEventArgs(bool displayed) { Displayed = displayed; }
        public bool Displayed { get; }
        public Rectangle DisplayRectangle { get; set; }
        public bool Cancel { get; set; }
    }

    public delegate void AutoHideDisplayEventHandler(object sender, AutoHideDisplayEventArgs e);

    public class DockTabClosingEventArgs : EventArgs
    {
        public DockTabClosingEventArgs(DockContainerItem item) { DockContainerItem = item; }
        public DockContainerItem DockContainerItem { get; }
        public bool Cancel { get; set; }
    }

    public delegate void DockTabClosingEventHandler(object sender, DockTabClosingEventArgs e);

    /// <summary>A toolbar, status bar or dock window.</summary>
    public class Bar : Control, ISupportInitialize, IItemHost
    {
        private readonly ItemStrip m_Strip;
        private readonly ToolStrip m_Tabs;
        private bool m_AutoHide;
        private eLayoutType m_LayoutType;
        private eBarType m_BarType;
        private eGrabHandleStyle m_GrabHandleStyle;
        private Rectangle m_CloseRect, m_PinRect;
        private DockContainerItem m_SelectedDockItem;
        private int m_Init;

        public Bar()
        {
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer | ControlStyles.AllPaintingInWmPaint, true);
            Items = new SubItemsCollection(this);
            m_Strip = new ItemStrip(Items) { Dock = DockStyle.None, AutoSize = false };
            m_Tabs = new ToolStrip { Dock = DockStyle.None, GripStyle = ToolStripGripStyle.Hidden, RenderMode = ToolStripRenderMode.System, Visible = false };
            Controls.Add(m_Strip);
            Controls.Add(m_Tabs);
            BackgroundStyle = new ElementStyle();
        }

        public Bar(string text) : this() { Text = text; }

        public event BarClosingEventHandler Closing;
        public event EventHandler AutoHideChanged;
        public event AutoHideDisplayEventHandler AutoHideDisplay;
        public event DockTabClosingEventHandler DockTabClosing;

        public SubItemsCollection Items { get; }
        public ElementStyle BackgroundStyle { get; }
        public bool AutoCreateCaptionMenu { get; set; } = true;
        public bool AutoSyncBarCaption { get; set; }
        public bool CanHide { get; set; }
        public bool CanCustomize { get; set; } = true;
        public bool CloseSingleTab { get; set; }
        public bool Stretch { get; set; }
        public bool AntiAlias { get; set; }
        public int ItemSpacing { get; set; }
        public Color CaptionForeColor { get; set; } = Color.Empty;
        /// <summary>
        /// Style is only stored here: the caption is always painted in system colors, whereas the
        /// library renders bars in the chosen visual style.
        /// </summary>
        public eDotNetBarStyle Style { get; set; }
        public string LicenseKey { get; set; }

        public eLayoutType LayoutType { get { return m_LayoutType; } set { m_LayoutType = value; PerformLayout(); Invalidate(); } }
        public eBarType BarType { get { return m_BarType; } set { m_BarType = value; PerformLayout(); } }
        public eGrabHandleStyle GrabHandleStyle { get { return m_GrabHandleStyle; } set { m_GrabHandleStyle = value; PerformLayout(); Invalidate(); } }

        private bool HasCaption => m_GrabHandleStyle == eGrabHandleStyle.Caption;
        private int CaptionHeight => HasCaption ? Math.Max(18, Font.Height + 4) : 0;

        public bool AutoHide
        {
            get { return m_AutoHide; }
            set
            {
                if (m_AutoHide == value) return;
                m_AutoHide = value;
                PerformLayout();
                Invalidate();
                AutoHideChanged?.Invoke(this, EventArgs.Empty);
                AutoHideDisplay?.Invoke(this, new AutoHideDisplayEventArgs(!value));
                Parent?.PerformLayout();
            }
        }

        /// <summary>The dock item whose control is shown.</summary>
        public DockContainerItem SelectedDockContainerItem
        {
            get { return m_SelectedDockItem; }
            set
            {
                m_SelectedDockItem = value;
                if (AutoSyncBarCaption && value != null) Text = value.Text;
                foreach (ToolStripItem i in m_Tabs.Items)
                    if (i is ToolStripButton b) b.Checked = b.Tag == value;
                PerformLayout();
            }
        }

        public int SelectedDockTab
        {
            get { return m_SelectedDockItem == null ? -1 : Items.IndexOf(m_SelectedDockItem); }
            set { if (value >= 0 && value < Items.Count) SelectedDockContainerItem = Items[value] as DockContainerItem; }
        }

        public void BeginInit() { m_Init++; }

        public void EndInit()
        {
            if (m_Init > 0) m_Init--;
            if (m_Init == 0) ItemsChanged();
        }

        public void ItemsChanged()
        {
            if (m_Init > 0) return;
            if (m_LayoutType == eLayoutType.DockContainer)
            {
                var old = new List<ToolStripItem>();
                foreach (ToolStripItem i in m_Tabs.Items) old.Add(i);
                m_Tabs.Items.Clear();
                foreach (ToolStripItem i in old) i.Dispose();
                var docks = DockItems();
                if (m_SelectedDockItem == null || !docks.Contains(m_SelectedDockItem))
                    m_SelectedDockItem = docks.Count > 0 ? docks[0] : null;
                foreach (DockContainerItem d in docks)
                {
                    DockContainerItem item = d;
                    var b = new ToolStripButton(d.Text, d.Image) { Checked = d == m_SelectedDockItem, DisplayStyle = ToolStripItemDisplayStyle.ImageAndText, Tag = d };
                    b.Click += (s, e) => SelectedDockContainerItem = item;
                    m_Tabs.Items.Add(b);
                }
                if (AutoSyncBarCaption && m_SelectedDockItem != null) Text = m_SelectedDockItem.Text;
            }
            else
                m_Strip.RequestRebuild();
            PerformLayout();
        }

        private List<DockContainerItem> DockItems()
        {
            var l = new List<DockContainerItem>();
            foreach (BaseItem i in Items) if (i is DockContainerItem d && d.Visible) l.Add(d);
            return l;
        }

        public void RecalcLayout() { ItemsChanged(); }

        protected override void OnLayout(LayoutEventArgs e)
        {
            int top = CaptionHeight;
            Rectangle area = new Rectangle(0, top, Width, Math.Max(0, Height - top));
            if (m_LayoutType == eLayoutType.DockContainer)
            {
                m_Strip.Visible = false;
                var docks = DockItems();
                m_Tabs.Visible = docks.Count > 1 && !m_AutoHide;
                if (m_Tabs.Visible)
                {
                    int th = m_Tabs.GetPreferredSize(Size.Empty).Height;
                    m_Tabs.SetBounds(0, Height - th, Width, th);
                    area.Height = Math.Max(0, area.Height - th);
                }
                foreach (DockContainerItem d in docks)
                {
                    if (d.Control == null) continue;
                    if (d.Control.Parent != this) Controls.Add(d.Control);
                    bool shown = d == m_SelectedDockItem && !m_AutoHide;
                    d.Control.Visible = shown;
                    if (shown) d.Control.Bounds = area;
                }
            }
            else
            {
                m_Tabs.Visible = false;
                m_Strip.Visible = !m_AutoHide;
                m_Strip.Bounds = area;
            }
        }

        /// <summary>Lets a subclass move or skip a caption part before it is drawn.</summary>
        protected virtual void OnPreRender(RenderBarEventArgs e)
        {
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (!HasCaption) return;
            Graphics g = e.Graphics;
            int h = CaptionHeight;
            var cap = new Rectangle(0, 0, Width, h);
            Color back = SystemColors.ControlLight;
            using (var b = new SolidBrush(back)) g.FillRectangle(b, cap);
            Color fore = CaptionForeColor.IsEmpty ? SystemColors.ControlText : CaptionForeColor;
            int right = Width;
            m_CloseRect = Rectangle.Empty;
            m_PinRect = Rectangle.Empty;
            if (CanHide)
            {
                var re = new RenderBarEventArgs(this, g, eBarRenderPart.CaptionClose, new Rectangle(right - h, 0, h, h));
                OnPreRender(re);
                m_CloseRect = re.Bounds;
                if (!re.Cancel)
                    using (var p = new Pen(fore, 1.5f))
                    {
                        Rectangle r = Rectangle.Inflate(re.Bounds, -5, -5);
                        g.DrawLine(p, r.Left, r.Top, r.Right, r.Bottom);
                        g.DrawLine(p, r.Right, r.Top, r.Left, r.Bottom);
                    }
                right = Math.Min(right, m_CloseRect.Left);
            }
            if (Parent is DockSite)
            {
                var re = new RenderBarEventArgs(this, g, eBarRenderPart.CaptionPin, new Rectangle(right - h, 0, h, h));
                OnPreRender(re);
                m_PinRect = re.Bounds;
                if (!re.Cancel)
                    using (var p = new Pen(fore))
                    {
                        Rectangle r = Rectangle.Inflate(re.Bounds, -5, -5);
                        if (m_AutoHide)
                        {
                            g.DrawRectangle(p, r.Left + 3, r.Top + 2, r.Width - 3, r.Height - 5);
                            g.DrawLine(p, r.Left, r.Top + r.Height / 2, r.Left + 3, r.Top + r.Height / 2);
                        }
                        else
                        {
                            g.DrawRectangle(p, r.Left + 2, r.Top, r.Width - 5, r.Height - 3);
                            g.DrawLine(p, r.Left + r.Width / 2, r.Bottom - 3, r.Left + r.Width / 2, r.Bottom);
                        }
                    }
                right = Math.Min(right, m_PinRect.Left);
            }
            TextRenderer.DrawText(g, Text, Font, new Rectangle(4, 0, Math.Max(0, right - 4), h), fore,
                TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis | TextFormatFlags.SingleLine);
        }

        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            if (e.Button != MouseButtons.Left) return;
            if (!m_CloseRect.IsEmpty && m_CloseRect.Contains(e.Location)) { CloseBar(); return; }
            if (!m_PinRect.IsEmpty && m_PinRect.Contains(e.Location)) AutoHide = !AutoHide;
            else if (m_AutoHide && e.Y < CaptionHeight) AutoHide = false;
        }

        /// <summary>Hides the bar unless a Closing handler cancels.</summary>
        internal void CloseBar()
        {
            if (m_LayoutType == eLayoutType.DockContainer && m_SelectedDockItem != null && DockItems().Count > 1)
            {
                var t = new DockTabClosingEventArgs(m_SelectedDockItem);
                DockTabClosing?.Invoke(this, t);
                if (t.Cancel) return;
                m_SelectedDockItem.Visible = false;
                ItemsChanged();
                return;
            }
            var e = new BarClosingEventArgs();
            Closing?.Invoke(this, e);
            if (e.Cancel) return;
            Visible = false;
        }

        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
            Invalidate();
        }

        protected override void OnVisibleChanged(EventArgs e)
        {
            base.OnVisibleChanged(e);
            Parent?.PerformLayout();
        }

        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            ItemsChanged();
        }

        /// <summary>Height the bar takes while auto-hidden: its caption only.</summary>
        internal int CollapsedExtent => Math.Max(CaptionHeight, 18);
    }


    /// <summary>An item of a dock bar whose control fills the bar while it is selected.</summary>
    public class DockContainerItem : BaseItem
    {
        private Control m_Control;

        public DockContainerItem() { }
        public DockContainerItem(string name) : base(name) { }
        public DockContainerItem(string name, string text) : base(name, text) { }

        public Image Image { get; set; }
        public Size MinimumSize { get; set; }
        public Size DefaultFloatingSize { get; set; }

        public Control Control
        {
            get { return m_Control; }
            set
            {
                m_Control = value;
                if (value is PanelDockContainer p) p.DockContainerItem = this;
                NotifyLayoutChanged();
            }
        }

        public bool Selected
        {
            get { return (ContainerControl as Bar)?.SelectedDockContainerItem == this; }
            set { if (value && ContainerControl is Bar b) b.SelectedDockContainerItem = this; }
        }
    }

    /// <summary>The panel a dock item shows. A form may take it as its cancel button: Escape then clicks it.</summary>
    public class PanelDockContainer : PanelEx, IButtonControl
    {
        public DialogResult DialogResult { get; set; }

        public void NotifyDefault(bool value) { }

        public void PerformClick() { OnClick(EventArgs.Empty); }

        public DockContainerItem DockContainerItem { get; set; }
    }

    /// <summary>One entry of a dock site's layout: a bar or a group of entries.</summary>
    public abstract class DocumentBaseContainer
    {
        internal abstract void CollectBars(List<Bar> into);
    }

    /// <summary>A bar in a dock site's layout with its size.</summary>
    public class DocumentBarContainer : DocumentBaseContainer
    {
        public DocumentBarContainer() { }

        public DocumentBarContainer(Bar bar, int width, int height)
        {
            Bar = bar;
            m_Size = new Size(width, height);
        }

        public Bar Bar { get; set; }

        private readonly Size m_Size;

        /// <summary>Size the bar was given in the layout.</summary>
        internal Size LayoutSize => m_Size;

        internal override void CollectBars(List<Bar> into) { if (Bar != null) into.Add(Bar); }
    }

    /// <summary>Entries of a dock site laid side by side (Horizontal) or one above the other (Vertical).</summary>
    public class DocumentDockContainer : DocumentBaseContainer
    {
        public DocumentDockContainer() { }

        public DocumentDockContainer(DocumentBaseContainer[] documents, eOrientation orientation)
        {
            Documents.AddRange(documents);
            Orientation = orientation;
        }

        public List<DocumentBaseContainer> Documents { get; } = new List<DocumentBaseContainer>();
        public eOrientation Orientation { get; set; }

        internal override void CollectBars(List<Bar> into) { foreach (DocumentBaseContainer d in Documents) d.CollectBars(into); }
    }

    /// <summary>A side of the form where bars dock; takes the room its visible bars need, none when all are hidden.</summary>
    public class DockSite : Panel
    {
        private DocumentDockContainer m_Document;

        public DocumentDockContainer DocumentDockContainer
        {
            get { return m_Document; }
            set { m_Document = value; PerformLayout(); }
        }


        private List<Bar> OrderedBars()
        {
            var bars = new List<Bar>();
            m_Document?.CollectBars(bars);
            foreach (Control c in Controls)
                if (c is Bar b && !bars.Contains(b)) bars.Add(b);
            bars.RemoveAll(b => b.Parent != this);
            return bars;
        }

        private Size SizeOf(Bar b)
        {
            var all = new List<DocumentBarContainer>();
            Collect(m_Document, all);
            foreach (DocumentBarContainer d in all) if (d.Bar == b) return d.LayoutSize;
            return b.Size;
        }

        private static void Collect(DocumentBaseContainer c, List<DocumentBarContainer> into)
        {
            if (c is DocumentBarContainer b) into.Add(b);
            else if (c is DocumentDockContainer d) foreach (DocumentBaseContainer x in d.Documents) Collect(x, into);
        }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            PerformLayout();
        }

        protected override void OnLayout(LayoutEventArgs levent)
        {
            var visible = OrderedBars().FindAll(b => b.Visible);
            bool vertical = Dock == DockStyle.Left || Dock == DockStyle.Right;
            bool horizontal = Dock == DockStyle.Top || Dock == DockStyle.Bottom;
            bool sideBySide = m_Document != null ? m_Document.Orientation == eOrientation.Horizontal : horizontal;
            if (vertical || horizontal)
            {
                int need = 0;
                foreach (Bar b in visible)
                {
                    Size s = SizeOf(b);
                    int ext = b.AutoHide ? b.CollapsedExtent : (vertical ? s.Width : s.Height);
                    if (vertical == sideBySide) need += ext; else need = Math.Max(need, ext);
                }
                if (vertical && Width != need) Width = need;
                if (horizontal && Height != need) Height = need;
            }
            int pos = 0;
            for (int i = 0; i < visible.Count; i++)
            {
                Bar b = visible[i];
                Size s = SizeOf(b);
                bool last = i == visible.Count - 1;
                if (sideBySide)
                {
                    int w = b.AutoHide ? b.CollapsedExtent : last ? Math.Max(0, Width - pos) : s.Width;
                    b.SetBounds(pos, 0, w, Height);
                    pos += w;
                }
                else
                {
                    int h = b.AutoHide ? b.CollapsedExtent : last ? Math.Max(0, Height - pos) : s.Height;
                    b.SetBounds(0, pos, Width, h);
                    pos += h;
                }
            }
        }
    }

    /// <summary>Keeps the bars and dock sites of a form, and the shortcuts it lets through to the focused control.</summary>
    public class DotNetBarManager : Component
    {
        public DotNetBarManager() { }
        public DotNetBarManager(IContainer container) { container?.Add(this); }

        public ShortcutsCollection AutoDispatchShortcuts { get; } = new ShortcutsCollection();
        private Form m_ParentForm;

        /// <summary>The form whose keys the manager watches.</summary>
        public Form ParentForm
        {
            get { return m_ParentForm; }
            set { m_ParentForm = value; ItemShortcuts.Register(value, this); }
        }
        public DockSite TopDockSite { get; set; }
        public DockSite BottomDockSite { get; set; }
        public DockSite LeftDockSite { get; set; }
        public DockSite RightDockSite { get; set; }
        public DockSite ToolbarTopDockSite { get; set; }
        public DockSite ToolbarBottomDockSite { get; set; }
        public DockSite ToolbarLeftDockSite { get; set; }
        public DockSite ToolbarRightDockSite { get; set; }
        public bool EnableFullSizeDock { get; set; } = true;
        public eDotNetBarStyle Style { get; set; }
        public string LicenseKey { get; set; }
        public ImageList Images { get; set; }

        /// <summary>Every bar in the manager's dock sites.</summary>
        public IList<Bar> Bars
        {
            get
            {
                var l = new List<Bar>();
                foreach (DockSite s in new[] { TopDockSite, BottomDockSite, LeftDockSite, RightDockSite, ToolbarTopDockSite, ToolbarBottomDockSite, ToolbarLeftDockSite, ToolbarRightDockSite })
                    if (s != null)
                        foreach (Control c in s.Controls)
                            if (c is Bar b) l.Add(b);
                // The list is rebuilt from the eight dock sites on every read, so adding to it
                // changes nothing, unlike the library, whose Bars collection also takes new bars
                // through Add.
                return l;
            }
        }
    }
}
