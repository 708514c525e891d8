// Stand-in for the commercial WinForms control suite: the items the program puts on its ribbon, bars and menus
// (ButtonItem, LabelItem, CheckBoxItem, ItemContainer, ProgressBarItem, QatCustomizeItem), each shown as a ToolStrip item.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    /// <summary>An item that can open its sub items in a popup.</summary>
    public class PopupItem : BaseItem
    {
        public PopupItem() { }
        public PopupItem(string name) : base(name) { }
        public PopupItem(string name, string text) : base(name, text) { }

        public event EventHandler PopupOpen;

        /// <summary>Font of the popup's entries.</summary>
        public Font PopupFont { get; set; }

        /// <summary>True while the item's popup is open.</summary>
        public virtual bool Expanded
        {
            get
            {
                foreach (ToolStripItem v in Views)
                    if (v is ToolStripDropDownItem d && d.DropDown.Visible) return true;
                return m_PopupOpen;
            }
            set
            {
                foreach (ToolStripItem v in Views)
                    if (v is ToolStripDropDownItem d)
                    {
                        if (value) d.ShowDropDown(); else d.HideDropDown();
                        return;
                    }
                if (!value && m_Popup != null) m_Popup.Close();
            }
        }

        private bool m_PopupOpen;
        private ToolStripDropDown m_Popup;

        /// <summary>Keeps track of a popup opened for the item so Expanded can tell and close it.</summary>
        internal void TrackPopup(ToolStripDropDown popup)
        {
            m_Popup = popup;
            m_PopupOpen = true;
            if (PopupFont != null) popup.Font = PopupFont;
            OnPopupOpen();
            popup.Closed += (s, e) => { m_PopupOpen = false; m_Popup = null; OnPopupClose(); };
        }

        internal void OnPopupOpen() { PopupOpen?.Invoke(this, new PopupOpenEventArgs()); }
        internal void OnPopupClose() { }
    }

    /// <summary>A button; with sub items it opens them as a menu.</summary>
    public class ButtonItem : PopupItem
    {
        private bool m_Checked;
        private Image m_Image;
        private eButtonStyle m_ButtonStyle;
        private eImagePosition m_ImagePosition;

        public ButtonItem() { }
        public ButtonItem(string name) : base(name) { }
        public ButtonItem(string name, string text) : base(name, text) { }

        public event EventHandler CheckedChanged;

        public bool Checked
        {
            get { return m_Checked; }
            set
            {
                if (m_Checked == value) return;
                m_Checked = value;
                RefreshViews();
                CheckedChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public Image Image
        {
            get { return m_Image; }
            set { m_Image = value; RefreshViews(); }
        }

        /// <summary>Image shown while the item is disabled; the normal image greyed when none.</summary>
        public Image DisabledImage
        {
            get { return m_DisabledImage; }
            set { m_DisabledImage = value; RefreshViews(); }
        }

        private Image m_DisabledImage;

        public eButtonStyle ButtonStyle
        {
            get { return m_ButtonStyle; }
            set { m_ButtonStyle = value; RefreshViews(); }
        }

        public eImagePosition ImagePosition
        {
            get { return m_ImagePosition; }
            set { m_ImagePosition = value; RefreshViews(); }
        }

        public bool AutoExpandOnClick { get; set; }
        public bool ShowSubItems { get; set; } = true;
        /// <summary>
        /// SubItemsExpandWidth and ImagePaddingHorizontal are only stored and never read in this
        /// stub, while the real button uses them to size its expand arrow part and the padding
        /// around its image.
        /// </summary>
        public int SubItemsExpandWidth { get; set; }
        public int ImagePaddingHorizontal { get; set; }
        private Size m_FixedSize;

        /// <summary>Size the button keeps whatever its text and image; Empty sizes it to them.</summary>
        public Size FixedSize
        {
            get { return m_FixedSize; }
            set { m_FixedSize = value; RefreshViews(); }
        }
        public string OptionGroup { get; set; } = "";
        public Color ForeColor { get; set; } = Color.Empty;
        public string ImageIndex { get; set; }

        protected override void OnClick()
        {
            if (!string.IsNullOrEmpty(OptionGroup) && Parent != null)
            {
                foreach (BaseItem i in Parent.SubItems)
                    if (i is ButtonItem b && b != this && b.OptionGroup == OptionGroup) b.Checked = false;
                Checked = true;
            }
            base.OnClick();
        }

        private bool OnMenu
        {
            get
            {
                for (BaseItem p = Parent; p != null; p = p.Parent)
                    if (p is ButtonItem) return true;
                return false;
            }
        }

        private bool HasVisibleSubItems
        {
            get
            {
                if (!ShowSubItems && !AutoExpandOnClick) return false;
                foreach (BaseItem i in SubItems) if (i.Visible) return true;
                return false;
            }
        }

        internal override ToolStripItem CreateView()
        {
            ToolStripItem v;
            if (OnMenu)
            {
                var m = new ToolStripMenuItem();
                m.Click += (s, e) => { if (!HasVisibleSubItems) RaiseClick(); };
                v = m;
            }
            else if (HasVisibleSubItems && AutoExpandOnClick)
                v = new ToolStripDropDownButton();
            else if (HasVisibleSubItems)
            {
                var sb = new ToolStripSplitButton();
                sb.ButtonClick += (s, e) => RaiseClick();
                v = sb;
            }
            else
            {
                var b = new ToolStripButton();
                b.Click += (s, e) => RaiseClick();
                v = b;
            }
            if (v is ToolStripDropDownItem dd)
            {
                var list = new List<ToolStripItem>();
                foreach (BaseItem sub in SubItems) sub.CreateViews(list);
                dd.DropDownItems.AddRange(list.ToArray());
                dd.DropDownOpening += (s, e) => { if (PopupFont != null) dd.DropDown.Font = PopupFont; OnPopupOpen(); };
                dd.DropDownClosed += (s, e) => OnPopupClose();
                if (!ShowSubItems && dd is ToolStripDropDownButton db) db.ShowDropDownArrow = false;
                if (v is ToolStripDropDownButton) v.Click += (s, e) => RaiseClick();
            }
            return v;
        }

        protected internal override void UpdateView(ToolStripItem v)
        {
            base.UpdateView(v);
            v.Image = !Enabled && m_DisabledImage != null ? m_DisabledImage : m_Image;
            v.ImageScaling = ToolStripItemImageScaling.None;
            if (!m_FixedSize.IsEmpty)
            {
                v.AutoSize = false;
                v.Size = m_FixedSize;
            }
            if (!ForeColor.IsEmpty) v.ForeColor = ForeColor;
            if (m_ButtonStyle == eButtonStyle.TextOnlyAlways || m_Image == null)
                v.DisplayStyle = ToolStripItemDisplayStyle.Text;
            else if (m_ButtonStyle == eButtonStyle.ImageAndText || OnMenu)
                v.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText;
            else
                v.DisplayStyle = ToolStripItemDisplayStyle.Image;
            switch (m_ImagePosition)
            {
                case eImagePosition.Top: v.TextImageRelation = TextImageRelation.ImageAboveText; break;
                case eImagePosition.Bottom: v.TextImageRelation = TextImageRelation.TextAboveImage; break;
                case eImagePosition.Right: v.TextImageRelation = TextImageRelation.TextBeforeImage; break;
                default: v.TextImageRelation = TextImageRelation.ImageBeforeText; break;
            }
            if (v is ToolStripButton b) b.Checked = m_Checked;
            else if (v is ToolStripMenuItem m) m.Checked = m_Checked;
        }
    }

    /// <summary>A text, optionally with a border line on some sides.</summary>
    public class LabelItem : BaseItem
    {
        private Color m_ForeColor = Color.Empty;
        private Color m_BackColor = Color.Empty;
        private Image m_Image;

        public LabelItem() { }
        public LabelItem(string name) : base(name) { }
        public LabelItem(string name, string text) : base(name, text) { }

        public Color ForeColor { get { return m_ForeColor; } set { m_ForeColor = value; RefreshViews(); } }
        public Color BackColor { get { return m_BackColor; } set { m_BackColor = value; RefreshViews(); } }
        public Image Image { get { return m_Image; } set { m_Image = value; RefreshViews(); } }
        public eBorderType BorderType { get; set; }
        public eBorderSide BorderSide { get; set; }
        public Color SingleLineColor { get; set; } = SystemColors.ControlDark;
        public StringAlignment TextAlignment { get; set; }
        /// <summary>
        /// ImagePosition is only stored here, and the view keeps the ToolStrip default image
        /// placement, while the real label places its image by this value.
        /// </summary>
        public eImagePosition ImagePosition { get; set; }
        public int PaddingLeft { get; set; }
        public int PaddingRight { get; set; }
        public int PaddingTop { get; set; }
        public int PaddingBottom { get; set; }
        public int Width { get; set; }
        public int Height { get; set; }

        internal override ToolStripItem CreateView() => new ItemLabelView(this);

        protected internal override void UpdateView(ToolStripItem v)
        {
            base.UpdateView(v);
            v.ForeColor = m_ForeColor.IsEmpty ? SystemColors.ControlText : m_ForeColor;
            if (!m_BackColor.IsEmpty) v.BackColor = m_BackColor;
            v.Image = m_Image;
            v.Padding = new Padding(PaddingLeft, PaddingTop, PaddingRight, PaddingBottom);
            v.TextAlign = TextAlignment == StringAlignment.Center ? ContentAlignment.MiddleCenter
                : TextAlignment == StringAlignment.Far ? ContentAlignment.MiddleRight : ContentAlignment.MiddleLeft;
            if (Width > 0)
            {
                v.AutoSize = false;
                v.Size = new Size(Width, Height > 0 ? Height : Math.Max(v.Height, 20));
            }
        }

        public override void Paint(ItemPaintArgs p)
        {
            // Any BorderType other than None, Etched included, is drawn here as a plain one-pixel
            // line in SingleLineColor, while the real label draws an etched border differently
            // from a single line.
            if (BorderType == eBorderType.None || BorderSide == eBorderSide.None) return;
            using (var pen = new Pen(SingleLineColor))
            {
                Rectangle r = m_Rect;
                if ((BorderSide & eBorderSide.Left) != 0) p.Graphics.DrawLine(pen, r.Left, r.Top, r.Left, r.Bottom - 1);
                if ((BorderSide & eBorderSide.Right) != 0) p.Graphics.DrawLine(pen, r.Right - 1, r.Top, r.Right - 1, r.Bottom - 1);
                if ((BorderSide & eBorderSide.Top) != 0) p.Graphics.DrawLine(pen, r.Left, r.Top, r.Right - 1, r.Top);
                if ((BorderSide & eBorderSide.Bottom) != 0) p.Graphics.DrawLine(pen, r.Left, r.Bottom - 1, r.Right - 1, r.Bottom - 1);
            }
        }
    }

    public class CheckBoxChangeEventArgs : EventArgs
    {
        public CheckBoxChangeEventArgs(CheckBoxItem item) { Item = item; }
        public CheckBoxItem Item { get; }
    }

    public delegate void CheckBoxChangeEventHandler(object sender, CheckBoxChangeEventArgs e);

    /// <summary>A check box on a bar; shown by a WinForms CheckBox.</summary>
    public class CheckBoxItem : BaseItem
    {
        private CheckState m_State;

        public CheckBoxItem() { }
        public CheckBoxItem(string name) : base(name) { }
        public CheckBoxItem(string name, string text) : base(name, text) { }

        public event CheckBoxChangeEventHandler CheckedChanged;

        /// <summary>
        /// CheckSignSize is only stored here, because the view is a WinForms CheckBox with its own
        /// check mark size, while the real item draws its check sign at this size.
        /// </summary>
        public Size CheckSignSize { get; set; } = new Size(13, 13);

        public bool Checked
        {
            get { return m_State != CheckState.Unchecked; }
            set { SetState(value ? CheckState.Checked : CheckState.Unchecked); }
        }

        public CheckState CheckState
        {
            get { return m_State; }
            set { SetState(value); }
        }

        internal void SetState(CheckState state)
        {
            if (m_State == state) return;
            m_State = state;
            RefreshViews();
            CheckedChanged?.Invoke(this, new CheckBoxChangeEventArgs(this));
        }

        internal override ToolStripItem CreateView()
        {
            var cb = new CheckBox { AutoSize = true };
            var host = new ToolStripControlHost(cb);
            cb.Click += (s, e) =>
            {
                SetState(cb.CheckState);
                RaiseClick();
            };
            return host;
        }

        protected internal override void UpdateView(ToolStripItem v)
        {
            base.UpdateView(v);
            if (v is ToolStripControlHost h && h.Control is CheckBox cb)
            {
                cb.Text = Text;
                cb.CheckState = m_State;
            }
        }
    }

    /// <summary>Groups items, side by side or one above the other.</summary>
    public class ItemContainer : BaseItem
    {
        public ItemContainer()
        {
            BackgroundStyle = new ElementStyle();
            TitleStyle = new ElementStyle();
        }

        public eOrientation LayoutOrientation { get; set; }
        public ElementStyle BackgroundStyle { get; }
        public ElementStyle TitleStyle { get; }
        public eHorizontalItemsAlignment HorizontalItemAlignment { get; set; }
        public eVerticalItemsAlignment VerticalItemAlignment { get; set; }
        /// <summary>
        /// ItemSpacing, MinimumSize, MultiLine and ResizeItemsToFit are only stored and never read
        /// in this stub, and BackgroundStyle and TitleStyle are not applied to any view, while the
        /// real container lays out and draws its items by them.
        /// </summary>
        public int ItemSpacing { get; set; }
        public Size MinimumSize { get; set; }
        public bool MultiLine { get; set; }
        public bool ResizeItemsToFit { get; set; }

        /// <summary>On a bar, a vertical container shows its items in a column of their own; elsewhere (menus,
        /// horizontal containers) its items stand in line with the others.</summary>
        internal override void CreateViews(IList<ToolStripItem> into)
        {
            if (!Visible) return;
            if (BeginGroup && into.Count > 0) into.Add(new ToolStripSeparator());
            bool onMenu = false;
            for (BaseItem p = Parent; p != null; p = p.Parent)
                if (p is ButtonItem) onMenu = true;
            if (LayoutOrientation != eOrientation.Vertical || onMenu || SubItems.Count < 2)
            {
                foreach (BaseItem i in SubItems) i.CreateViews(into);
                return;
            }
            var column = new ToolStrip
            {
                GripStyle = ToolStripGripStyle.Hidden,
                RenderMode = ToolStripRenderMode.System,
                Dock = DockStyle.None,
                AutoSize = true,
                CanOverflow = false,
                ShowItemToolTips = true,
                Padding = new Padding(0),
            };
            column.LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow;
            var list = new List<ToolStripItem>();
            foreach (BaseItem i in SubItems) i.CreateViews(list);
            foreach (ToolStripItem v in list) v.Alignment = ToolStripItemAlignment.Left;
            column.Items.AddRange(list.ToArray());
            var host = new ToolStripControlHost(column) { AutoSize = true, Margin = new Padding(1, 0, 1, 0) };
            host.Size = column.GetPreferredSize(Size.Empty);
            column.Layout += (s, e) =>
            {
                Size ps = column.GetPreferredSize(Size.Empty);
                if (host.Size != ps) host.Size = ps;
            };
            AttachView(host);
            into.Add(host);
        }

        protected internal override void UpdateView(ToolStripItem v)
        {
            if (v is ToolStripControlHost h)
            {
                v.Enabled = Enabled;
                v.Name = Name;
                h.Size = h.Control.GetPreferredSize(Size.Empty);
            }
            else base.UpdateView(v);
        }
    }

    /// <summary>A progress bar on a bar; shown by a WinForms ProgressBar.</summary>
    public class ProgressBarItem : BaseItem
    {
        private int m_Value, m_Minimum, m_Maximum = 100;
        private int m_Width = 100, m_Height;

        public ProgressBarItem() { }
        public ProgressBarItem(string name) : base(name) { }
        public ProgressBarItem(string name, string text) : base(name, text) { }

        public int Value { get { return m_Value; } set { m_Value = Math.Max(m_Minimum, Math.Min(m_Maximum, value)); RefreshViews(); } }
        public int Minimum { get { return m_Minimum; } set { m_Minimum = value; RefreshViews(); } }
        public int Maximum { get { return m_Maximum; } set { m_Maximum = value; m_Value = Math.Min(m_Value, value); RefreshViews(); } }
        public int Width { get { return m_Width; } set { m_Width = value; RefreshViews(); } }
        public int Height { get { return m_Height; } set { m_Height = value; RefreshViews(); } }
        public ElementStyle BackStyle { get; } = new ElementStyle();
        /// <summary>
        /// ChunkGradientAngle and BackStyle are only stored here, and the filled part takes
        /// ChunkColor only as the WinForms ProgressBar's ForeColor, while the real item paints its
        /// chunk as a gradient at this angle over the BackStyle background.
        /// </summary>
        public float ChunkGradientAngle { get; set; }

        /// <summary>Colour of the filled part of the bar.</summary>
        public Color ChunkColor { get { return m_ChunkColor; } set { m_ChunkColor = value; RefreshViews(); } }

        private Color m_ChunkColor = Color.Empty;

        /// <summary>The look the item is drawn in.</summary>
        public virtual eDotNetBarStyle EffectiveStyle => Style;

        public void Increment(int value) { Value = m_Value + value; }

        internal override ToolStripItem CreateView() => new ToolStripProgressBar();

        protected internal override void UpdateView(ToolStripItem v)
        {
            base.UpdateView(v);
            if (v is ToolStripProgressBar pb)
            {
                pb.Minimum = m_Minimum;
                pb.Maximum = m_Maximum;
                pb.Value = m_Value;
                    pb.Style = ProgressBarStyle.Continuous;
                if (!m_ChunkColor.IsEmpty) pb.ForeColor = m_ChunkColor;
                pb.AutoSize = false;
                pb.Size = new Size(m_Width, m_Height > 0 ? m_Height : 16);
            }
        }
    }


    /// <summary>The button at the end of the quick access toolbar that opens its customize menu.</summary>
    public class QatCustomizeItem : PopupItem
    {
        public QatCustomizeItem()
        {
            Name = "qatCustomizeItem";
            Tooltip = LocalizationKeys.Localize(LocalizationKeys.QatCustomizeTooltip, "Customize Quick Access Toolbar");
        }

        internal override ToolStripItem CreateView()
        {
            var v = new QatCustomizeView(this);
            return v;
        }

        protected override void OnClick()
        {
            base.OnClick();
            (ContainerControl as RibbonControl)?.ShowQatCustomizeMenu(this);
        }

        private sealed class QatCustomizeView : ToolStripButton
        {
            private readonly QatCustomizeItem m_Item;

            public QatCustomizeView(QatCustomizeItem item)
            {
                m_Item = item;
                AutoSize = false;
                Size = new Size(16, 20);
            }

            protected override void OnPaint(PaintEventArgs e)
            {
                base.OnPaint(e);
                m_Item.SetRect(new Rectangle(Point.Empty, Size));
                m_Item.Paint(new ItemPaintArgs(Owner, e.Graphics));
            }

            protected override void OnMouseEnter(EventArgs e) { base.OnMouseEnter(e); Invalidate(); }
            protected override void OnMouseLeave(EventArgs e) { base.OnMouseLeave(e); Invalidate(); }

            protected override void OnClick(EventArgs e)
            {
                base.OnClick(e);
                m_Item.RaiseClick();
            }
        }

        /// <summary>Draws a small down arrow.</summary>
        public override void Paint(ItemPaintArgs p)
        {
            Rectangle r = m_Rect;
            int cx = r.Left + r.Width / 2, cy = r.Top + r.Height / 2;
            p.Graphics.FillPolygon(SystemBrushes.ControlText, new[] { new Point(cx - 3, cy - 1), new Point(cx + 4, cy - 1), new Point(cx, cy + 3) });
        }
    }
}
