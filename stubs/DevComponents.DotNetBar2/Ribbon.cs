// Stand-in for the commercial WinForms control suite: the office-style forms and the ribbon (RibbonControl,
// RibbonTabItem, RibbonPanel, RibbonBar, the quick access toolbar), built on WinForms Form, Panel and ToolStrip.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    /// <summary>A form in the suite's look: a plain WinForms form.</summary>
    public class Office2007Form : Form
    {
        /// <summary>
        /// EnableGlass, RenderFormIcon, CaptionVisible and the corner sizes are only stored, and no
        /// code in this stub reads them. The form therefore keeps the standard Windows caption and
        /// border, unlike the suite's form, which draws its own Office-style frame.
        /// </summary>
        public bool EnableGlass { get; set; } = true;
        public bool RenderFormIcon { get; set; } = true;
        public bool CaptionVisible { get; set; } = true;
        public int BottomLeftCornerSize { get; set; }
        public int BottomRightCornerSize { get; set; }
        public int TopLeftCornerSize { get; set; }
        public int TopRightCornerSize { get; set; }
        public string TitleText { get { return Text; } set { Text = value; } }

        /// <summary>Keys not taken by the form's own handling go to the items that have them as shortcut.</summary>
        protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
        {
            if (base.ProcessCmdKey(ref msg, keyData)) return true;
            return ItemShortcuts.Dispatch(this, keyData);
        }
    }

    /// <summary>A form that hosts a ribbon; draws its border and caption parts through overridable methods.</summary>
    public class Office2007RibbonForm : Office2007Form
    {
        public Office2007RibbonForm()
        {
            SetStyle(ControlStyles.ResizeRedraw, true);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            PaintFormBorder(e);
            PaintCaptionParts(e.Graphics);
        }

        /// <summary>Draws the form's border inside its client area.</summary>
        protected virtual void PaintFormBorder(PaintEventArgs e)
        {
        }

        /// <summary>Draws the caption's parts (icon, title) where the form draws its own caption.</summary>
        protected virtual void PaintCaptionParts(Graphics g)
        {
        }
    }

    /// <summary>Texts the ribbon shows in its own menus and dialogs.</summary>
    [TypeConverter(typeof(ExpandableObjectConverter))]
    public class RibbonLocalization
    {
        public string QatCustomizeMenuLabel { get; set; } = "Customize Quick Access Toolbar";
        public string QatCustomizeText { get; set; } = "Customize...";
        public string QatPlaceBelowRibbonText { get; set; } = "Place Quick Access Toolbar below the Ribbon";
        public string QatPlaceAboveRibbonText { get; set; } = "Place Quick Access Toolbar above the Ribbon";
        public string MinimizeRibbonText { get; set; } = "Minimize the Ribbon";
        public string MaximizeRibbonText { get; set; } = "Maximize the Ribbon";
        public string QatAddItemText { get; set; } = "Add to Quick Access Toolbar";
        public string QatRemoveItemText { get; set; } = "Remove from Quick Access Toolbar";
        public string QatDialogAddButton { get; set; } = "Add >>";
        public string QatDialogRemoveButton { get; set; } = "Remove";
        public string QatDialogOkButton { get; set; } = "OK";
        public string QatDialogCancelButton { get; set; } = "Cancel";
        public string QatDialogCaption { get; set; } = "Customize Quick Access Toolbar";
        public string QatDialogCategoriesLabel { get; set; } = "Choose commands from:";
        public string QatDialogPlacementCheckbox { get; set; } = "Place Quick Access Toolbar below the Ribbon";
    }

    public class RibbonCustomizeEventArgs : EventArgs
    {
        public RibbonCustomizeEventArgs(BaseItem popupMenu)
        {
            PopupMenu = popupMenu;
        }

        public BaseItem PopupMenu { get; }
        public bool Cancel { get; set; }
    }

    public delegate void RibbonCustomizeEventHandler(object sender, RibbonCustomizeEventArgs e);

    public class QatCustomizeDialogEventArgs : EventArgs
    {
        public QatCustomizeDialogEventArgs(Form dialog) { Dialog = dialog; }
        public Form Dialog { get; }
        public bool Cancel { get; set; }
    }

    public delegate void QatCustomizeDialogEventHandler(object sender, QatCustomizeDialogEventArgs e);

    /// <summary>The row of the ribbon that shows its tabs and the items beside them.</summary>
    public class RibbonStrip : ToolStrip
    {
        private readonly SubItemsCollection m_Items;

        internal RibbonStrip(SubItemsCollection items)
        {
            m_Items = items;
            GripStyle = ToolStripGripStyle.Hidden;
            RenderMode = ToolStripRenderMode.System;
            ShowItemToolTips = true;
            CanOverflow = false;
        }

        internal void Rebuild() { ItemStrip.Rebuild(this, m_Items); }
    }

    /// <summary>The ribbon: a quick access toolbar, a row of tabs, and the panel of the selected tab.</summary>
    public class RibbonControl : ContainerControl, IItemHost
    {
        private readonly ItemStrip m_Qat;
        private readonly RibbonStrip m_Strip;
        private RibbonTabItem m_Selected;
        private bool m_Dirty = true;
        private bool m_Expanded = true;

        public RibbonControl()
        {
            Items = new SubItemsCollection(this);
            QuickToolbarItems = new SubItemsCollection(this);
            m_Qat = new ItemStrip(QuickToolbarItems) { Dock = DockStyle.None, CanOverflow = false };
            m_Strip = new RibbonStrip(Items);
            Controls.Add(m_Qat);
            Controls.Add(m_Strip);
            BackgroundStyle = new ElementStyle();
            SystemText = new RibbonLocalization();
        }

        public event RibbonCustomizeEventHandler BeforeCustomizeMenuPopup;
        public event EventHandler AfterQatDialogChangesApplied;
        public event QatCustomizeDialogEventHandler BeforeQatCustomizeDialog;
        public event EventHandler ItemClick;

        internal void RaiseItemClick(BaseItem item) { ItemClick?.Invoke(item, EventArgs.Empty); }

        /// <summary>Text shown in the ribbon's caption row.</summary>
        public string TitleText
        {
            get { return m_Title.Text; }
            set { m_Title.Text = value ?? ""; }
        }

        /// <summary>Least height of the caption row (quick access toolbar).</summary>
        public int CaptionHeight
        {
            get { return m_CaptionHeight; }
            set { m_CaptionHeight = value; PerformLayout(); }
        }

        private int m_CaptionHeight;
        private readonly ToolStripLabel m_Title = new ToolStripLabel { Alignment = ToolStripItemAlignment.Right };

        /// <summary>True once the person changed which quick access items show.</summary>
        public bool QatLayoutChanged { get; set; }

        /// <summary>Names of the quick access items shown, comma separated; setting it shows those and hides the others.</summary>
        public string QatLayout
        {
            get
            {
                var names = new List<string>();
                foreach (BaseItem i in QuickToolbarItems)
                    if (!(i is QatCustomizeItem) && i.Visible && !string.IsNullOrEmpty(i.Name)) names.Add(i.Name);
                return string.Join(",", names);
            }
            set
            {
                if (string.IsNullOrEmpty(value)) return;
                var names = new List<string>(value.Split(','));
                foreach (BaseItem i in QuickToolbarItems)
                    if (!(i is QatCustomizeItem) && i.CanCustomize && !string.IsNullOrEmpty(i.Name)) i.Visible = names.Contains(i.Name);
            }
        }

        public SubItemsCollection Items { get; }
        public SubItemsCollection QuickToolbarItems { get; }
        public RibbonStrip RibbonStrip => m_Strip;
        public RibbonLocalization SystemText { get; }
        public ElementStyle BackgroundStyle { get; }
        public bool CanCustomize { get; set; } = true;
        public bool EnableQatPlacement { get; set; } = true;
        public bool CaptionVisible { get; set; }
        public bool ContainerControlProcessDialogKey { get; set; }
        public bool DragDropSupport { get; set; }
        public int TabGroupHeight { get; set; }
        /// <summary>
        /// This stub shows no key tips, so this font is never used; the suite's ribbon shows key
        /// tips when Alt is pressed.
        /// </summary>
        public Font KeyTipsFont { get; set; }
        /// <summary>
        /// The key is only stored and is checked nowhere in this stub.
        /// </summary>
        public string LicenseKey { get; set; }
        public eDotNetBarStyle Style { get; set; }

        public bool Expanded
        {
            get { return m_Expanded; }
            set
            {
                if (m_Expanded == value) return;
                m_Expanded = value;
                PerformLayout();
                Parent?.PerformLayout();
            }
        }

        /// <summary>The tab whose panel is shown.</summary>
        public RibbonTabItem SelectedRibbonTabItem
        {
            get { return m_Selected; }
            set { Select(value); }
        }

        internal void Select(RibbonTabItem tab)
        {
            if (m_Selected == tab) return;
            m_Selected = tab;
            foreach (BaseItem i in Items)
                if (i is RibbonTabItem t)
                {
                    t.SetChecked(t == tab);
                    if (t.Panel != null) t.Panel.Visible = t == tab;
                }
            PerformLayout();
        }

        public void ItemsChanged()
        {
            m_Dirty = true;
            if (IsHandleCreated) BeginInvoke(new MethodInvoker(RebuildIfDirty));
            PerformLayout();
        }

        private void RebuildIfDirty()
        {
            if (!m_Dirty) return;
            m_Dirty = false;
            m_Qat.Rebuild();
            m_Qat.Items.Add(m_Title);
            if (CanCustomize)
            {
                bool hasCustomize = false;
                foreach (BaseItem i in QuickToolbarItems) if (i is QatCustomizeItem) hasCustomize = true;
                if (!hasCustomize)
                {
                    var c = new QatCustomizeItem();
                    c.OwnerControl = this;
                    var list = new List<ToolStripItem>();
                    c.CreateViews(list);
                    m_Qat.Items.AddRange(list.ToArray());
                }
            }
            m_Strip.Rebuild();
            if (m_Selected == null)
                foreach (BaseItem i in Items)
                    if (i is RibbonTabItem t && t.Visible) { Select(t); break; }
        }

        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            RebuildIfDirty();
        }

        private bool m_InLayout;

        /// <summary>Height of the caption row and tab row, and of the panels when the ribbon is expanded.</summary>
        public override Size GetPreferredSize(Size proposedSize)
        {
            int h = CaptionRowHeight + m_Strip.GetPreferredSize(Size.Empty).Height;
            if (m_Expanded)
            {
                int ph = 0;
                foreach (Control c in Controls)
                    if (c is RibbonPanel p) ph = Math.Max(ph, p.DesignHeight);
                h += ph;
            }
            return new Size(Width, h + Padding.Vertical);
        }

        private int CaptionRowHeight
        {
            get
            {
                bool qatShown = QuickToolbarItems.Count > 0 || CanCustomize;
                return qatShown ? Math.Max(m_CaptionHeight, m_Qat.GetPreferredSize(Size.Empty).Height) : 0;
            }
        }

        protected override void OnLayout(LayoutEventArgs e)
        {
            if (m_Dirty && IsHandleCreated) RebuildIfDirty();
            m_InLayout = true;
            try { LayOut(); }
            finally { m_InLayout = false; }
        }

        internal bool InLayout => m_InLayout;

        private void LayOut()
        {
            int y = 0;
            bool qatShown = QuickToolbarItems.Count > 0 || CanCustomize;
            m_Qat.Visible = qatShown;
            if (qatShown)
            {
                int h = Math.Max(m_CaptionHeight, m_Qat.GetPreferredSize(Size.Empty).Height);
                m_Qat.SetBounds(0, 0, Width, h);
                y = h;
            }
            int sh = m_Strip.GetPreferredSize(Size.Empty).Height;
            m_Strip.SetBounds(0, y, Width, sh);
            y += sh;
            foreach (Control c in Controls)
                if (c is RibbonPanel p)
                {
                    p.SetBounds(0, y, Width, Math.Max(0, Height - y));
                    p.Visible = m_Expanded && m_Selected != null && m_Selected.Panel == p;
                }
        }

        /// <summary>Opens the quick access toolbar's menu: the hidden toolbar items and the placement choice.</summary>
        internal void ShowQatCustomizeMenu(BaseItem source)
        {
            var menu = new ButtonItem("qatCustomizeMenu", SystemText.QatCustomizeMenuLabel);
            var e = new RibbonCustomizeEventArgs(menu);
            BeforeCustomizeMenuPopup?.Invoke(this, e);
            if (e.Cancel) return;
            var strip = new ContextMenuStrip();
            if (!string.IsNullOrEmpty(SystemText.QatCustomizeMenuLabel))
                strip.Items.Add(new ToolStripLabel(SystemText.QatCustomizeMenuLabel) { Font = new Font(Font, FontStyle.Bold) });
            foreach (BaseItem i in QuickToolbarItems)
            {
                if (i is QatCustomizeItem || string.IsNullOrEmpty(i.Text)) continue;
                BaseItem item = i;
                var mi = new ToolStripMenuItem(i.Text) { Checked = i.Visible };
                mi.Click += (s, a) => { item.Visible = !item.Visible; QatLayoutChanged = true; AfterQatDialogChangesApplied?.Invoke(this, EventArgs.Empty); };
                strip.Items.Add(mi);
            }
            var list = new List<ToolStripItem>();
            foreach (BaseItem sub in menu.SubItems) sub.CreateViews(list);
            strip.Items.AddRange(list.ToArray());
            strip.Items.Add(new ToolStripSeparator());
            var customize = new ToolStripMenuItem(SystemText.QatCustomizeText);
            customize.Click += (s, a) => ShowQatCustomizeDialog();
            strip.Items.Add(customize);
            var min = new ToolStripMenuItem(m_Expanded ? SystemText.MinimizeRibbonText : SystemText.MaximizeRibbonText);
            min.Click += (s, a) => Expanded = !Expanded;
            strip.Items.Add(min);
            Point pt = m_Qat.PointToScreen(new Point(0, m_Qat.Height));
            foreach (ToolStripItem v in source.Views)
                if (v.Owner != null) { pt = v.Owner.PointToScreen(new Point(v.Bounds.Left, v.Bounds.Bottom)); break; }
            strip.Closed += (s, a) => strip.BeginInvoke(new MethodInvoker(strip.Dispose));
            (source as PopupItem)?.TrackPopup(strip);
            strip.Show(pt);
        }

        /// <summary>Dialog that chooses which quick access items show; OK applies the choice.</summary>
        internal void ShowQatCustomizeDialog()
        {
            var items = new List<BaseItem>();
            foreach (BaseItem i in QuickToolbarItems)
                if (!(i is QatCustomizeItem) && i.CanCustomize && !string.IsNullOrEmpty(i.Text)) items.Add(i);
            using (var dlg = new Form())
            {
                dlg.Text = SystemText.QatDialogCaption;
                dlg.FormBorderStyle = FormBorderStyle.FixedDialog;
                dlg.MinimizeBox = false;
                dlg.MaximizeBox = false;
                dlg.ShowInTaskbar = false;
                dlg.StartPosition = FormStartPosition.CenterParent;
                dlg.ClientSize = new Size(320, 300);
                var label = new Label { Text = SystemText.QatDialogCategoriesLabel, Location = new Point(10, 10), AutoSize = true };
                var list = new CheckedListBox { Location = new Point(10, 32), Size = new Size(300, 220), CheckOnClick = true };
                foreach (BaseItem i in items) list.Items.Add(i.Text.Replace("&", ""), i.Visible);
                var ok = new Button { Text = SystemText.QatDialogOkButton, DialogResult = DialogResult.OK, Location = new Point(150, 262), Size = new Size(75, 26) };
                var cancel = new Button { Text = SystemText.QatDialogCancelButton, DialogResult = DialogResult.Cancel, Location = new Point(235, 262), Size = new Size(75, 26) };
                dlg.Controls.AddRange(new Control[] { label, list, ok, cancel });
                dlg.AcceptButton = ok;
                dlg.CancelButton = cancel;
                var e = new QatCustomizeDialogEventArgs(dlg);
                BeforeQatCustomizeDialog?.Invoke(this, e);
                if (e.Cancel) return;
                if (dlg.ShowDialog(FindForm()) != DialogResult.OK) return;
                for (int k = 0; k < items.Count; k++) items[k].Visible = list.GetItemChecked(k);
                QatLayoutChanged = true;
                AfterQatDialogChangesApplied?.Invoke(this, EventArgs.Empty);
            }
        }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            PerformLayout();
        }
    }

    /// <summary>A tab of the ribbon; selecting it shows its panel.</summary>
    public class RibbonTabItem : ButtonItem
    {
        private RibbonPanel m_Panel;

        public RibbonTabItem() { }
        public RibbonTabItem(string name) : base(name) { }
        public RibbonTabItem(string name, string text) : base(name, text) { }

        public RibbonPanel Panel
        {
            get { return m_Panel; }
            set
            {
                m_Panel = value;
                if (value != null) value.RibbonTabItem = this;
            }
        }

        public object Group { get; set; }

        public RibbonControl Ribbon => ContainerControl as RibbonControl;

        public new bool Checked
        {
            get { return base.Checked; }
            set
            {
                base.Checked = value;
                if (value) Ribbon?.Select(this);
            }
        }

        internal void SetChecked(bool value) { base.Checked = value; }

        protected override void OnClick()
        {
            Ribbon?.Select(this);
            base.OnClick();
        }

        public void Select() { Ribbon?.Select(this); }
    }


    /// <summary>Panel below the tab row that holds one tab's bars.</summary>
    public class RibbonPanel : Panel
    {
        /// <summary>Height given to the panel by its form, kept apart from the height the ribbon lays it out with.</summary>
        internal int DesignHeight { get; private set; }

        protected override void OnSizeChanged(EventArgs e)
        {
            base.OnSizeChanged(e);
            if (!(Parent is RibbonControl r && r.InLayout)) DesignHeight = Height;
        }

        public RibbonPanel()
        {
            Style = new ElementStyle();
            StyleMouseDown = new ElementStyle();
            StyleMouseOver = new ElementStyle();
        }

        public RibbonTabItem RibbonTabItem { get; set; }
        public ElementStyle Style { get; }
        public ElementStyle StyleMouseDown { get; }
        public ElementStyle StyleMouseOver { get; }
        public eDotNetBarStyle ColorSchemeStyle { get; set; }
    }

    /// <summary>A group of items on a ribbon tab, with its title below them.</summary>
    public class RibbonBar : Control, IItemHost
    {
        private readonly ItemStrip m_Strip;
        private readonly Label m_Title;
        private bool m_TitleVisible = true;

        public RibbonBar()
        {
            Items = new SubItemsCollection(this);
            m_Strip = new ItemStrip(Items) { Dock = DockStyle.Fill, LayoutStyle = ToolStripLayoutStyle.Flow, AutoSize = false };
            m_Title = new Label { Dock = DockStyle.Bottom, TextAlign = ContentAlignment.MiddleCenter, Height = 18 };
            Controls.Add(m_Strip);
            Controls.Add(m_Title);
            m_Strip.Layout += (s, e) => FitWidth();
            BackgroundStyle = new ElementStyle();
            BackgroundMouseOverStyle = new ElementStyle();
            TitleStyle = new ElementStyle();
            TitleStyleMouseOver = new ElementStyle();
        }

        public SubItemsCollection Items { get; }
        public ElementStyle BackgroundStyle { get; }
        public ElementStyle BackgroundMouseOverStyle { get; }
        public ElementStyle TitleStyle { get; }
        public ElementStyle TitleStyleMouseOver { get; }
        /// <summary>
        /// AutoOverflowEnabled and the sizing, spacing and alignment settings below it are only
        /// stored, and nothing in this stub's bar reads them. The suite's bar collapses into a
        /// single overflow button when its row is too narrow.
        /// </summary>
        public bool AutoOverflowEnabled { get; set; } = true;
        public bool ContainerControlProcessDialogKey { get; set; }
        public bool DragDropSupport { get; set; }
        public bool ResizeItemsToFit { get; set; } = true;
        public bool AutoSizeItems { get; set; } = true;
        public eOrientation LayoutOrientation { get; set; }
        public int ItemSpacing { get; set; }
        public eHorizontalItemsAlignment HorizontalItemAlignment { get; set; }
        public eVerticalItemsAlignment VerticalItemAlignment { get; set; }
        public string LicenseKey { get; set; }
        public eDotNetBarStyle Style { get; set; }

        public bool TitleVisible
        {
            get { return m_TitleVisible; }
            set { m_TitleVisible = value; m_Title.Visible = value; }
        }

        public override string Text
        {
            get { return base.Text; }
            set { base.Text = value; m_Title.Text = value; }
        }

        public void ItemsChanged()
        {
            m_Strip.RequestRebuild();
        }

        /// <summary>A bar standing in a row of bars takes the width its items and title need.</summary>
        private void FitWidth()
        {
            if (Dock != DockStyle.Left && Dock != DockStyle.Right) return;
            int w = 0;
            foreach (ToolStripItem i in m_Strip.Items)
                if (i.Available) w += i.Width + i.Margin.Horizontal;
            w += m_Strip.Padding.Horizontal + 4;
            if (m_TitleVisible) w = Math.Max(w, TextRenderer.MeasureText(Text ?? "", m_Title.Font).Width + 8);
            if (w > 8 && w != Width) Width = w;
        }

        public void RecalcLayout() { m_Strip.Rebuild(); }

        /// <summary>Where the bar's title is shown; Empty when the title is hidden.</summary>
        public Rectangle GetTitleRectangle() => m_TitleVisible ? m_Title.Bounds : Rectangle.Empty;
    }

    /// <summary>A panel of items laid out in rows.</summary>
    public class ItemPanel : Control, IItemHost
    {
        private readonly ItemStrip m_Strip;

        public ItemPanel()
        {
            Items = new SubItemsCollection(this);
            m_Strip = new ItemStrip(Items) { Dock = DockStyle.Fill, LayoutStyle = ToolStripLayoutStyle.Flow };
            Controls.Add(m_Strip);
            BackgroundStyle = new ElementStyle();
        }

        public SubItemsCollection Items { get; }
        public ElementStyle BackgroundStyle { get; }
        public eOrientation LayoutOrientation { get; set; }
        public bool MultiLine { get; set; }
        public bool ContainerControlProcessDialogKey { get; set; }
        public bool DragDropSupport { get; set; }
        public string LicenseKey { get; set; }

        public void ItemsChanged() { m_Strip.RequestRebuild(); }
        public void RecalcLayout() { m_Strip.Rebuild(); }
    }
}
