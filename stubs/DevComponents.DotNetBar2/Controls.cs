// Stand-in for the commercial WinForms control suite: single controls (PanelEx, ButtonX, Slider, CrumbBar),
// the rich tooltip (SuperTooltip) and the message box (MessageBoxEx), on WinForms Panel, Button, TrackBar,
// ToolStrip, ToolTip and Form.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    /// <summary>A panel that paints its style's gradient, border and text.</summary>
    public class PanelEx : Panel
    {
        public PanelEx()
        {
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer | ControlStyles.AllPaintingInWmPaint | ControlStyles.SupportsTransparentBackColor, true);
        }

        public ItemStyle Style { get; } = new ItemStyle();
        /// <summary>
        /// Nothing in this stub reads StyleMouseDown or StyleMouseOver, so the panel keeps painting
        /// with Style while the mouse is over it or pressed. The suite's PanelEx switches to these
        /// styles in those states.
        /// </summary>
        public ItemStyle StyleMouseDown { get; } = new ItemStyle();
        public ItemStyle StyleMouseOver { get; } = new ItemStyle();
        public eDotNetBarStyle ColorSchemeStyle { get; set; }
        public Color CanvasColor { get; set; } = Color.Empty;
        public Color DisabledBackColor { get; set; } = Color.Empty;
        public bool AntiAlias { get; set; }
        public string LicenseKey { get; set; }

        [Browsable(true)]
        public override string Text { get { return base.Text; } set { base.Text = value; Invalidate(); } }

        protected override void OnPaintBackground(PaintEventArgs e)
        {
            Color fallback = !Enabled && !DisabledBackColor.IsEmpty ? DisabledBackColor : BackColor;
            if (fallback == Color.Transparent || fallback.A < 255) base.OnPaintBackground(e);
            if (!Enabled && !DisabledBackColor.IsEmpty)
                using (var b = new SolidBrush(DisabledBackColor)) e.Graphics.FillRectangle(b, ClientRectangle);
            else
                Style.PaintBackground(e.Graphics, ClientRectangle, fallback);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (string.IsNullOrEmpty(Text)) return;
            Color fore = Style.ForeColor.GetColor();
            if (fore.IsEmpty) fore = ForeColor;
            TextFormatFlags f = TextFormatFlags.NoPrefix | TextFormatFlags.WordBreak;
            f |= Style.Alignment == StringAlignment.Center ? TextFormatFlags.HorizontalCenter : Style.Alignment == StringAlignment.Far ? TextFormatFlags.Right : TextFormatFlags.Left;
            f |= Style.LineAlignment == StringAlignment.Near ? TextFormatFlags.Top : Style.LineAlignment == StringAlignment.Far ? TextFormatFlags.Bottom : TextFormatFlags.VerticalCenter;
            Rectangle r = Rectangle.Inflate(ClientRectangle, -2, -1);
            TextRenderer.DrawText(e.Graphics, Text, Style.Font ?? Font, r, fore, f);
        }
    }


    /// <summary>A push button; a WinForms Button.</summary>
    public class ButtonX : Button
    {
        public eDotNetBarStyle Style { get; set; }
        public eImagePosition ImagePosition
        {
            get
            {
                switch (TextImageRelation)
                {
                    case TextImageRelation.ImageAboveText: return eImagePosition.Top;
                    case TextImageRelation.TextAboveImage: return eImagePosition.Bottom;
                    case TextImageRelation.TextBeforeImage: return eImagePosition.Right;
                    default: return eImagePosition.Left;
                }
            }
            set
            {
                switch (value)
                {
                    case eImagePosition.Top: TextImageRelation = TextImageRelation.ImageAboveText; break;
                    case eImagePosition.Bottom: TextImageRelation = TextImageRelation.TextAboveImage; break;
                    case eImagePosition.Right: TextImageRelation = TextImageRelation.TextBeforeImage; break;
                    default: TextImageRelation = TextImageRelation.ImageBeforeText; break;
                }
            }
        }
        public eButtonStyle ButtonStyle { get; set; }
        /// <summary>
        /// Checked is only stored here and does not change how the button is drawn. The suite's
        /// ButtonX paints a checked button in its pressed look.
        /// </summary>
        public bool Checked { get; set; }
        /// <summary>
        /// Tooltip is only stored in this stub and never shown. The suite's ButtonX displays this
        /// text as the button's tooltip.
        /// </summary>
        public string Tooltip { get; set; }
        public string LicenseKey { get; set; }
        public bool CallBasePaintBackground { get; set; }

        /// <summary>The entries of the button's drop-down menu.</summary>
        public SubItemsCollection SubItems { get; }
        public int SubItemsExpandWidth { get; set; } = 14;

        public ButtonX() { SubItems = new SubItemsCollection(this); }

        private ContextMenuStrip m_Menu;

        /// <summary>True while the drop-down menu of the sub items shows below the button.</summary>
        public bool Expanded
        {
            get { return m_Menu != null && m_Menu.Visible; }
            set
            {
                if (!value) { m_Menu?.Close(); return; }
                if (Expanded || SubItems.Count == 0) return;
                var list = new List<ToolStripItem>();
                foreach (BaseItem i in SubItems) i.CreateViews(list);
                m_Menu = new ContextMenuStrip();
                m_Menu.Items.AddRange(list.ToArray());
                var menu = m_Menu;
                menu.Closed += (s, e) => menu.BeginInvoke(new MethodInvoker(() => { foreach (ToolStripItem v in list) ItemStrip.DisposeView(v); menu.Dispose(); }));
                menu.Show(this, new Point(0, Height));
            }
        }

        protected ColorScheme GetColorScheme() { return new ColorScheme { BarCaptionText = ForeColor }; }
    }

    /// <summary>The colours a control paints with.</summary>
    public class ColorScheme
    {
        public Color BarCaptionText { get; set; }
    }


    /// <summary>Rich tooltip: header, body and footer.</summary>
    public class SuperTooltipInfo
    {
        public SuperTooltipInfo() { }

        /// <summary>
        /// bodyImage and footerImage are dropped, and this stub has no image properties, so tips
        /// carry text only. The suite's SuperTooltipInfo keeps both images and shows them in the
        /// body and footer.
        /// </summary>
        public SuperTooltipInfo(string headerText, string footerText, string bodyText, Image bodyImage, Image footerImage, eTooltipColor color)
        {
            HeaderText = headerText;
            FooterText = footerText;
            BodyText = bodyText;
            Color = color;
        }


        public string HeaderText { get; set; } = "";
        public string FooterText { get; set; } = "";
        public string BodyText { get; set; } = "";
        public eTooltipColor Color { get; set; }

        /// <summary>The text shown: header, body and footer, each on its own lines.</summary>
        internal string DisplayText
        {
            get
            {
                var parts = new List<string>();
                if (!string.IsNullOrEmpty(HeaderText)) parts.Add(HeaderText);
                if (!string.IsNullOrEmpty(BodyText)) parts.Add(BodyText);
                if (!string.IsNullOrEmpty(FooterText)) parts.Add(FooterText);
                return string.Join(Environment.NewLine + Environment.NewLine, parts);
            }
        }
    }

    public class SuperTooltipEventArgs : EventArgs
    {
        public SuperTooltipEventArgs(object source, Point location)
        {
            Source = source;
            Location = location;
        }

        public object Source { get; }
        public Point Location { get; set; }
        public bool Cancel { get; set; }
    }

    public delegate void SuperTooltipEventHandler(object sender, SuperTooltipEventArgs e);

    /// <summary>Gives controls and items a rich tooltip, shown by a WinForms ToolTip (controls) or the item's own tip.</summary>
    [ProvideProperty("SuperTooltip", typeof(IComponent))]
    public class SuperTooltip : Component, IExtenderProvider
    {
        private readonly Dictionary<IComponent, SuperTooltipInfo> m_Infos = new Dictionary<IComponent, SuperTooltipInfo>();
        private readonly ToolTip m_ToolTip = new ToolTip();
        private bool m_Enabled = true;

        public SuperTooltip()
        {
            m_ToolTip.Popup += ToolTip_Popup;
        }

        public SuperTooltip(IContainer container) : this() { container?.Add(this); }

        /// <summary>Asks BeforeTooltipDisplay before a control's tip shows; a cancel keeps it hidden.</summary>
        private void ToolTip_Popup(object sender, PopupEventArgs e)
        {
            SuperTooltipInfo info;
            if (e.AssociatedControl == null || !m_Infos.TryGetValue(e.AssociatedControl, out info)) return;
            var a = new SuperTooltipEventArgs(e.AssociatedControl, Point.Empty);
            BeforeTooltipDisplay?.Invoke(this, a);
            e.Cancel = a.Cancel;
        }

        private void Item_MouseEnter(object sender, EventArgs e)
        {
            SuperTooltipInfo info;
            if (!m_Enabled || !m_Infos.TryGetValue((IComponent)sender, out info)) return;
            BeforeTooltipDisplay?.Invoke(this, new SuperTooltipEventArgs(sender, Point.Empty));
        }

        private void Target_MouseLeave(object sender, EventArgs e)
        {
            if (m_Enabled && m_Infos.ContainsKey((IComponent)sender)) TooltipClosed?.Invoke(this, EventArgs.Empty);
        }

        public event SuperTooltipEventHandler BeforeTooltipDisplay;
        public event EventHandler TooltipClosed;

        public SuperTooltipInfo DefaultTooltipSettings { get; set; } = new SuperTooltipInfo();
        public Font DefaultFont { get; set; }
        public string LicenseKey { get; set; }
        /// <summary>
        /// PositionBelowControl is never read here. The WinForms ToolTip places the tip at its own
        /// usual spot near the cursor, whereas the suite's SuperTooltip can place it below the
        /// control.
        /// </summary>
        public bool PositionBelowControl { get; set; } = true;
        public bool AntiAlias { get; set; } = true;

        public bool Enabled
        {
            get { return m_Enabled; }
            set { m_Enabled = value; m_ToolTip.Active = value; }
        }

        public bool CanExtend(object extendee) => extendee is Control || extendee is BaseItem;


        /// <summary>Gives the control or item the tooltip; Nothing removes it.</summary>
        public void SetSuperTooltip(IComponent component, SuperTooltipInfo info)
        {
            if (component == null) return;
            if (info == null) m_Infos.Remove(component); else m_Infos[component] = info;
            string text = info == null ? "" : info.DisplayText;
            if (component is Control c)
            {
                m_ToolTip.SetToolTip(c, text);
                c.MouseLeave -= Target_MouseLeave;
                c.MouseLeave += Target_MouseLeave;
            }
            else if (component is BaseItem item)
            {
                item.Tooltip = text;
                item.MouseEnter -= Item_MouseEnter;
                item.MouseEnter += Item_MouseEnter;
                item.ViewMouseLeave -= Target_MouseLeave;
                item.ViewMouseLeave += Target_MouseLeave;
            }
        }


        protected override void Dispose(bool disposing)
        {
            if (disposing) m_ToolTip.Dispose();
            base.Dispose(disposing);
        }
    }

    /// <summary>The message box, its button texts asked of LocalizationKeys.LocalizeString.</summary>
    public static class MessageBoxEx
    {

        public static DialogResult Show(string text) => Show(null, text, "", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1);
        public static DialogResult Show(string text, string caption) => Show(null, text, caption, MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1);
        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons) => Show(null, text, caption, buttons, MessageBoxIcon.None, MessageBoxDefaultButton.Button1);
        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon) => Show(null, text, caption, buttons, icon, MessageBoxDefaultButton.Button1);
        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon, MessageBoxDefaultButton defaultButton) => Show(null, text, caption, buttons, icon, defaultButton);
        public static DialogResult Show(IWin32Window owner, string text) => Show(owner, text, "", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1);
        public static DialogResult Show(IWin32Window owner, string text, string caption) => Show(owner, text, caption, MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1);
        public static DialogResult Show(IWin32Window owner, string text, string caption, MessageBoxButtons buttons) => Show(owner, text, caption, buttons, MessageBoxIcon.None, MessageBoxDefaultButton.Button1);
        public static DialogResult Show(IWin32Window owner, string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon) => Show(owner, text, caption, buttons, icon, MessageBoxDefaultButton.Button1);

        /// <summary>Shows the message in a modal dialog and returns the button chosen.</summary>
        public static DialogResult Show(IWin32Window owner, string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon, MessageBoxDefaultButton defaultButton)
        {
            using (var f = new MessageBoxForm(text ?? "", caption ?? "", buttons, icon, defaultButton))
                return owner != null ? f.ShowDialog(owner) : f.ShowDialog();
        }

        private sealed class MessageBoxForm : Form
        {
            public MessageBoxForm(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon, MessageBoxDefaultButton defaultButton)
            {
                Text = caption;
                FormBorderStyle = FormBorderStyle.FixedDialog;
                MaximizeBox = false;
                MinimizeBox = false;
                ShowInTaskbar = false;
                StartPosition = FormStartPosition.CenterParent;
                AutoScaleMode = AutoScaleMode.Font;
                Font = SystemFonts.MessageBoxFont;

                Icon sysIcon = IconFor(icon);
                int left = 12;
                if (sysIcon != null)
                {
                    var pb = new PictureBox { Image = sysIcon.ToBitmap(), SizeMode = PictureBoxSizeMode.AutoSize, Location = new Point(12, 12) };
                    Controls.Add(pb);
                    left = 12 + 32 + 12;
                }
                Size textSize = TextRenderer.MeasureText(text, Font, new Size(420, 0), TextFormatFlags.WordBreak);
                var label = new Label { Text = text, AutoSize = false, Location = new Point(left, 14), Size = new Size(textSize.Width + 4, textSize.Height + 4), UseMnemonic = false };
                Controls.Add(label);

                var results = ResultsFor(buttons);
                int bw = 80, bh = 26, gap = 8;
                int buttonsWidth = results.Count * bw + (results.Count - 1) * gap;
                int width = Math.Max(label.Right + 12, buttonsWidth + 24);
                width = Math.Max(width, 200);
                int top = Math.Max(label.Bottom, sysIcon != null ? 12 + 32 : 0) + 16;
                int x = width - 12 - buttonsWidth;
                var made = new List<Button>();
                foreach (DialogResult r in results)
                {
                    var b = new Button { Text = ButtonText(r), DialogResult = r, Location = new Point(x, top), Size = new Size(bw, bh) };
                    Controls.Add(b);
                    made.Add(b);
                    x += bw + gap;
                }
                ClientSize = new Size(width, top + bh + 12);
                int def = defaultButton == MessageBoxDefaultButton.Button3 ? 2 : defaultButton == MessageBoxDefaultButton.Button2 ? 1 : 0;
                if (def < made.Count) { AcceptButton = made[def]; ActiveControl = made[def]; }
                if (results.Contains(DialogResult.Cancel)) CancelButton = made[results.IndexOf(DialogResult.Cancel)];
                else if (results.Count == 1) CancelButton = made[0];
            }

            private static Icon IconFor(MessageBoxIcon icon)
            {
                switch (icon)
                {
                    case MessageBoxIcon.Error: return SystemIcons.Error;
                    case MessageBoxIcon.Warning: return SystemIcons.Warning;
                    case MessageBoxIcon.Question: return SystemIcons.Question;
                    case MessageBoxIcon.Information: return SystemIcons.Information;
                    default: return null;
                }
            }

            private static List<DialogResult> ResultsFor(MessageBoxButtons buttons)
            {
                switch (buttons)
                {
                    case MessageBoxButtons.OKCancel: return new List<DialogResult> { DialogResult.OK, DialogResult.Cancel };
                    case MessageBoxButtons.AbortRetryIgnore: return new List<DialogResult> { DialogResult.Abort, DialogResult.Retry, DialogResult.Ignore };
                    case MessageBoxButtons.YesNoCancel: return new List<DialogResult> { DialogResult.Yes, DialogResult.No, DialogResult.Cancel };
                    case MessageBoxButtons.YesNo: return new List<DialogResult> { DialogResult.Yes, DialogResult.No };
                    case MessageBoxButtons.RetryCancel: return new List<DialogResult> { DialogResult.Retry, DialogResult.Cancel };
                    default: return new List<DialogResult> { DialogResult.OK };
                }
            }

            private static string ButtonText(DialogResult r)
            {
                switch (r)
                {
                    case DialogResult.OK: return LocalizationKeys.Localize(LocalizationKeys.MessageBoxOkButton, "OK");
                    case DialogResult.Cancel: return LocalizationKeys.Localize(LocalizationKeys.MessageBoxCancelButton, "Cancel");
                    case DialogResult.Yes: return LocalizationKeys.Localize(LocalizationKeys.MessageBoxYesButton, "&Yes");
                    case DialogResult.No: return LocalizationKeys.Localize(LocalizationKeys.MessageBoxNoButton, "&No");
                    case DialogResult.Abort: return "&Abort";
                    case DialogResult.Retry: return "&Retry";
                    case DialogResult.Ignore: return "&Ignore";
                    default: return r.ToString();
                }
            }
        }
    }

    public class PopupOpenEventArgs : EventArgs
    {
        public bool Cancel { get; set; }
    }

    public delegate void PopupOpenEventHandler(object sender, PopupOpenEventArgs e);

    /// <summary>One folder (or other place) of a crumb bar; its sub items are the places under it.</summary>
    public class CrumbBarItem : ButtonItem
    {
        public CrumbBarItem() { }
        public CrumbBarItem(string name) : base(name) { }
        public CrumbBarItem(string name, string text) : base(name, text) { }

        /// <summary>True when this is the crumb bar's selected item.</summary>
        public bool IsSelected => ContainerControl is CrumbBar cb && cb.SelectedItem == this;
    }

    public class CrumbBarSelectionEventArgs : EventArgs
    {
        public CrumbBarSelectionEventArgs(CrumbBarItem newSelectedItem) { NewSelectedItem = newSelectedItem; }
        public CrumbBarItem NewSelectedItem { get; }
        public bool Cancel { get; set; }
    }

    public delegate void CrumBarSelectionEventHandler(object sender, CrumbBarSelectionEventArgs e);

    /// <summary>Shows the path from the root to the selected item, one button per step; the arrow after a step
    /// lists the places under it, and choosing one selects it.</summary>
    public class CrumbBar : ContainerControl, IItemHost
    {
        private readonly ToolStrip m_Strip;
        private CrumbBarItem m_Selected;

        public CrumbBar()
        {
            Items = new SubItemsCollection(this);
            m_Strip = new ToolStrip { Dock = DockStyle.Fill, GripStyle = ToolStripGripStyle.Hidden, RenderMode = ToolStripRenderMode.System, CanOverflow = true };
            m_Strip.DoubleClick += (s, e) => OnDoubleClick(e);
            m_Strip.Click += (s, e) => OnClick(e);
            m_Strip.Leave += (s, e) => OnLeave(e);
            Controls.Add(m_Strip);
            BackgroundStyle = new ElementStyle();
        }

        public event CrumBarSelectionEventHandler SelectedItemChanging;
        public event CrumBarSelectionEventHandler SelectedItemChanged;
        public event EventHandler PopupOpen;

        public SubItemsCollection Items { get; }
        public ElementStyle BackgroundStyle { get; }
        public bool ContainerControlProcessDialogKey { get; set; }
        public string LicenseKey { get; set; }
        public eDotNetBarStyle Style { get; set; }
        public string PathSeparator { get; set; } = "\\";

        public CrumbBarItem SelectedItem
        {
            get { return m_Selected; }
            set
            {
                if (m_Selected == value) return;
                var e = new CrumbBarSelectionEventArgs(value);
                SelectedItemChanging?.Invoke(this, e);
                if (e.Cancel) return;
                m_Selected = value;
                ItemsChanged();
                SelectedItemChanged?.Invoke(this, new CrumbBarSelectionEventArgs(value));
            }
        }

        private bool m_Pending;

        /// <summary>Shows the path anew once the current event is over (at once while there is no window yet).</summary>
        public void ItemsChanged()
        {
            if (!IsHandleCreated || IsDisposed) { Rebuild(); return; }
            if (m_Pending) return;
            m_Pending = true;
            BeginInvoke(new MethodInvoker(() => { if (m_Pending && !IsDisposed) Rebuild(); }));
        }

        public void RecalcLayout() { Rebuild(); }

        private void Rebuild()
        {
            m_Pending = false;
            m_Strip.SuspendLayout();
            var old = new List<ToolStripItem>();
            foreach (ToolStripItem i in m_Strip.Items) old.Add(i);
            m_Strip.Items.Clear();
            foreach (ToolStripItem i in old) ItemStrip.DisposeView(i);
            var path = new List<CrumbBarItem>();
            for (BaseItem i = m_Selected; i != null; i = i.Parent)
                if (i is CrumbBarItem c) path.Insert(0, c);
            if (path.Count == 0)
                foreach (BaseItem i in Items)
                    if (i is CrumbBarItem c) { path.Add(c); break; }
            foreach (CrumbBarItem step in path)
            {
                CrumbBarItem item = step;
                var b = new ToolStripSplitButton(step.Text, step.Image) { DisplayStyle = ToolStripItemDisplayStyle.ImageAndText };
                b.ButtonClick += (s, e) => SelectedItem = item;
                b.DropDownOpening += (s, e) => { FillDropDown(b, item); PopupOpen?.Invoke(this, EventArgs.Empty); };
                b.DropDownItems.Add(new ToolStripMenuItem("..."));
                m_Strip.Items.Add(b);
            }
            m_Strip.ResumeLayout(true);
        }

        private void FillDropDown(ToolStripSplitButton b, CrumbBarItem item)
        {
            b.DropDownItems.Clear();
            foreach (BaseItem sub in item.SubItems)
            {
                if (!(sub is CrumbBarItem c) || !c.Visible) continue;
                var mi = new ToolStripMenuItem(c.Text, c.Image);
                mi.Click += (s, e) => SelectedItem = c;
                b.DropDownItems.Add(mi);
            }
        }
    }
}

namespace DevComponents.DotNetBar.Controls
{
    /// <summary>A slider with a text beside it: a WinForms TrackBar and Label.</summary>
    public class Slider : Control
    {
        private readonly TrackBar m_Track = new TrackBar { TickStyle = TickStyle.None, AutoSize = false, Maximum = 100 };
        private readonly Label m_Label = new Label { TextAlign = ContentAlignment.MiddleLeft, AutoSize = false };
        private eSliderLabelPosition m_LabelPosition = eSliderLabelPosition.Left;
        private int m_LabelWidth = 38;

        public Slider()
        {
            SetStyle(ControlStyles.SupportsTransparentBackColor, true);
            Controls.Add(m_Track);
            Controls.Add(m_Label);
            BackgroundStyle = new ElementStyle();
            Size = new Size(150, 23);
        }


        public ElementStyle BackgroundStyle { get; }
        public string LicenseKey { get; set; }
        public eDotNetBarStyle Style { get; set; }
        public Color TextColor { get { return m_Label.ForeColor; } set { m_Label.ForeColor = value; } }

        public int Value { get { return m_Track.Value; } set { m_Track.Value = Math.Max(m_Track.Minimum, Math.Min(m_Track.Maximum, value)); } }
        public int Minimum { get { return m_Track.Minimum; } set { m_Track.Minimum = value; } }
        public int Maximum { get { return m_Track.Maximum; } set { m_Track.Maximum = value; } }
        public int Step { get { return m_Track.SmallChange; } set { m_Track.SmallChange = value; m_Track.LargeChange = value; } }

        public eSliderLabelPosition LabelPosition { get { return m_LabelPosition; } set { m_LabelPosition = value; PerformLayout(); } }
        public int LabelWidth { get { return m_LabelWidth; } set { m_LabelWidth = value; PerformLayout(); } }

        public override string Text { get { return m_Label.Text; } set { m_Label.Text = value; base.Text = value; } }

        public bool CallBasePaintBackground { get; set; } = true;

        public void RecalcLayout() { PerformLayout(); }


        protected override void OnLayout(LayoutEventArgs e)
        {
            Rectangle r = ClientRectangle;
            int lw = Math.Min(m_LabelWidth, r.Width);
            switch (m_LabelPosition)
            {
                case eSliderLabelPosition.Right:
                    m_Label.Bounds = new Rectangle(r.Right - lw, r.Y, lw, r.Height);
                    m_Track.Bounds = new Rectangle(r.X, r.Y, r.Width - lw, r.Height);
                    break;
                case eSliderLabelPosition.Top:
                    m_Label.Bounds = new Rectangle(r.X, r.Y, r.Width, r.Height / 2);
                    m_Track.Bounds = new Rectangle(r.X, r.Y + r.Height / 2, r.Width, r.Height - r.Height / 2);
                    break;
                case eSliderLabelPosition.Bottom:
                    m_Track.Bounds = new Rectangle(r.X, r.Y, r.Width, r.Height / 2);
                    m_Label.Bounds = new Rectangle(r.X, r.Y + r.Height / 2, r.Width, r.Height - r.Height / 2);
                    break;
                default:
                    m_Label.Bounds = new Rectangle(r.X, r.Y, lw, r.Height);
                    m_Track.Bounds = new Rectangle(r.X + lw, r.Y, r.Width - lw, r.Height);
                    break;
            }
        }
    }
}

namespace DevComponents.Editors
{
    /// <summary>An entry of a combo box: a text with an optional image and value.</summary>
    public class ComboItem
    {
        public ComboItem() { }
        public ComboItem(string text) { Text = text; }
        public ComboItem(string text, Image image) { Text = text; Image = image; }

        public string Text { get; set; } = "";
        public string Name { get; set; } = "";
        public Image Image { get; set; }
        public int ImageIndex { get; set; } = -1;
        public object Tag { get; set; }
        public object Value { get; set; }
        public Color ForeColor { get; set; } = Color.Empty;

        public override string ToString() => Text;
    }
}
