// Stand-in for the commercial WinForms control suite: the tab control (TabControl, TabItem, TabControlPanel).
// A row of tab buttons (WinForms ToolStrip) on the chosen side and the selected tab's panel filling the rest.
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    /// <summary>One tab; its attached panel is shown while it is selected.</summary>
    [ToolboxItem(false), DesignTimeVisible(false)]
    public class TabItem : Component
    {
        private string m_Text = "";
        private bool m_Visible = true;
        private Control m_Attached;

        public TabItem() { }
        public TabItem(IContainer container) { container?.Add(this); }

        public string Name { get; set; } = "";
        public object Tag { get; set; }
        public string Tooltip { get; set; } = "";
        public Image Image { get; set; }
        /// <summary>
        /// BackColor and BackColor2 are kept but never painted in this stub, so each tab button
        /// shows the ToolStrip's system colours, whereas the suite's tab control fills the tab with
        /// these colours.
        /// </summary>
        public Color BackColor { get; set; } = Color.Empty;
        public Color BackColor2 { get; set; } = Color.Empty;
        public TabControl Parent { get; internal set; }

        public string Text
        {
            get { return m_Text; }
            set { m_Text = value ?? ""; Parent?.TabsChanged(); }
        }

        public bool Visible
        {
            get { return m_Visible; }
            set { m_Visible = value; Parent?.TabsChanged(); }
        }

        public Control AttachedControl
        {
            get { return m_Attached; }
            set
            {
                m_Attached = value;
                if (value is TabControlPanel p) p.TabItem = this;
            }
        }

        public bool IsSelected => Parent != null && Parent.SelectedTab == this;

        public void Select() { if (Parent != null) Parent.SelectedTab = this; }

        public override string ToString() => Text;
    }

    public class TabsCollection : CollectionBase
    {
        private readonly TabControl m_Owner;
        internal TabsCollection(TabControl owner) { m_Owner = owner; }

        public TabItem this[int index] => (TabItem)List[index];

        public TabItem this[string name]
        {
            get
            {
                foreach (TabItem t in List) if (t.Name == name) return t;
                return null;
            }
        }

        public int Add(TabItem tab) => List.Add(tab);
        public void AddRange(TabItem[] tabs) { foreach (TabItem t in tabs) List.Add(t); }
        public void Insert(int index, TabItem tab) => List.Insert(index, tab);
        public void Remove(TabItem tab) { if (List.Contains(tab)) List.Remove(tab); }
        public bool Contains(TabItem tab) => List.Contains(tab);
        public int IndexOf(TabItem tab) => List.IndexOf(tab);

        protected override void OnInsertComplete(int index, object value) { ((TabItem)value).Parent = m_Owner; m_Owner.TabsChanged(); }
        protected override void OnRemoveComplete(int index, object value) { ((TabItem)value).Parent = null; m_Owner.TabsChanged(); }
        protected override void OnClearComplete() { m_Owner.TabsChanged(); }
    }

    /// <summary>The panel of one tab.</summary>
    public class TabControlPanel : PanelEx
    {
        public TabItem TabItem { get; set; }
    }


    /// <summary>Tabs on one side and the selected tab's panel.</summary>
    public class TabControl : Control, ISupportInitialize
    {
        private readonly ToolStrip m_Strip;
        private TabItem m_Selected;
        private int m_SelectedIndex = -1;
        private bool m_TabsVisible = true;
        private eTabStripAlignment m_Alignment;
        private int m_Init;

        public TabControl()
        {
            Tabs = new TabsCollection(this);
            m_Strip = new ToolStrip { Dock = DockStyle.None, GripStyle = ToolStripGripStyle.Hidden, RenderMode = ToolStripRenderMode.System, CanOverflow = true };
            Controls.Add(m_Strip);
            ColorScheme = new TabColorScheme();
        }


        public TabsCollection Tabs { get; }
        public TabColorScheme ColorScheme { get; }
        /// <summary>
        /// Only stored: tabs cannot be dragged to a new place in this stub, while the suite's
        /// control lets the user reorder tabs when this is true.
        /// </summary>
        public bool CanReorderTabs { get; set; }
        public Font SelectedTabFont { get; set; }
        /// <summary>
        /// Style and TabLayoutType are stored but change nothing here; in the suite they choose how
        /// the tabs are drawn and how they are sized in the row.
        /// </summary>
        public eTabStripStyle Style { get; set; }
        public eTabLayoutType TabLayoutType { get; set; }
        public string LicenseKey { get; set; }
        /// <summary>
        /// Kept but never read: tab buttons take only TabItem.Image, while the suite can also take
        /// a tab's image from this list by index.
        /// </summary>
        public ImageList ImageList { get; set; }

        public eTabStripAlignment TabAlignment
        {
            get { return m_Alignment; }
            set { m_Alignment = value; PerformLayout(); }
        }

        public bool TabsVisible
        {
            get { return m_TabsVisible; }
            set { m_TabsVisible = value; PerformLayout(); }
        }

        public TabItem SelectedTab
        {
            get { return m_Selected; }
            set { Select(value); }
        }

        public int SelectedTabIndex
        {
            get { return m_Selected != null ? Tabs.IndexOf(m_Selected) : m_SelectedIndex; }
            set
            {
                m_SelectedIndex = value;
                if (value >= 0 && value < Tabs.Count) Select(Tabs[value]);
            }
        }


        public void BeginInit() { m_Init++; }

        public void EndInit()
        {
            if (m_Init > 0) m_Init--;
            if (m_Init == 0)
            {
                if (m_Selected == null && Tabs.Count > 0)
                    Select(Tabs[m_SelectedIndex >= 0 && m_SelectedIndex < Tabs.Count ? m_SelectedIndex : 0]);
                TabsChanged();
            }
        }

        public void RecalcLayout() { TabsChanged(); }

        private void Select(TabItem tab)
        {
            if (tab == m_Selected) return;
            m_Selected = tab;
            if (tab != null) m_SelectedIndex = Tabs.IndexOf(tab);
            if (m_Init > 0) return;
            foreach (ToolStripItem i in m_Strip.Items)
                if (i is ToolStripButton b)
                {
                    b.Checked = b.Tag == tab;
                    b.Font = b.Checked && SelectedTabFont != null ? SelectedTabFont : m_Strip.Font;
                }
            PerformLayout();
        }

        internal void TabsChanged()
        {
            if (m_Init > 0) return;
            if (m_Selected == null && Tabs.Count > 0)
            {
                int i = m_SelectedIndex >= 0 && m_SelectedIndex < Tabs.Count ? m_SelectedIndex : 0;
                m_Selected = Tabs[i];
            }
            m_Strip.SuspendLayout();
            var old = new System.Collections.Generic.List<ToolStripItem>();
            foreach (ToolStripItem i in m_Strip.Items) old.Add(i);
            m_Strip.Items.Clear();
            foreach (ToolStripItem i in old) i.Dispose();
            foreach (TabItem t in Tabs)
            {
                if (!t.Visible) continue;
                TabItem tab = t;
                var b = new ToolStripButton(t.Text, t.Image) { Checked = t == m_Selected, ToolTipText = t.Tooltip, Tag = t };
                if (t == m_Selected && SelectedTabFont != null) b.Font = SelectedTabFont;
                b.Click += (s, e) => Select(tab);
                m_Strip.Items.Add(b);
            }
            m_Strip.ResumeLayout(true);
            PerformLayout();
        }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            PerformLayout();
        }

        protected override void OnLayout(LayoutEventArgs e)
        {
            Rectangle area = ClientRectangle;
            m_Strip.Visible = m_TabsVisible;
            if (m_TabsVisible)
            {
                bool side = m_Alignment == eTabStripAlignment.Left || m_Alignment == eTabStripAlignment.Right;
                m_Strip.LayoutStyle = side ? ToolStripLayoutStyle.VerticalStackWithOverflow : ToolStripLayoutStyle.HorizontalStackWithOverflow;
                Size p = m_Strip.GetPreferredSize(Size.Empty);
                switch (m_Alignment)
                {
                    case eTabStripAlignment.Bottom:
                        m_Strip.SetBounds(0, Height - p.Height, Width, p.Height);
                        area.Height -= p.Height;
                        break;
                    case eTabStripAlignment.Left:
                        m_Strip.SetBounds(0, 0, p.Width, Height);
                        area.X += p.Width; area.Width -= p.Width;
                        break;
                    case eTabStripAlignment.Right:
                        m_Strip.SetBounds(Width - p.Width, 0, p.Width, Height);
                        area.Width -= p.Width;
                        break;
                    default:
                        m_Strip.SetBounds(0, 0, Width, p.Height);
                        area.Y += p.Height; area.Height -= p.Height;
                        break;
                }
            }
            foreach (Control c in Controls)
            {
                if (c == m_Strip) continue;
                bool shown = m_Selected != null && m_Selected.AttachedControl == c;
                c.Visible = shown;
                if (shown) c.Bounds = area;
            }
        }
    }

    /// <summary>Colours of the tab row; kept as set.</summary>
    [TypeConverter(typeof(ExpandableObjectConverter))]
    public class TabColorScheme
    {
    }
}
