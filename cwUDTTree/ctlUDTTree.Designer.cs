using System;
using System.Collections.Generic;
using System.Windows.Forms;
using cwDPIHelper;
using System.Runtime.InteropServices;

namespace cwUDTTree
{
    public partial class ctlUDTTree : UserControl
    {
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ctlUDTTree));
            this.tvECAD = new System.Windows.Forms.TreeView();
            this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip();
            this.mnuFilterOut = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuFilterIn = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuAssociate = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuDisassociate = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator5 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuZoomSelection = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuZoomFit = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuEditRefDesignator = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem1 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuSort = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuSortAsc = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuSortDsc = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuFind = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuProperties = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuBuildinCAD = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuAcceptChange = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuRejectChange = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuUndoChange = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuShowReport = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuAnimate = new System.Windows.Forms.ToolStripMenuItem();
            this.ilTreeview = new System.Windows.Forms.ImageList();
            this.picWait = new System.Windows.Forms.PictureBox();
            this.toolStripSeparator6 = new System.Windows.Forms.ToolStripSeparator();
            this.tvTextSearch = new System.Windows.Forms.TextBox();
            this.tvECADFiltered = new System.Windows.Forms.TreeView();
            this.btnClearSearchBox = new System.Windows.Forms.Button();
            this.pictureSearchInTree = new System.Windows.Forms.PictureBox();
            this.contextMenuStrip2 = new System.Windows.Forms.ContextMenuStrip();
            this.mnuUndo = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator7 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuCut = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuCopy = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuPaste = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuDelete = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator8 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuSelectAll = new System.Windows.Forms.ToolStripMenuItem();
            this.contextMenuStrip1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picWait)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureSearchInTree)).BeginInit();
            this.contextMenuStrip2.SuspendLayout();
            this.SuspendLayout();
            // 
            // tvECAD
            // 
            this.tvECAD.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.tvECAD.BackColor = System.Drawing.Color.White;
            this.tvECAD.ContextMenuStrip = this.contextMenuStrip1;
            this.tvECAD.ImageIndex = 0;
            this.tvECAD.ImageList = this.ilTreeview;
            this.tvECAD.LabelEdit = true;
            this.tvECAD.Location = new System.Drawing.Point(0, 30);
            this.tvECAD.Margin = new System.Windows.Forms.Padding(0);
            this.tvECAD.Name = "tvECAD";
            this.tvECAD.SelectedImageIndex = 0;
            this.tvECAD.ShowNodeToolTips = true;
            this.tvECAD.Size = new System.Drawing.Size(215, 278);
            this.tvECAD.TabIndex = 0;
            this.tvECAD.ShowLines = false;
            this.tvECAD.ShowRootLines = false;
            this.tvECAD.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.tvECAD_AfterSelect);
            // 
            // contextMenuStrip1
            // 
            this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuFilterOut,
            this.mnuFilterIn,
            this.toolStripSeparator1,
            this.mnuAssociate,
            this.mnuDisassociate,
            this.toolStripSeparator5,
            this.mnuZoomSelection,
            this.mnuZoomFit,
            this.ToolStripMenuItem1,
            this.mnuEditRefDesignator,
            this.mnuSort,
            this.mnuFind,
            this.mnuProperties,
            this.toolStripSeparator2,
            this.mnuBuildinCAD,
            this.toolStripSeparator3,
            this.mnuAcceptChange,
            this.mnuRejectChange,
            this.mnuUndoChange,
            this.toolStripSeparator6,
            this.mnuShowReport,
            this.toolStripSeparator4,
            this.mnuAnimate});
            this.contextMenuStrip1.Name = "contextMenuStrip1";
            this.contextMenuStrip1.Size = new System.Drawing.Size(185, 398);
            this.contextMenuStrip1.Opening += new System.ComponentModel.CancelEventHandler(this.contextMenuStrip1_Opening);
            // 
            // mnuFilterOut
            // 
            this.mnuFilterOut.Name = "mnuFilterOut";
            this.mnuFilterOut.Size = new System.Drawing.Size(184, 22);
            this.mnuFilterOut.Text = "Filter Out";
            this.mnuFilterOut.Click += new System.EventHandler(this.mnuFilterOut_Click);
            // 
            // mnuFilterIn
            // 
            this.mnuFilterIn.Name = "mnuFilterIn";
            this.mnuFilterIn.Size = new System.Drawing.Size(184, 22);
            this.mnuFilterIn.Text = "Filter In";
            this.mnuFilterIn.Click += new System.EventHandler(this.mnuFilterIn_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(181, 6);
            // 
            // mnuAssociate
            // 
            this.mnuAssociate.Name = "mnuAssociate";
            this.mnuAssociate.Size = new System.Drawing.Size(184, 22);
            this.mnuAssociate.Text = "Associate Model...";
            this.mnuAssociate.Click += new System.EventHandler(this.mnuAssociate_Click);
            // 
            // mnuDisassociate
            // 
            this.mnuDisassociate.Name = "mnuDisassociate";
            this.mnuDisassociate.Size = new System.Drawing.Size(184, 22);
            this.mnuDisassociate.Text = "Disassociate Model...";
            this.mnuDisassociate.Click += new System.EventHandler(this.mnuDisassociate_Click);
            // 
            // toolStripSeparator5
            // 
            this.toolStripSeparator5.Name = "toolStripSeparator5";
            this.toolStripSeparator5.Size = new System.Drawing.Size(181, 6);
            // 
            // mnuZoomSelection
            // 
            this.mnuZoomSelection.Name = "mnuZoomSelection";
            this.mnuZoomSelection.Size = new System.Drawing.Size(184, 22);
            this.mnuZoomSelection.Text = "Zoom to Selection";
            this.mnuZoomSelection.Click += new System.EventHandler(this.mnuZoomSelection_Click);
            // 
            // mnuZoomFit
            // 
            this.mnuZoomFit.Name = "mnuZoomFit";
            this.mnuZoomFit.Size = new System.Drawing.Size(184, 22);
            this.mnuZoomFit.Text = "Zoom to Fit";
            this.mnuZoomFit.Click += new System.EventHandler(this.mnuZoomFit_Click);
            // 
            // ToolStripMenuItem1
            // 
            this.ToolStripMenuItem1.Name = "ToolStripMenuItem1";
            this.ToolStripMenuItem1.Size = new System.Drawing.Size(181, 6);
            // 
            // mnuEditRefDesignator
            // 
            this.mnuEditRefDesignator.Name = "mnuEditRefDesignator";
            this.mnuEditRefDesignator.Size = new System.Drawing.Size(184, 22);
            this.mnuEditRefDesignator.Text = "Edit Reference Designators...";
            this.mnuEditRefDesignator.Enabled = false;
            this.mnuEditRefDesignator.Click += new System.EventHandler(this.mnuEditRedDesignator_Click);
            // 
            // mnuSort
            // 
            this.mnuSort.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuSortAsc,
            this.mnuSortDsc});
            this.mnuSort.Name = "mnuSort";
            this.mnuSort.Size = new System.Drawing.Size(184, 22);
            this.mnuSort.Text = "Sort";
            // 
            // mnuSortAsc
            // 
            this.mnuSortAsc.Name = "mnuSortAsc";
            this.mnuSortAsc.Size = new System.Drawing.Size(136, 22);
            this.mnuSortAsc.Text = "Ascending";
            this.mnuSortAsc.Click += new System.EventHandler(this.mnuSortAsc_Click);
            // 
            // mnuSortDsc
            // 
            this.mnuSortDsc.Name = "mnuSortDsc";
            this.mnuSortDsc.Size = new System.Drawing.Size(136, 22);
            this.mnuSortDsc.Text = "Descending";
            this.mnuSortDsc.Click += new System.EventHandler(this.mnuSortDsc_Click);
            // 
            // mnuFind
            // 
            this.mnuFind.Name = "mnuFind";
            this.mnuFind.Size = new System.Drawing.Size(184, 22);
            this.mnuFind.Text = "&Go To...";
            this.mnuFind.Click += new System.EventHandler(this.mnuFind_Click);
            // 
            // mnuProperties
            // 
            this.mnuProperties.Name = "mnuProperties";
            this.mnuProperties.Size = new System.Drawing.Size(184, 22);
            this.mnuProperties.Text = "Properties...";
            this.mnuProperties.Click += new System.EventHandler(this.mnuProperties_Click);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            this.toolStripSeparator2.Size = new System.Drawing.Size(181, 6);
            // 
            // mnuBuildinCAD
            // 
            this.mnuBuildinCAD.Name = "mnuBuildinCAD";
            this.mnuBuildinCAD.Size = new System.Drawing.Size(184, 22);
            this.mnuBuildinCAD.Text = "Build Model...";
            this.mnuBuildinCAD.Click += new System.EventHandler(this.mnuBuildinCAD_Click);
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            this.toolStripSeparator3.Size = new System.Drawing.Size(181, 6);
            // 
            // mnuAcceptChange
            // 
            this.mnuAcceptChange.Enabled = false;
            this.mnuAcceptChange.Name = "mnuAcceptChange";
            this.mnuAcceptChange.Size = new System.Drawing.Size(184, 22);
            this.mnuAcceptChange.Text = "Accept Change";
            this.mnuAcceptChange.Visible = false;
            this.mnuAcceptChange.Click += new System.EventHandler(this.mnuAcceptChange_Click);
            // 
            // mnuRejectChange
            // 
            this.mnuRejectChange.Enabled = false;
            this.mnuRejectChange.Name = "mnuRejectChange";
            this.mnuRejectChange.Size = new System.Drawing.Size(184, 22);
            this.mnuRejectChange.Text = "Reject Change";
            this.mnuRejectChange.Visible = false;
            this.mnuRejectChange.Click += new System.EventHandler(this.mnuRejectChange_Click);
            // 
            // mnuUndoChange
            // 
            this.mnuUndoChange.Enabled = false;
            this.mnuUndoChange.Name = "mnuUndoChange";
            this.mnuUndoChange.Size = new System.Drawing.Size(184, 22);
            this.mnuUndoChange.Text = "Undo Change";
            this.mnuUndoChange.Click += new System.EventHandler(this.mnuUndoChange_Click);
            // 
            // mnuShowReport
            // 
            this.mnuShowReport.Name = "mnuShowReport";
            this.mnuShowReport.Size = new System.Drawing.Size(184, 22);
            this.mnuShowReport.Text = "Show Report...";
            this.mnuShowReport.Click += new System.EventHandler(this.mnuShowReport_Click);
            // 
            // toolStripSeparator4
            // 
            this.toolStripSeparator4.Name = "toolStripSeparator4";
            this.toolStripSeparator4.Size = new System.Drawing.Size(181, 6);
            // 
            // mnuAnimate
            // 
            this.mnuAnimate.Name = "mnuAnimate";
            this.mnuAnimate.Size = new System.Drawing.Size(184, 22);
            this.mnuAnimate.Text = "Animate Change";
            this.mnuAnimate.Click += new System.EventHandler(this.mnuAnimate_Click);
            // 
            // ilTreeview
            // 
            this.ilTreeview.TransparentColor = System.Drawing.Color.Transparent;
            this.ilTreeview.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
            
            {
                clsCWDPIHelper objDpiHelper = clsCWDPIHelper.Instance();
                int iImageSize = objDpiHelper.GetImageSize();
                this.ilTreeview.ImageSize = new System.Drawing.Size(iImageSize, iImageSize);

                var objResourceManager = resources;

                this.ilTreeview.Images.Clear();
                this.ilTreeview.Images.Add("0", objDpiHelper.GetImageResource(ref objResourceManager, "I_Assembly"));
                this.ilTreeview.Images.Add("1", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWChip"));
                this.ilTreeview.Images.Add("2", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWComponentNew"));
                this.ilTreeview.Images.Add("3", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWCptInstance"));
                this.ilTreeview.Images.Add("4", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWCptInstanceFiltered"));
                this.ilTreeview.Images.Add("5", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWComponentWarning"));
                this.ilTreeview.Images.Add("6", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWPCBNew"));
                this.ilTreeview.Images.Add("7", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWPCBWarning"));
                this.ilTreeview.Images.Add("8", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWPCB"));
                this.ilTreeview.Images.Add("9", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWNonPlatedHoles"));
                this.ilTreeview.Images.Add("10", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWPlatedHoles"));
                this.ilTreeview.Images.Add("11", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWNonPlatedHole"));
                this.ilTreeview.Images.Add("12", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWPlatedHole"));
                this.ilTreeview.Images.Add("13", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWNonPlatedHolesFiltered"));
                this.ilTreeview.Images.Add("14", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWPlatedHoleFiltered"));
                this.ilTreeview.Images.Add("15", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWNonPlatedHolesFiltered"));
                this.ilTreeview.Images.Add("16", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWPlatedHoleFiltered"));
                this.ilTreeview.Images.Add("17", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWKeepout"));
                this.ilTreeview.Images.Add("18", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWKeepoutFiltered"));
                this.ilTreeview.Images.Add("19", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWOutline"));
                this.ilTreeview.Images.Add("20", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWOutlineFiltered"));
                this.ilTreeview.Images.Add("21", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWTraces"));
                this.ilTreeview.Images.Add("22", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWTrace"));
                this.ilTreeview.Images.Add("23", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWPads"));
                this.ilTreeview.Images.Add("24", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWPad"));
                this.ilTreeview.Images.Add("25", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWFilledAreas"));
                this.ilTreeview.Images.Add("26", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWFilledArea"));
                this.ilTreeview.Images.Add("27", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWChipFiltered"));
                this.ilTreeview.Images.Add("28", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWKeepoutFiltered"));
                this.ilTreeview.Images.Add("29", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWTracesFiltered"));
                this.ilTreeview.Images.Add("30", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWTraceFiltered"));
                this.ilTreeview.Images.Add("31", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWPadsFiltered"));
                this.ilTreeview.Images.Add("32", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWPadFiltered"));
                this.ilTreeview.Images.Add("33", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWFilledAreasFiltered"));
                this.ilTreeview.Images.Add("34", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWFilledAreaFiltered"));
                this.ilTreeview.Images.Add("35", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWText"));
                this.ilTreeview.Images.Add("36", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWTextFiltered"));
                this.ilTreeview.Images.Add("37", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWChipPDM2"));
                this.ilTreeview.Images.Add("38", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWComponentRemove"));
                this.ilTreeview.Images.Add("39", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWComponentMoved"));
                this.ilTreeview.Images.Add("40", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWRevisionAccept"));
                this.ilTreeview.Images.Add("41", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWRevisionNew"));
                this.ilTreeview.Images.Add("42", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWRevisionReject"));
                this.ilTreeview.Images.Add("43", objDpiHelper.GetImageResource(ref objResourceManager, "Revisions"));
                this.ilTreeview.Images.Add("44", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWOutlineAdded"));
                this.ilTreeview.Images.Add("45", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWOutlineMoved"));
                this.ilTreeview.Images.Add("46", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWOutlineRemoved"));
                this.ilTreeview.Images.Add("47", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWNonPlatedHoleAdded"));
                this.ilTreeview.Images.Add("48", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWNonPlatedHoleMoved"));
                this.ilTreeview.Images.Add("49", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWNonPlatedHoleRemoved"));
                this.ilTreeview.Images.Add("50", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWPlatedHoleAdded"));
                this.ilTreeview.Images.Add("51", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWPlatedHoleMoved"));
                this.ilTreeview.Images.Add("52", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWPlatedHoleRemoved"));
                this.ilTreeview.Images.Add("53", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWRevisionRebuild"));
                this.ilTreeview.Images.Add("54", objDpiHelper.GetImageResource(ref objResourceManager, "I_Assembly"));
                this.ilTreeview.Images.Add("55", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWComponentAccept"));
                this.ilTreeview.Images.Add("56", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWComponentReject"));
                this.ilTreeview.Images.Add("57", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWPlatedHoleReject"));
                this.ilTreeview.Images.Add("58", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWNonPlatedHoleReject"));
                this.ilTreeview.Images.Add("59", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWNonPlatedHoleAccept"));
                this.ilTreeview.Images.Add("60", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWPlatedHoleAccept"));
                this.ilTreeview.Images.Add("61", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWOutlineAccept"));
                this.ilTreeview.Images.Add("62", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWOutlineReject"));
                this.ilTreeview.Images.Add("63", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWKeepoutReject"));
                this.ilTreeview.Images.Add("64", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWKeepoutAccept"));
                this.ilTreeview.Images.Add("65", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWPlatedHoleAccept"));
                this.ilTreeview.Images.Add("66", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWPlatedHoleReject"));
                this.ilTreeview.Images.Add("67", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWNonPlatedHoleReject"));
                this.ilTreeview.Images.Add("68", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWNonPlatedHoleAccept"));
                this.ilTreeview.Images.Add("69", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWPCBAccept"));
                this.ilTreeview.Images.Add("70", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWPCBReject"));
                this.ilTreeview.Images.Add("71", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWLayers"));
                this.ilTreeview.Images.Add("72", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWLayer"));
                this.ilTreeview.Images.Add("73", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWVias"));
                this.ilTreeview.Images.Add("74", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWViasFiltered"));
                this.ilTreeview.Images.Add("75", objDpiHelper.GetImageResource(ref objResourceManager, "Mechanical_cpt"));
                this.ilTreeview.Images.Add("76", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWMechanicalCptFiltered"));
                this.ilTreeview.Images.Add("77", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWMechanicalCptFromPDM"));
                this.ilTreeview.Images.Add("78", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWMechanicalCptNew"));
                this.ilTreeview.Images.Add("79", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWMechanicalCptWarning"));
                this.ilTreeview.Images.Add("80", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWMechanicalCptInstanceFiltered"));
                this.ilTreeview.Images.Add("81", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWMechanicalCptInstance"));
                this.ilTreeview.Images.Add("82", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWLayerHidden"));
                this.ilTreeview.Images.Add("83", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWLayersHidden"));
                this.ilTreeview.Images.Add("84", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWConductiveLayer"));
                this.ilTreeview.Images.Add("85", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWComponentNewFiltered"));
                this.ilTreeview.Images.Add("86", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWMechanicalCptNew"));
                this.ilTreeview.Images.Add("87", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWTreeExpandedNormal"));
                this.ilTreeview.Images.Add("88", objDpiHelper.GetImageResource(ref objResourceManager, "I_CWTreeCollapsedNormal"));
            }
            // 
            // picWait
            // 
            this.picWait.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.picWait.BackColor = System.Drawing.Color.White;
            this.picWait.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
            {
                int iSize = clsCWDPIHelper.Instance().GetImageSize();
                if (iSize == 40)
                {
                    this.picWait.Image = ((System.Drawing.Image)(resources.GetObject("I_Wait_40")));
                }
                else if (iSize == 32)
                {
                    this.picWait.Image = ((System.Drawing.Image)(resources.GetObject("I_Wait_32")));
                }
                else
                {
                    this.picWait.Image = ((System.Drawing.Image)(resources.GetObject("I_Wait_20")));
                }
            }

            this.picWait.Location = new System.Drawing.Point(3, 44);
            this.picWait.Name = "picWait";
            this.picWait.Size = new System.Drawing.Size(209, 59);
            this.picWait.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage;
            this.picWait.TabIndex = 2;
            this.picWait.TabStop = false;
            // 
            // toolStripSeparator6
            // 
            this.toolStripSeparator6.Name = "toolStripSeparator6";
            this.toolStripSeparator6.Size = new System.Drawing.Size(181, 6);
            // 
            // tvTextSearch
            // 
            this.tvTextSearch.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.tvTextSearch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.tvTextSearch.ContextMenuStrip = this.contextMenuStrip2;
            this.tvTextSearch.Multiline = true;
            this.tvTextSearch.Location = new System.Drawing.Point(1, 2);
            this.tvTextSearch.Name = "tvTextSearch";
            this.tvTextSearch.Size = new System.Drawing.Size(214, 25);
            this.tvTextSearch.TabIndex = 3;
            this.tvTextSearch.TextChanged += new System.EventHandler(this.tvECAD_SearchTextChanged);
            this.tvTextSearch.KeyDown += new KeyEventHandler(this.tvECAD_KeyDown);
            // 
            // tvECADFiltered
            // 
            this.tvECADFiltered.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.tvECADFiltered.ContextMenuStrip = this.contextMenuStrip1;
            this.tvECADFiltered.ImageIndex = 0;
            this.tvECADFiltered.ImageList = this.ilTreeview;
            this.tvECADFiltered.Location = new System.Drawing.Point(1, 185);
            this.tvECADFiltered.Name = "tvECADFiltered";
            this.tvECADFiltered.SelectedImageIndex = 0;
            this.tvECADFiltered.Size = new System.Drawing.Size(121, 90);
            this.tvECADFiltered.TabIndex = 4;
            this.tvECADFiltered.ShowLines = false;
            this.tvECADFiltered.ShowRootLines = false;
            this.tvECADFiltered.BeforeSelect += new System.Windows.Forms.TreeViewCancelEventHandler(this.tvECADFiltered_BeforeSelect);
            this.tvECADFiltered.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.tvECADFiltered_AfterSelect);

            // 
            // btnClearSearchBox
            // 
            this.btnClearSearchBox.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.btnClearSearchBox.BackColor = System.Drawing.Color.White;
            {
                clsCWDPIHelper objDpiHelper = clsCWDPIHelper.Instance();
                var objResourceManager = resources;
                this.btnClearSearchBox.BackgroundImage = objDpiHelper.GetImageResource(ref objResourceManager, "I_Close");
            }
            this.btnClearSearchBox.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.btnClearSearchBox.FlatAppearance.BorderColor = System.Drawing.Color.White;
            this.btnClearSearchBox.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(224)))), ((int)(((byte)(224)))), ((int)(((byte)(224)))));
            this.btnClearSearchBox.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnClearSearchBox.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnClearSearchBox.Location = new System.Drawing.Point(191, 3);
            this.btnClearSearchBox.Name = "btnClearSearchBox";
            this.btnClearSearchBox.Size = new System.Drawing.Size(20, 20);
            this.btnClearSearchBox.TabIndex = 6;
            this.btnClearSearchBox.UseVisualStyleBackColor = false;
            this.btnClearSearchBox.Click += new System.EventHandler(this.btnClearSearchBox_Click);
            this.tvECADFiltered.MouseDown += new System.Windows.Forms.MouseEventHandler(this.tvECADFiltered_MouseDown);
            // 
            // pictureSearchInTree
            // 
            this.pictureSearchInTree.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.pictureSearchInTree.BackColor = System.Drawing.Color.White;
            {
                var objDpiHelper = clsCWDPIHelper.Instance();
                var objResourceManager = resources;
                this.pictureSearchInTree.BackgroundImage = objDpiHelper.GetImageResource(ref objResourceManager, "I_Find");
            }
            this.pictureSearchInTree.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.pictureSearchInTree.Location = new System.Drawing.Point(173, 3);
            this.pictureSearchInTree.Name = "pictureSearchInTree";
            this.pictureSearchInTree.Size = new System.Drawing.Size(20, 20);
            this.pictureSearchInTree.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage;
            this.pictureSearchInTree.TabIndex = 7;
            this.pictureSearchInTree.TabStop = false;

            // contextMenuStrip2
            // 
            this.contextMenuStrip2.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuUndo,
            this.toolStripSeparator7,
            this.mnuCut,
            this.mnuCopy,
            this.mnuPaste,
            this.mnuDelete,
            this.toolStripSeparator8,
            this.mnuSelectAll});
            this.contextMenuStrip2.Name = "contextMenuStrip2";
            this.contextMenuStrip2.Size = new System.Drawing.Size(153, 170);
            this.contextMenuStrip2.Opening += new System.ComponentModel.CancelEventHandler(this.contextMenuStrip2_Opening);
            // 
            // mnuUndo
            // 
            this.mnuUndo.Name = "mnuUndo";
            this.mnuUndo.Size = new System.Drawing.Size(152, 22);
            this.mnuUndo.Text = "Undo";
            this.mnuUndo.Click += new System.EventHandler(this.mnuUndo_Click);
            // 
            // toolStripSeparator7
            // 
            this.toolStripSeparator7.Name = "toolStripSeparator7";
            this.toolStripSeparator7.Size = new System.Drawing.Size(149, 6);
            // 
            // mnuCut
            // 
            this.mnuCut.Name = "mnuCut";
            this.mnuCut.Size = new System.Drawing.Size(152, 22);
            this.mnuCut.Text = "Cut";
            this.mnuCut.Click += new System.EventHandler(this.mnuCut_Click);
            // 
            // mnuCopy
            // 
            this.mnuCopy.Name = "mnuCopy";
            this.mnuCopy.Size = new System.Drawing.Size(152, 22);
            this.mnuCopy.Text = "Copy";
            this.mnuCopy.Click += new System.EventHandler(this.mnuCopy_Click);
            // 
            // mnuPaste
            // 
            this.mnuPaste.Name = "mnuPaste";
            this.mnuPaste.Size = new System.Drawing.Size(152, 22);
            this.mnuPaste.Text = "Paste";
            this.mnuPaste.Click += new System.EventHandler(this.mnuPaste_Click);
            // 
            // mnuDelete
            // 
            this.mnuDelete.Name = "mnuDelete";
            this.mnuDelete.Size = new System.Drawing.Size(152, 22);
            this.mnuDelete.Text = "Delete";
            this.mnuDelete.Click += new System.EventHandler(this.mnuDelete_Click);
            // 
            // toolStripSeparator8
            // 
            this.toolStripSeparator8.Name = "toolStripSeparator8";
            this.toolStripSeparator8.Size = new System.Drawing.Size(149, 6);
            // 
            // mnuSelectAll
            // 
            this.mnuSelectAll.Name = "mnuSelectAll";
            this.mnuSelectAll.Size = new System.Drawing.Size(152, 22);
            this.mnuSelectAll.Text = "Select All";
            this.mnuSelectAll.Click += new System.EventHandler(this.mnuSelectAll_Click);
            // 
            // ctlUDTTree
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(226)))), ((int)(((byte)(228)))), ((int)(((byte)(236)))));
            this.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
            this.Controls.Add(this.pictureSearchInTree);
            this.Controls.Add(this.btnClearSearchBox);
            this.Controls.Add(this.tvTextSearch);
            this.Controls.Add(this.tvECADFiltered);
            this.Controls.Add(this.picWait);
            this.Controls.Add(this.tvECAD);
            this.Name = "ctlUDTTree";
            this.Size = new System.Drawing.Size(215, 308);
            this.contextMenuStrip1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.picWait)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureSearchInTree)).EndInit();
            this.contextMenuStrip2.ResumeLayout(false);
            this.ResumeLayout(false);

        }

    }
}
