namespace cwCustomControls
{
    partial class ctlCWCrumbBar
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.crumbBar1 = new DevComponents.DotNetBar.CrumbBar();
            this.txtPath = new System.Windows.Forms.TextBox();
            this.SuspendLayout();
            // 
            // crumbBar1
            // 
            this.crumbBar1.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.crumbBar1.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            // 
            // 
            // 
            this.crumbBar1.BackgroundStyle.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(248)))), ((int)(((byte)(250)))), ((int)(((byte)(253)))));
            this.crumbBar1.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.crumbBar1.BackgroundStyle.BorderBottomWidth = 1;
            this.crumbBar1.BackgroundStyle.BorderColor = System.Drawing.Color.FromArgb(((int)(((byte)(83)))), ((int)(((byte)(89)))), ((int)(((byte)(94)))));
            this.crumbBar1.BackgroundStyle.BorderColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(169)))), ((int)(((byte)(180)))), ((int)(((byte)(191)))));
            this.crumbBar1.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.crumbBar1.BackgroundStyle.BorderLeftWidth = 1;
            this.crumbBar1.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.crumbBar1.BackgroundStyle.BorderRightWidth = 1;
            this.crumbBar1.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.crumbBar1.BackgroundStyle.BorderTopWidth = 1;
            this.crumbBar1.BackgroundStyle.Class = "";
            this.crumbBar1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.crumbBar1.ContainerControlProcessDialogKey = true;
            this.crumbBar1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.crumbBar1.LicenseKey = "YOUR-DOTNETBAR-LICENSE-KEY";
            this.crumbBar1.Location = new System.Drawing.Point(0, 0);
            this.crumbBar1.Name = "crumbBar1";
            this.crumbBar1.Size = new System.Drawing.Size(259, 26);
            this.crumbBar1.TabIndex = 0;
            this.crumbBar1.SelectedItemChanged += new DevComponents.DotNetBar.CrumBarSelectionEventHandler(this.crumbBar1_SelectedItemChanged);
            this.crumbBar1.PopupOpen += new System.EventHandler(this.crumbBar1_PopupOpen);
            this.crumbBar1.Click += new System.EventHandler(this.crumbBar1_Click);
            this.crumbBar1.DoubleClick += new System.EventHandler(this.crumbBar1_DoubleClick);
            this.crumbBar1.Leave += new System.EventHandler(this.crumbBar1_Leave);
            // 
            // txtPath
            // 
            this.txtPath.Location = new System.Drawing.Point(2, 1);
            this.txtPath.Margin = new System.Windows.Forms.Padding(0);
            this.txtPath.Multiline = true;
            this.txtPath.Name = "txtPath";
            this.txtPath.Size = new System.Drawing.Size(247, 25);
            this.txtPath.TabIndex = 1;
            this.txtPath.Visible = false;
            this.txtPath.DoubleClick += new System.EventHandler(this.txtPath_DoubleClick);
            this.txtPath.Leave += new System.EventHandler(this.txtPath_Leave);
            this.txtPath.PreviewKeyDown += new System.Windows.Forms.PreviewKeyDownEventHandler(this.txtPath_PreviewKeyDown);
            // 
            // ctlCWCrumbBar
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.Controls.Add(this.txtPath);
            this.Controls.Add(this.crumbBar1);
            this.Name = "ctlCWCrumbBar";
            this.Size = new System.Drawing.Size(259, 26);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private DevComponents.DotNetBar.CrumbBar crumbBar1;
        private System.Windows.Forms.TextBox txtPath;
    }
}
