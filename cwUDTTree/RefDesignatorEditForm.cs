/*
 * Dialog that lists components and lets the user type new reference designators. The constructor
 * fills the grid from the caller's list and keeps that same list object. On Update, edited values
 * are written back into each item's newRefDes, so the caller sees changes through its own list.
 * Texts are translated after InitializeComponent, which must run first so that the controls exist.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Resources;
using System.Windows.Forms;
using cwLanguage;

namespace cwUDTTree
{
    public class RefDesignatorEditForm : Form
    {
        private IContainer components;

        private DataGridView dataGridView;

        private Button Update_Button;

        private Button Cancel_Button;

        private List<RefDesInformation> objRefDesLocalList;

        private DataGridViewTextBoxColumn SerialNumber;

        private DataGridViewTextBoxColumn Component_Name;

        private DataGridViewTextBoxColumn Curr_Ref_Des;

        private DataGridViewTextBoxColumn New_Ref_designator;

        public RefDesignatorEditForm(ref List<RefDesInformation> objRefDesInfoList)
        {
            InitializeComponent();
            InsertDataFromObjeRevision(ref objRefDesInfoList);
            TranslateForm();
        }

        private void RefDesignatorEditForm_Load(object sender, EventArgs e)
        {
            // The icon is taken from ctlUDTTree's resources and applied only if that resource is a
            // Bitmap.
            if (new ResourceManager(typeof(ctlUDTTree)).GetObject("I_CWCptInstance_20") is Bitmap source)
            {
                Icon icon = Icon.FromHandle(source.GetHicon());
                this.Icon = icon;
            }
        }

        private void TranslateForm()
        {
            // Overwrites the designer's English texts with language strings looked up by number;
            // the serial-number header stays blank.
            this.Text = clsLanguage.langStr(2323);
            Component_Name.HeaderText = clsLanguage.langStr(2324);
            Curr_Ref_Des.HeaderText = clsLanguage.langStr(2325);
            New_Ref_designator.HeaderText = clsLanguage.langStr(2326);
            Update_Button.Text = clsLanguage.langStr(927);
            Cancel_Button.Text = clsLanguage.langStr(1916);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        /// <summary>
        /// Column order in AddRange fixes the grid indices 0 to 3 that Update_Button_Click reads by
        /// number.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(RefDesignatorEditForm));
            dataGridView = new DataGridView();
            Update_Button = new Button();
            Cancel_Button = new Button();
            SerialNumber = new DataGridViewTextBoxColumn();
            Component_Name = new DataGridViewTextBoxColumn();
            Curr_Ref_Des = new DataGridViewTextBoxColumn();
            New_Ref_designator = new DataGridViewTextBoxColumn();
            ((ISupportInitialize)dataGridView).BeginInit();
            SuspendLayout();
            dataGridView.AllowUserToAddRows = false;
            dataGridView.AllowUserToDeleteRows = false;
            dataGridView.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            dataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            dataGridView.BackgroundColor = SystemColors.ButtonHighlight;
            dataGridView.ColumnHeadersHeight = 42;
            dataGridView.Columns.AddRange(SerialNumber, Component_Name, Curr_Ref_Des, New_Ref_designator);
            dataGridView.Location = new Point(2, 1);
            dataGridView.Name = "dataGridView";
            dataGridView.RowHeadersVisible = false;
            dataGridView.RowTemplate.Resizable = DataGridViewTriState.True;
            dataGridView.Size = new Size(585, 471);
            dataGridView.TabIndex = 0;
            Update_Button.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            Update_Button.AutoSize = true;
            Update_Button.ImageAlign = ContentAlignment.TopCenter;
            Update_Button.Location = new Point(379, 482);
            Update_Button.Name = "Update_Button";
            Update_Button.Size = new Size(91, 23);
            Update_Button.TabIndex = 1;
            Update_Button.Text = "Update";
            Update_Button.UseVisualStyleBackColor = true;
            Update_Button.Click += Update_Button_Click;
            Cancel_Button.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            Cancel_Button.AutoSize = true;
            Cancel_Button.ImageAlign = ContentAlignment.BottomCenter;
            Cancel_Button.Location = new Point(494, 482);
            Cancel_Button.Name = "Cancel_Button";
            Cancel_Button.Size = new Size(91, 23);
            Cancel_Button.TabIndex = 2;
            Cancel_Button.Text = "Cancel";
            Cancel_Button.UseVisualStyleBackColor = true;
            Cancel_Button.Click += CancelButton_Click;
            SerialNumber.AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
            SerialNumber.HeaderText = "";
            SerialNumber.Name = "SerialNumber";
            SerialNumber.ReadOnly = true;
            SerialNumber.Width = 57;
            Component_Name.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            Component_Name.FillWeight = 200f;
            Component_Name.HeaderText = "Component Name";
            Component_Name.Name = "Component_Name";
            Component_Name.ReadOnly = true;
            Curr_Ref_Des.AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
            Curr_Ref_Des.FillWeight = 156.5217f;
            Curr_Ref_Des.HeaderText = "Current Reference Designator";
            Curr_Ref_Des.Name = "Curr_Ref_Des";
            Curr_Ref_Des.ReadOnly = true;
            Curr_Ref_Des.Width = 178;
            New_Ref_designator.AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
            New_Ref_designator.FillWeight = 43.47826f;
            New_Ref_designator.HeaderText = "New Reference Designator";
            New_Ref_designator.Name = "New_Ref_designator";
            New_Ref_designator.Width = 178;
            base.AutoScaleDimensions = new SizeF(6f, 13f);
            base.AutoScaleMode = AutoScaleMode.Font;
            AutoSize = false;
            ClientSize = new Size(587, 517);
            Controls.Add(Update_Button);
            Controls.Add(Cancel_Button);
            Controls.Add(dataGridView);
            base.Name = "RefDesignatorEditForm";
            Text = "Edit Reference Designators";
            Load += RefDesignatorEditForm_Load;
            ((ISupportInitialize)dataGridView).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }

        /// <summary>
        /// Sizes the form to the sum of column widths plus a 50-pixel margin, e.g.
        /// 57+200+178+178+50 = 663, giving client 663x466 and grid 663x421.
        /// </summary>
        private void AdjustColoumnWidth()
        {
            int num = 0;
            for (int i = 0; i < dataGridView.ColumnCount; i++)
            {
                num += dataGridView.Columns[i].Width;
            }

            num += 50;
            ClientSize = new Size(num, 466);
            dataGridView.Size = new Size(num, 421);
        }

        private void InsertDataFromObjeRevision(ref List<RefDesInformation> objRefDesInfoList)
        {
            objRefDesLocalList = objRefDesInfoList;
            for (int i = 0; i < objRefDesInfoList.Count; i++)
            {
                // Row i gets a 1-based serial number, the name and the old designator; the
                // new-designator cell starts empty.
                dataGridView.Rows.Insert(i, (i + 1), objRefDesInfoList[i].componentName, objRefDesInfoList[i].oldRefDes);
            }
        }

        private void CancelButton_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void Update_Button_Click(object sender, EventArgs e)
        {
            for (int i = 0; i < objRefDesLocalList.Count; i++)
            {
                // A new-designator cell the user never edited has a null value, so that row is
                // skipped.
                if (dataGridView[1, i].Value != null && dataGridView[2, i].Value != null && dataGridView[3, i].Value != null)
                {
                    string text = dataGridView[2, i].Value.ToString();
                    string text2 = dataGridView[3, i].Value.ToString();
                    // Input is uppercased, so "r5" is stored as "R5"; an empty value or one
                    // matching the current designator leaves newRefDes untouched.
                    text2 = text2.ToUpper();
                    if (!string.IsNullOrEmpty(text2) && text != text2)
                    {
                        objRefDesLocalList[i].newRefDes = text2;
                    }
                }

                // Setting DialogResult on a form shown with ShowDialog closes it with OK after the
                // handler returns.
                base.DialogResult = DialogResult.OK;
            }
        }
    }
}
