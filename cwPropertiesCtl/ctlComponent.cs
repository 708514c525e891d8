using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using cwLanguage;
using cwOPTDEF;
using cwUDTDEF;

namespace cwPropertiesCtl
{
    public delegate void ComponentButtonEventHandler();
    public delegate void ReadStateEventHandler();
    public delegate void GetComponentFileNameAndDocIDEventHandler(string strFileNameIn, ref string docNameOut, ref string docIDOut);
    public delegate void GetECADFilePathEventHandler(ref string filePath);
    public delegate void GetElectronicPhysicalComponentEventHandler(ref string compPartNumIn, ref string cachePathOut, ref string plmIDOut);
    public delegate void SetNewCustomPropertValueInDatabaseEventHandler(string customPropNewValue, int propKey, string propName);

    /// <summary>
    /// Properties of a component (the part placed on the board, or a part of the library): name, part
    /// number, device class, reference designator prefix, height, CAD model file and configuration,
    /// orientation and the position of the model, and, in the library, its custom properties. The
    /// fields are edited after Edit (or when shown unlocked) and written into the component by OK.
    /// </summary>
    public class ctlComponent : ctlPropertiesBase
    {
        /// <summary>How much the panel shows: Compact leaves out the caption and the count of placements.</summary>
        public enum PropDisplayStyle
        {
            Normal = 0,
            Compact = 1
        }

        public event ComponentButtonEventHandler OKButton;
        public event ComponentButtonEventHandler CancelButton;
        public event ComponentButtonEventHandler EditPropertiesButton;
        public event ComponentButtonEventHandler AddNewCustomPropertyButton;
        public event ComponentButtonEventHandler DeleteCustomPropertyButton;
        /// <summary>Raised after a component was shown, so the owner fills in its custom property values.</summary>
        public event ComponentButtonEventHandler SetCustomPropertiesValuesInRightPanel;
        /// <summary>Raised so the owner refreshes the state of the collaboration platform in the options.</summary>
        public event ReadStateEventHandler ReadSW3DExperienceState;
        /// <summary>Raised so the owner refreshes the name of the components table in the options.</summary>
        public event ReadStateEventHandler ReadSW3DXConnectorTableName;
        /// <summary>Asks the owner for the platform document of a CAD file that was picked.</summary>
        public event GetComponentFileNameAndDocIDEventHandler GetComponentFileNameAndDocID;
        /// <summary>Asks the owner for the path of the ECAD file open, where the CAD file dialog starts.</summary>
        public event GetECADFilePathEventHandler GetECADFilePath;
        /// <summary>Asks the owner to find the part number on the platform: the local copy and its id come back.</summary>
        public event GetElectronicPhysicalComponentEventHandler GetElectronicPhysicalComponent;
        /// <summary>Raised when the user changed a custom property value of a library component.</summary>
        public event SetNewCustomPropertValueInDatabaseEventHandler SetNewCustomPropertValueInDatabase;
        /// <summary>Raised when the user changes a field.</summary>
        public event FieldChangedEventHandler FieldChanged;

        private clsComponent objComponent;
        private string strDocID;
        private bool bCleared;
        private bool bEditing;
        private bool bSettingCustom;

        private readonly SplitContainer splitFields;
        private readonly GroupBox grpCustom;
        private readonly TableLayoutPanel tblCustom;
        private readonly List<TextBox> lstCustom = new List<TextBox>();
        private readonly HashSet<TextBox> setCustomChanged = new HashSet<TextBox>();

        internal readonly TextBox txtName, txtPartNumber, txtType, txtDeviceClass, txtRefDesPrefix, txtHeight, txtCADPath,
            txtConfig, txtX, txtY, txtZ, txtAngle, txtDocStatus, txtInstances;
        internal readonly ComboBox cboOrientation;
        internal readonly Button btnEdit, btnOK, btnCancel, btnAddProperty, btnDeleteProperty, btnBrowse, btnFind;

        public ctlComponent()
        {
            SetCaption("Component", "i_cwcptinstance");
            txtName = AddText("Name", true);
            txtPartNumber = AddText("Part number", true);
            txtType = AddText(clsLanguage.langStr(1669), false);
            txtDeviceClass = AddText("Device class", true);
            txtRefDesPrefix = AddText(clsLanguage.langStr(812), true);
            txtHeight = AddText("Height", true);
            txtCADPath = AddText("CAD file", true);
            txtConfig = AddText(clsLanguage.langStr(1672), true);
            // Item i is clsComponent.enmOrientation value i.
            cboOrientation = AddList(clsLanguage.langStr(815), true, "Not specified", "Top", "Front", "Side");
            txtX = AddText("Model X", true);
            txtY = AddText("Model Y", true);
            txtZ = AddText("Model Z", true);
            txtAngle = AddText(clsLanguage.langStr(461), true);
            txtDocStatus = AddText(clsLanguage.langStr(2723), false);
            txtInstances = AddText("Placed", false);

            tblCustom = new TableLayoutPanel();
            tblCustom.Dock = DockStyle.Fill;
            tblCustom.AutoScroll = true;
            tblCustom.ColumnCount = 2;
            tblCustom.ColumnStyles.Add(new ColumnStyle(SizeType.AutoSize));
            tblCustom.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
            grpCustom = new GroupBox();
            grpCustom.Text = "Custom properties";
            grpCustom.Dock = DockStyle.Fill;
            grpCustom.Controls.Add(tblCustom);

            splitFields = new SplitContainer();
            splitFields.Dock = DockStyle.Fill;
            splitFields.Orientation = Orientation.Horizontal;
            Controls.Remove(tblFields);
            splitFields.Panel1.Controls.Add(tblFields);
            splitFields.Panel2.Controls.Add(grpCustom);
            Controls.Add(splitFields);
            Controls.SetChildIndex(splitFields, 0);
            splitFields.SizeChanged += (s, e) => ResetVerticalSplitContainerHeight();

            btnApply.Visible = false;
            btnClose.Visible = false;
            btnCancel = AddButton("Cancel", (s, e) => Cancel());
            btnOK = AddButton("OK", (s, e) => OK());
            btnEdit = AddButton("Edit", (s, e) => EditPropertiesButton?.Invoke());
            btnDeleteProperty = AddButton("Delete property", (s, e) => DeleteCustomPropertyButton?.Invoke());
            btnAddProperty = AddButton("Add property", (s, e) => AddNewCustomPropertyButton?.Invoke());
            btnFind = AddButton("Find on platform", (s, e) => FindOnPlatform());
            btnBrowse = AddButton("Browse...", (s, e) => BrowseCADFile());

            ClearControl();
            EnableControl(false);
        }

        private Button AddButton(string Text, EventHandler Click)
        {
            Button btn = new Button();
            btn.Text = Text;
            btn.AutoSize = true;
            btn.Click += Click;
            pnlButtons.Controls.Add(btn);
            return btn;
        }

        /// <summary>Name typed for the component.</summary>
        public string ComponentName
        {
            get { return txtName.Text; }
        }

        /// <summary>The component shown, with the edits written in by OK or UpdateComponentObject.</summary>
        public clsComponent GetComponent()
        {
            return objComponent;
        }

        /// <summary>
        /// Shows component CptIndex of the revision's board, locked when ReadOnlyIn; False when there is
        /// none. A component of a board has no library data, so the library's controls are hidden.
        /// </summary>
        public bool LoadUDT(clsRevision RevisionIn, int CptIndex, bool ReadOnlyIn, byte DisplayMode = clsECADRevisions.DisplayMode.ALL)
        {
            clsBoard board = FirstBoard(RevisionIn);
            clsComponent component = ItemAt(board == null ? null : board.Components, CptIndex);
            if (component == null)
                return false;
            HideCWLibrarySpecificControls();
            ShowComponent(component, !ReadOnlyIn);
            btnCancel.Visible = btnOK.Visible = DisplayMode != clsECADRevisions.DisplayMode.MACAD;
            return true;
        }

        /// <summary>Shows a component; with EnableEdit its fields can be edited at once.</summary>
        public void ShowComponent(clsComponent ComponentIn, bool EnableEdit)
        {
            objComponent = ComponentIn;
            bCleared = false;
            Fill();
            EnableControl(EnableEdit);
        }

        /// <summary>Empties the fields for a new component; OK then writes them into that new component.</summary>
        public void ClearControl()
        {
            objComponent = new clsComponent();
            bCleared = true;
            strDocID = null;
            BeginLoad();
            foreach (TextBox txt in new[] { txtName, txtPartNumber, txtType, txtDeviceClass, txtRefDesPrefix, txtHeight, txtCADPath, txtConfig, txtX, txtY, txtZ, txtAngle, txtDocStatus, txtInstances })
                txt.Text = "";
            cboOrientation.SelectedIndex = 0;
            foreach (TextBox txt in lstCustom)
                txt.Text = "";
            setCustomChanged.Clear();
            EndLoad();
        }

        private void Fill()
        {
            clsComponent c = objComponent;
            strDocID = null;
            BeginLoad();
            txtName.Text = c.Name;
            txtPartNumber.Text = c.PartNumber;
            txtType.Text = c.Type == clsBaseComponent.ComponentType.MechanicalComponent ? clsLanguage.langStr(430) : clsLanguage.langStr(431);
            txtDeviceClass.Text = c.DeviceClass;
            txtRefDesPrefix.Text = c.RefDesPrefix;
            txtHeight.Text = Num(c.Height);
            txtCADPath.Text = c.CADPath;
            txtConfig.Text = c.CADConfig;
            cboOrientation.SelectedIndex = (int)c.Orientation;
            txtX.Text = Num(c.Shape.Xpos);
            txtY.Text = Num(c.Shape.Ypos);
            txtZ.Text = Num(c.Shape.Zpos);
            txtAngle.Text = Num(c.Shape.Rotation);
            txtDocStatus.Text = c.swDocID == "Temp" ? "Offline" : "Online";
            txtInstances.Text = c.nInstances.ToString();
            foreach (TextBox txt in lstCustom)
                txt.Text = "";
            setCustomChanged.Clear();
            EndLoad();

            ReadSW3DExperienceState?.Invoke();
            ReadSW3DXConnectorTableName?.Invoke();
            bool platform = clsOptions.Instance.Is3DEXPConnector;
            ShowRow(txtDocStatus, platform);
            btnFind.Visible = platform;

            if (grpCustom.Visible)
                SetCustomPropertiesValuesInRightPanel?.Invoke();
        }

        /// <summary>Unlocks (or locks) the fields for editing; Edit is offered while they are locked.</summary>
        public void EnableControl(bool Enable)
        {
            bEditing = Enable;
            SetReadOnly(!Enable);
            foreach (TextBox txt in lstCustom)
                txt.ReadOnly = !Enable;
            btnOK.Enabled = Enable;
            btnCancel.Enabled = Enable;
            btnBrowse.Enabled = Enable;
            btnFind.Enabled = Enable;
            btnEdit.Enabled = !Enable;
        }

        public void EnableEditPropertyButton(bool Enable)
        {
            btnEdit.Enabled = Enable && !bEditing;
        }

        public void EnableAddNewCustomPropertyButton(bool Enable)
        {
            btnAddProperty.Enabled = Enable;
        }

        public void EnableDeleteCustomPropertyButton(bool Enable)
        {
            btnDeleteProperty.Enabled = Enable;
        }

        /// <summary>Hides what only the library uses: Edit, the custom properties and their buttons.</summary>
        public void HideCWLibrarySpecificControls()
        {
            btnEdit.Visible = false;
            btnAddProperty.Visible = false;
            btnDeleteProperty.Visible = false;
            grpCustom.Visible = false;
            splitFields.Panel2Collapsed = true;
        }

        public void SetDisplayMode(PropDisplayStyle Style)
        {
            pnlCaption.Visible = Style != PropDisplayStyle.Compact;
            ShowRow(txtInstances, Style != PropDisplayStyle.Compact);
        }

        /// <summary>
        /// Adds the names of the fields shown that the library can also show as list columns, as the
        /// library names them.
        /// </summary>
        public void GetVisiblePropertiesForColumn(ArrayList PropertiesOut)
        {
            string unit = clsOptions.Instance.DisplayUnits == 1 ? clsLanguage.langStr(1015) : clsLanguage.langStr(1014);
            PropertiesOut.Add(clsLanguage.langStr(1669));
            PropertiesOut.Add(clsLanguage.langStr(812));
            PropertiesOut.Add(clsLanguage.langStr(1672));
            PropertiesOut.Add(clsLanguage.langStr(814) + " (" + unit + ")");
            PropertiesOut.Add(clsLanguage.langStr(461));
            PropertiesOut.Add(clsLanguage.langStr(815) + " (" + clsLanguage.langStr(816) + ")");
            if (txtDocStatus.Visible)
                PropertiesOut.Add(clsLanguage.langStr(2723));
        }

        /// <summary>Adds a field for a custom property, or sets its value when there is one.</summary>
        public void SetCustomPropertyControlsInRightPanel(string PropertyName, string Value)
        {
            TextBox txt = CustomField(PropertyName);
            if (txt == null)
            {
                txt = new TextBox();
                txt.Tag = PropertyName;
                txt.Dock = DockStyle.Fill;
                txt.ReadOnly = !bEditing;
                txt.TextChanged += (s, e) => { if (!Loading && !bSettingCustom) setCustomChanged.Add((TextBox)s); };
                txt.Leave += (s, e) => CustomField_Leave((TextBox)s);
                lstCustom.Add(txt);
                LayoutCustomFields();
            }
            SetValuesInCustomPropControl(PropertyName, Value);
        }

        /// <summary>Sets the value shown for a custom property.</summary>
        public void SetValuesInCustomPropControl(string PropertyName, string Value)
        {
            TextBox txt = CustomField(PropertyName);
            if (txt == null)
                return;
            bSettingCustom = true;
            txt.Text = Value ?? "";
            bSettingCustom = false;
        }

        public void DeleteCustomPropertyControlFromRightPanel(string PropertyName)
        {
            TextBox txt = CustomField(PropertyName);
            if (txt == null)
                return;
            lstCustom.Remove(txt);
            setCustomChanged.Remove(txt);
            txt.Dispose();
            LayoutCustomFields();
        }

        /// <summary>Moves the splitter so that the upper part holds the fields and the rest is left to the custom properties.</summary>
        public void ResetVerticalSplitContainerHeight()
        {
            int wanted = tblFields.PreferredSize.Height;
            int most = splitFields.Height - splitFields.SplitterWidth - splitFields.Panel2MinSize;
            if (most >= splitFields.Panel1MinSize)
                splitFields.SplitterDistance = Math.Max(splitFields.Panel1MinSize, Math.Min(wanted, most));
        }

        private TextBox CustomField(string PropertyName)
        {
            foreach (TextBox txt in lstCustom)
            {
                if ((string)txt.Tag == PropertyName)
                    return txt;
            }
            return null;
        }

        private void LayoutCustomFields()
        {
            tblCustom.SuspendLayout();
            foreach (Control ctl in new ArrayList(tblCustom.Controls))
            {
                tblCustom.Controls.Remove(ctl);
                if (ctl is Label)
                    ctl.Dispose();
            }
            tblCustom.RowStyles.Clear();
            tblCustom.RowCount = lstCustom.Count;
            for (int row = 0; row < lstCustom.Count; row++)
            {
                Label lbl = new Label();
                lbl.Text = (string)lstCustom[row].Tag;
                lbl.AutoSize = true;
                lbl.Anchor = AnchorStyles.Left;
                tblCustom.RowStyles.Add(new RowStyle(SizeType.AutoSize));
                tblCustom.Controls.Add(lbl, 0, row);
                tblCustom.Controls.Add(lstCustom[row], 1, row);
            }
            tblCustom.ResumeLayout();
        }

        /// <summary>
        /// A changed custom value of a library component (one that was shown, not a new one) is handed
        /// to the owner with the number the library keeps the property under.
        /// </summary>
        private void CustomField_Leave(TextBox Field)
        {
            if (!setCustomChanged.Remove(Field) || bCleared || objComponent == null || string.IsNullOrEmpty(objComponent.ID))
                return;
            string name = (string)Field.Tag;
            foreach (KeyValuePair<int, string> prop in belbeLor.clsLibrary.Instance().GetAllCustomProperties())
            {
                if (prop.Value == name)
                {
                    SetNewCustomPropertValueInDatabase?.Invoke(Field.Text, prop.Key, name);
                    return;
                }
            }
        }

        protected override void OnFieldChanged()
        {
            FieldChanged?.Invoke();
        }

        /// <summary>Checks the fields before they are saved: a name, and a height that is a number of at least 0.</summary>
        public bool ValidateComponentDetails()
        {
            if (txtName.Text.Trim() == "")
            {
                MessageBox.Show("Enter a name for the component.", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                txtName.Focus();
                return false;
            }
            if (ReadNum(txtHeight, -1) < 0)
            {
                MessageBox.Show("The height must be a number of at least 0.", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                txtHeight.Focus();
                return false;
            }
            return true;
        }

        /// <summary>Writes the fields into the component held.</summary>
        public void UpdateComponentObject()
        {
            if (objComponent == null)
                objComponent = new clsComponent();
            clsComponent c = objComponent;
            c.Name = txtName.Text;
            c.PartNumber = txtPartNumber.Text;
            c.DeviceClass = txtDeviceClass.Text;
            c.RefDesPrefix = txtRefDesPrefix.Text;
            c.Height = ReadNum(txtHeight, c.Height);
            c.CADPath = txtCADPath.Text;
            c.CADConfig = txtConfig.Text;
            if (cboOrientation.SelectedIndex >= 0)
                c.Orientation = (clsComponent.enmOrientation)cboOrientation.SelectedIndex;
            c.Shape.Xpos = ReadNum(txtX, c.Shape.Xpos);
            c.Shape.Ypos = ReadNum(txtY, c.Shape.Ypos);
            c.Shape.Zpos = ReadNum(txtZ, c.Shape.Zpos);
            c.Shape.Rotation = ReadNum(txtAngle, c.Shape.Rotation);
            if (strDocID != null)
                c.swDocID = strDocID;
            ClearDirty();
        }

        /// <summary>Writes the fields into the component of the board shown and raises Recalculated.</summary>
        public void UpdateObjECAD()
        {
            if (objComponent == null)
                return;
            UpdateComponentObject();
            RaiseRecalculated();
        }

        /// <summary>Writes the user's edits, if any, into the component shown.</summary>
        public void SaveComponent()
        {
            if (IsDirty)
                UpdateObjECAD();
        }

        private void OK()
        {
            if (!ValidateComponentDetails())
                return;
            UpdateObjECAD();
            OKButton?.Invoke();
        }

        private void Cancel()
        {
            if (objComponent != null && !bCleared)
                Fill();
            else
                ClearControl();
            CancelButton?.Invoke();
        }

        private void BrowseCADFile()
        {
            using (OpenFileDialog dlg = new OpenFileDialog())
            {
                string folder = txtCADPath.Text == "" ? "" : Path.GetDirectoryName(txtCADPath.Text);
                if (folder == "")
                {
                    string ecadFile = "";
                    GetECADFilePath?.Invoke(ref ecadFile);
                    if (!string.IsNullOrEmpty(ecadFile))
                        folder = Path.GetDirectoryName(ecadFile);
                }
                if (Directory.Exists(folder))
                    dlg.InitialDirectory = folder;
                dlg.Filter = "CAD models (*.sldprt;*.sldasm)|*.sldprt;*.sldasm|All files (*.*)|*.*";
                if (dlg.ShowDialog(this) != DialogResult.OK)
                    return;
                txtCADPath.Text = dlg.FileName;
            }
            ReadSW3DExperienceState?.Invoke();
            ReadSW3DXConnectorTableName?.Invoke();
            if (clsOptions.Instance.Is3DEXPConnector)
            {
                string docName = "", docID = "";
                GetComponentFileNameAndDocID?.Invoke(txtCADPath.Text, ref docName, ref docID);
                if (!string.IsNullOrEmpty(docID))
                    strDocID = docID;
            }
        }

        private void FindOnPlatform()
        {
            string partNumber = txtPartNumber.Text;
            string cachePath = "", plmID = "";
            GetElectronicPhysicalComponent?.Invoke(ref partNumber, ref cachePath, ref plmID);
            if (string.IsNullOrEmpty(cachePath))
                return;
            txtCADPath.Text = cachePath;
            strDocID = plmID;
        }
    }
}
