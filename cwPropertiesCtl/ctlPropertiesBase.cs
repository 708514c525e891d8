using System;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Resources;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using cwDPIHelper;
using cwUDTDEF;

[assembly: InternalsVisibleTo("cwPropertiesCtl.Tests")]

namespace cwPropertiesCtl
{
    public delegate void CloseControlEventHandler();
    public delegate void RecalculatedEventHandler();
    public delegate void FieldChangedEventHandler();

    /// <summary>
    /// What the property panels share: a caption with the image of the kind of item shown, a grid of
    /// labels and editors built in code, and Apply and Close buttons. A change made by the user in an
    /// editable field marks the panel dirty; filling the fields from the model does not.
    /// </summary>
    public class ctlPropertiesBase : UserControl
    {
        /// <summary>Raised by the Close button.</summary>
        public event CloseControlEventHandler CloseControl;
        /// <summary>Raised after edits were written into the latest revision, so the board or the tree is redrawn.</summary>
        public event RecalculatedEventHandler Recalculated;

        protected readonly Panel pnlCaption;
        protected readonly PictureBox picCaption;
        protected readonly Label lblCaption;
        protected readonly TableLayoutPanel tblFields;
        protected readonly FlowLayoutPanel pnlButtons;
        protected readonly Button btnApply;
        protected readonly Button btnClose;

        private readonly System.Collections.Generic.List<Control> lstEditable = new System.Collections.Generic.List<Control>();
        private bool bLoading;
        private bool bDirty;
        private bool bReadOnly;

        public ctlPropertiesBase()
        {
            tblFields = new TableLayoutPanel();
            tblFields.Dock = DockStyle.Fill;
            tblFields.AutoScroll = true;
            tblFields.ColumnCount = 2;
            tblFields.ColumnStyles.Add(new ColumnStyle(SizeType.AutoSize));
            tblFields.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
            tblFields.Padding = new Padding(4);

            picCaption = new PictureBox();
            picCaption.Dock = DockStyle.Left;
            picCaption.SizeMode = PictureBoxSizeMode.CenterImage;
            picCaption.Width = clsCWDPIHelper.Instance().GetImageSize() + 8;

            lblCaption = new Label();
            lblCaption.Dock = DockStyle.Fill;
            lblCaption.TextAlign = ContentAlignment.MiddleLeft;
            lblCaption.Font = new Font(Font, FontStyle.Bold);

            pnlCaption = new Panel();
            pnlCaption.Dock = DockStyle.Top;
            pnlCaption.Height = clsCWDPIHelper.Instance().GetImageSize() + 8;
            pnlCaption.Controls.Add(lblCaption);
            pnlCaption.Controls.Add(picCaption);

            btnClose = new Button();
            btnClose.Text = "Close";
            btnClose.AutoSize = true;
            btnClose.Click += (s, e) => CloseControl?.Invoke();

            btnApply = new Button();
            btnApply.Text = "Apply";
            btnApply.AutoSize = true;
            btnApply.Click += (s, e) => ApplyChanges();

            pnlButtons = new FlowLayoutPanel();
            pnlButtons.Dock = DockStyle.Bottom;
            pnlButtons.FlowDirection = FlowDirection.RightToLeft;
            pnlButtons.AutoSize = true;
            pnlButtons.Controls.Add(btnClose);
            pnlButtons.Controls.Add(btnApply);

            Controls.Add(tblFields);
            Controls.Add(pnlCaption);
            Controls.Add(pnlButtons);
        }

        /// <summary>True when the user has changed a field since the panel was filled or saved.</summary>
        public bool IsDirty
        {
            get { return bDirty; }
        }

        /// <summary>True while the fields are filled from the model.</summary>
        protected bool Loading
        {
            get { return bLoading; }
        }

        /// <summary>Caption text and the image (a name in the group list's images) shown above the fields.</summary>
        protected void SetCaption(string Text, string ImageName)
        {
            lblCaption.Text = Text;
            picCaption.Image = ImageName == null ? null : GetImage(ImageName);
        }

        /// <summary>An image of the group list's resources in the size for the screen's DPI.</summary>
        internal static Image GetImage(string ImageName)
        {
            ResourceManager rm = new ComponentResourceManager(typeof(ctlGroup));
            return clsCWDPIHelper.Instance().GetImageResource(ref rm, ImageName);
        }

        protected TextBox AddText(string Caption, bool Editable)
        {
            TextBox txt = new TextBox();
            txt.Dock = DockStyle.Fill;
            txt.ReadOnly = !Editable;
            txt.TextChanged += Field_Changed;
            AddRow(Caption, txt, Editable);
            return txt;
        }

        /// <summary>A drop-down list of fixed items (item i stands for value i of the field it edits).</summary>
        protected ComboBox AddList(string Caption, bool Editable, params string[] Items)
        {
            ComboBox cbo = new ComboBox();
            cbo.Dock = DockStyle.Fill;
            cbo.DropDownStyle = ComboBoxStyle.DropDownList;
            cbo.Items.AddRange(Items);
            cbo.Enabled = Editable;
            cbo.SelectedIndexChanged += Field_Changed;
            AddRow(Caption, cbo, Editable);
            return cbo;
        }

        protected CheckBox AddCheck(string Caption, bool Editable)
        {
            CheckBox chk = new CheckBox();
            chk.Enabled = Editable;
            chk.CheckedChanged += Field_Changed;
            AddRow(Caption, chk, Editable);
            return chk;
        }

        private void AddRow(string Caption, Control Editor, bool Editable)
        {
            Label lbl = new Label();
            lbl.Text = Caption;
            lbl.AutoSize = true;
            lbl.Anchor = AnchorStyles.Left;
            int row = tblFields.RowCount;
            tblFields.RowCount = row + 1;
            tblFields.RowStyles.Add(new RowStyle(SizeType.AutoSize));
            tblFields.Controls.Add(lbl, 0, row);
            tblFields.Controls.Add(Editor, 1, row);
            if (Editable)
                lstEditable.Add(Editor);
        }

        /// <summary>Shows or hides the row of an editor together with its label.</summary>
        protected void ShowRow(Control Editor, bool Show)
        {
            Control lbl = tblFields.GetControlFromPosition(0, tblFields.GetRow(Editor));
            Editor.Visible = Show;
            if (lbl != null)
                lbl.Visible = Show;
        }

        private void Field_Changed(object sender, EventArgs e)
        {
            if (bLoading || bReadOnly)
                return;
            bDirty = true;
            OnFieldChanged();
        }

        /// <summary>Called after the user changed a field.</summary>
        protected virtual void OnFieldChanged()
        {
        }

        /// <summary>Called by the Apply button: writes the fields back into the item shown.</summary>
        protected virtual void ApplyChanges()
        {
        }

        /// <summary>Writes the fields into the item shown and marks the panel clean.</summary>
        protected virtual void Write()
        {
        }

        /// <summary>
        /// Writes the edits when an item is shown, the user changed a field and Found, the item a save
        /// names, is the one Shown; then raises Recalculated when RevisionType is 0 (a save into the
        /// latest revision; 1 stands for an earlier one).
        /// </summary>
        protected void SaveShown(object Shown, object Found, int RevisionType = 0)
        {
            if (Shown == null || !IsDirty || Found != Shown)
                return;
            Write();
            if (RevisionType == 0)
                RaiseRecalculated();
        }

        protected void RaiseRecalculated()
        {
            Recalculated?.Invoke();
        }

        /// <summary>Starts filling the fields: changes made now are not the user's.</summary>
        protected void BeginLoad()
        {
            bLoading = true;
        }

        /// <summary>Ends filling the fields; the panel is clean afterwards.</summary>
        protected void EndLoad()
        {
            bLoading = false;
            bDirty = false;
        }

        /// <summary>Marks the fields as written back.</summary>
        protected void ClearDirty()
        {
            bDirty = false;
        }

        /// <summary>Locks or unlocks the editable fields and the Apply button.</summary>
        protected void SetReadOnly(bool ReadOnly)
        {
            bReadOnly = ReadOnly;
            foreach (Control ctl in lstEditable)
            {
                TextBox txt = ctl as TextBox;
                if (txt != null)
                    txt.ReadOnly = ReadOnly;
                else
                    ctl.Enabled = !ReadOnly;
            }
            btnApply.Enabled = !ReadOnly;
        }

        /// <summary>
        /// In the view of the CAD model (clsECADRevisions.DisplayMode.MACAD) the panel sits in a window
        /// with its own buttons, so its Apply and Close buttons are hidden.
        /// </summary>
        protected void SetButtonsForDisplayMode(byte DisplayMode)
        {
            pnlButtons.Visible = DisplayMode != clsECADRevisions.DisplayMode.MACAD;
        }

        protected static string Num(double Value)
        {
            return Value.ToString("0.######", CultureInfo.CurrentCulture);
        }

        /// <summary>The number typed in a field; the old value when the text is not a number.</summary>
        protected static double ReadNum(TextBox Field, double OldValue)
        {
            double value;
            if (double.TryParse(Field.Text, NumberStyles.Float, CultureInfo.CurrentCulture, out value))
                return value;
            return OldValue;
        }

        /// <summary>
        /// Name of an enum value as first declared: the model's enums give one value several names, and
        /// the first is the plain one.
        /// </summary>
        internal static string EnumName(Enum Value)
        {
            foreach (System.Reflection.FieldInfo field in Value.GetType().GetFields(System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Static))
            {
                if (Equals(field.GetValue(null), Value))
                    return field.Name;
            }
            return Value.ToString();
        }

        protected static string Side(bool OnTop)
        {
            return OnTop ? "Top" : "Bottom";
        }

        /// <summary>The first board of a revision's design, or null.</summary>
        internal static clsBoard FirstBoard(clsRevision Revision)
        {
            if (Revision == null || Revision.objECAD == null || Revision.objECAD.nBoards == 0)
                return null;
            return Revision.objECAD.Boards[0];
        }

        /// <summary>Item Index of a list, or null when the index is outside it.</summary>
        internal static T ItemAt<T>(T[] List, int Index) where T : class
        {
            if (List == null || Index < 0 || Index >= List.Length)
                return null;
            return List[Index];
        }

        /// <summary>Diameter of the first circle in a shape (a hole's or a via's size); 0 when there is none.</summary>
        internal static double ShapeDiameter(clsBaseGeometry Shape)
        {
            clsLineSegment seg = FirstCircle(Shape);
            return seg == null ? 0 : seg.Diameter;
        }

        internal static clsLineSegment FirstCircle(clsBaseGeometry Shape)
        {
            return Shape == null ? null : Shape.FirstCircle();
        }

        /// <summary>The width of the lines of a shape (a trace's width): that of its first extrusion.</summary>
        internal static double LineWidth(clsBaseGeometry Shape)
        {
            if (Shape == null)
                return 0;
            foreach (clsExtrusion ext in Shape.Extrusions)
            {
                if (ext != null)
                    return ext.LineWidth;
            }
            return 0;
        }

        /// <summary>Total length of the segments of a shape.</summary>
        internal static double PathLength(clsBaseGeometry Shape)
        {
            double length = 0;
            if (Shape == null)
                return 0;
            foreach (clsExtrusion ext in Shape.Extrusions)
            {
                if (ext == null)
                    continue;
                foreach (clsLineSegment seg in ext.LineSegments)
                {
                    if (seg != null)
                        length += seg.Length;
                }
            }
            return length;
        }

        internal static int SegmentCount(clsBaseGeometry Shape)
        {
            int n = 0;
            if (Shape == null)
                return 0;
            foreach (clsExtrusion ext in Shape.Extrusions)
            {
                if (ext != null)
                    n += ext.nLineSegments;
            }
            return n;
        }

        /// <summary>Name of a layer of the design by its number (counted from 1), or the number itself.</summary>
        internal static string LayerName(clsUDTDEF Design, int Number)
        {
            if (Design != null && Design.Layers != null)
            {
                foreach (clsLayer layer in Design.Layers)
                {
                    if (layer != null && layer.number == Number)
                        return layer.name;
                }
            }
            return Number == 0 ? "" : Number.ToString(CultureInfo.CurrentCulture);
        }
    }
}
