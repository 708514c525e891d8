/*
 * A Windows Forms user control that shows ECAD data from a clsECADRevisions as a tree, either as
 * one view or as one child per revision under a root, and keeps that tree in step with other
 * views. ShowData stores the revision set and display options, builds the tree through DrawTree
 * and applies the saved sort order. RefreshTree later updates the main tree, and also a second
 * filtered tree when that one is showing instead. Node tags hold comma-separated keys (revision,
 * node type, component, instance and optional extrusion layer), and the lookup methods parse them
 * to find nodes for selection and expand/collapse sync. Selection from the static
 * clsSelectionManager is mapped onto nodes by name and index, and the owner-draw handler draws
 * nodes kept in m_coll with the highlight text brush; two flags mute the control's own events
 * while it changes the tree for others.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using cwDPIHelper;
using cwOPTDEF;
using cwLanguage;
using cwUDTDEF;


namespace cwUDTTree
{
	[Guid(GUID)]
	public partial class ctlUDTTree : UserControl
	{
		#region Member Variables
		/// <summary>
		/// Constant used by the Guid attribute on the class, so the COM identity of the control is
		/// fixed by this string.
		/// </summary>
		public const string GUID = "5d68b2a1-1dce-40ce-bc87-3fb95bb094e1";
		public TreeNode topMostParentNode;
		clsECADRevisions objRevisions;
		frmFind findDlg;
		TreeNode Rootnode;
		/// <summary>
		/// True only while clsSelectionManager_InstanceSelected is applying selection pushed from
		/// the selection manager, and false again once it finishes.
		/// </summary>
		public bool SelectedFromPreview;
		/// <summary>
		/// Display mode passed to ShowData; mode 2 hides the filter-in and filter-out menu items
		/// and their separator.
		/// </summary>
		byte lDisplayMode;
		bool ShowComponents = true;
		bool ShowKeepouts = true;
		bool lShowninCW;
		/// <summary>
		/// When true, DrawTree shows revision nodes and forwarded context commands are limited to
		/// Properties.
		/// </summary>
		bool lShowRevisions;
		bool doubleSelect;
		bool suppressNodeSelected; // Prevent recursive NodeSelected firing during DeselectNode
		bool suppressExpandCollapseEvent; // Prevent recursive expand/collapse events during sync
		bool rightButtonClicked;
		/// <summary>
		/// Nodes currently shown as selected; tvECAD_DrawNode draws any node in this list with the
		/// highlight text brush, and FindNodeByTag replaces its contents with a single node.
		/// </summary>
		System.Collections.ArrayList m_coll = new System.Collections.ArrayList();
        private List<RefDesInformation> objRefDesInfoList = new List<RefDesInformation>(); // stores tags of parent nodes for reverting ref des
        public Dictionary<string, string> RefDesPairList = new Dictionary<string, string>();
		clsHolesList objTreeViewHolesList = new clsHolesList();
		TreeNode m_lastNode;
		TreeNode m_firstNode;
		Color backcolour;
		Color forecolour;
		Color highlightcolour;
		Color highlighttextcolour;
		/// <summary>
		/// Brushes are created once in the constructor from the colours read at that time and are
		/// reused by every DrawNode call.
		/// </summary>
		Brush brHighlightTextColour;
		Brush brForeColour;
		#endregion

		#region Controls
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.TreeView tvECAD;
		private System.Windows.Forms.ContextMenuStrip contextMenuStrip1;
		private System.Windows.Forms.ImageList ilTreeview;
		private System.Windows.Forms.ToolStripMenuItem mnuFilterOut;
		private System.Windows.Forms.ToolStripMenuItem mnuFilterIn;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
		private System.Windows.Forms.ToolStripMenuItem mnuZoomSelection;
		private System.Windows.Forms.ToolStripMenuItem mnuZoomFit;
		private System.Windows.Forms.ToolStripSeparator ToolStripMenuItem1;
		private System.Windows.Forms.ToolStripMenuItem mnuEditRefDesignator;
		private System.Windows.Forms.ToolStripMenuItem mnuSort;
		private System.Windows.Forms.ToolStripMenuItem mnuSortAsc;
		private System.Windows.Forms.ToolStripMenuItem mnuSortDsc;
		private System.Windows.Forms.ToolStripMenuItem mnuFind;
		private System.Windows.Forms.ToolStripMenuItem mnuProperties;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
		private System.Windows.Forms.ToolStripMenuItem mnuBuildinCAD;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
		private System.Windows.Forms.ToolStripMenuItem mnuAcceptChange;
		private System.Windows.Forms.ToolStripMenuItem mnuRejectChange;
		internal System.Windows.Forms.PictureBox picWait;
		private System.Windows.Forms.ToolStripMenuItem mnuUndoChange;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator4;
		private System.Windows.Forms.ToolStripMenuItem mnuAnimate;
		private System.Windows.Forms.ToolStripMenuItem mnuAssociate;
		private System.Windows.Forms.ToolStripMenuItem mnuDisassociate;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator5;
		private System.Windows.Forms.ToolStripMenuItem mnuShowReport;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator6;
		private System.Windows.Forms.TextBox tvTextSearch;
		private System.Windows.Forms.TreeView tvECADFiltered;
		private System.Windows.Forms.Button btnClearSearchBox;
		private System.Windows.Forms.PictureBox pictureSearchInTree;
		private System.Windows.Forms.ContextMenuStrip contextMenuStrip2;
		private System.Windows.Forms.ToolStripMenuItem mnuUndo;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator7;
		private System.Windows.Forms.ToolStripMenuItem mnuCut;
		private System.Windows.Forms.ToolStripMenuItem mnuCopy;
		private System.Windows.Forms.ToolStripMenuItem mnuPaste;
		private System.Windows.Forms.ToolStripMenuItem mnuDelete;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator8;
		private System.Windows.Forms.ToolStripMenuItem mnuSelectAll;
		#endregion

		public ctlUDTTree()
		{
			InitializeComponent();
            this.Font = new System.Drawing.Font("Segoe UI", 9);// fix for font not displaying right

			// The filtered tree starts hidden; GetECADTreeView, the sort methods and RefreshTree
			// choose between the two trees by which one is visible.
			tvECADFiltered.Hide();
			tvECADFiltered.BeforeSelect += new TreeViewCancelEventHandler(tvECADFiltered_BeforeSelect);
			tvECADFiltered.AfterSelect += new TreeViewEventHandler(tvECADFiltered_AfterSelect);
			// The search picture takes the clear button's exact bounds and is shown over it, while
			// the button goes to the back of the z-order.
			btnClearSearchBox.SendToBack();
			Rectangle rect = btnClearSearchBox.Bounds;
			pictureSearchInTree.SetBounds(rect.X, rect.Y, rect.Width, rect.Height);
			pictureSearchInTree.Show();
			contextMenuStrip1.Opening += new System.ComponentModel.CancelEventHandler(contextMenuStrip1_Opening);
			tvECAD.BeforeLabelEdit += new NodeLabelEditEventHandler(tvECAD_BeforeLabelEdit);
			tvECAD.AfterLabelEdit += new NodeLabelEditEventHandler(tvECAD_AfterLabelEdit);
			tvECAD.KeyUp += new KeyEventHandler(tvECAD_KeyUp);

			tvECAD.MouseDown += new MouseEventHandler(tvECAD_MouseDown);
			tvECAD.AfterSelect += new TreeViewEventHandler(tvECAD_AfterSelect);
			tvECAD.BeforeSelect += new TreeViewCancelEventHandler(tvECAD_BeforeSelect);
			// Both trees are owner-drawn by the same handler, so their icons, expand glyphs and
			// highlight text all come from tvECAD_DrawNode and tvECAD.ImageList rather than from
			// the default rendering.
			tvECAD.DrawMode = TreeViewDrawMode.OwnerDrawAll;
			tvECAD.DrawNode += new DrawTreeNodeEventHandler(tvECAD_DrawNode);
			tvECADFiltered.DrawMode = TreeViewDrawMode.OwnerDrawAll;
			tvECADFiltered.DrawNode += new DrawTreeNodeEventHandler(tvECAD_DrawNode);
			tvECAD.BeforeExpand += new TreeViewCancelEventHandler(tvECAD_BeforeExpand);
			tvECAD.BeforeCollapse += new TreeViewCancelEventHandler(tvECAD_BeforeCollapse);
			TranslateForm();
			// Colours are read after InitializeComponent and TranslateForm, so they reflect the
			// designer values; the two brushes below are built from them.
			backcolour = tvECAD.BackColor;
			forecolour = tvECAD.ForeColor;
			highlightcolour = System.Drawing.SystemColors.Highlight;
			highlighttextcolour = System.Drawing.SystemColors.HighlightText;
			brForeColour = new SolidBrush(forecolour);
			brHighlightTextColour = new SolidBrush(highlighttextcolour);
			// The selection manager events are static, so each control instance subscribes for
			// itself and filters incoming events by parent form.
			clsSelectionManager.InstanceSelected += clsSelectionManager_InstanceSelected;
			clsSelectionManager.SelectionContextClicked += clsSelectionManager_SelectionContextClicked;

		} //Constructor


		/// <summary>
		/// The finalizer removes the InstanceSelected subscription made in the constructor.
		/// </summary>
		~ctlUDTTree()
		{
			clsSelectionManager.InstanceSelected -= clsSelectionManager_InstanceSelected;

		}


		#region bubble click events to main form
		public event NodeChangedEventHandler NodeChanged;

		public event NodeSelectedEventHandler NodeSelected;

		public event NodeSelectionChangedEventHandler NodeSelectionChanged;

		public event PropertiesEventHandler Properties;

		public event ZoomSelectedEventHandler ZoomSelected;

		public event ZoomExtentsEventHandler ZoomExtents;

		public event BuildinCADEventHandler BuildinCAD;

		public event DataChangeEventHandler DataChange;

		public event DataMajorChangeEventHandler DataMajorChange;

		public event AnimateEventHandler Animate;

		public event ChangeAcceptedEventHandler ChangeAccepted;

		public event ChangeRejectedEventHandler ChangeRejected;

		public event ChangeUndoneEventHandler ChangeUndone;

		public event AssociateEventHandler Associate;

		public event DisassociateEventHandler Disassociate;

		public event ShowReportEventHandler ShowReport;

		public event UpdateRefDesEventHandler UpdateRefDes;
		#endregion

		// Designer Expand/Collapse sync events
		public event EventHandler<ExpandCollapseEventArgs> NodeExpandCollapseRequested;

		/// <summary>
		/// Reports an expand of a tagged node to listeners as its tag string with expand set to
		/// true; e.Cancel is left alone, so the expand still happens.
		/// </summary>
		void tvECAD_BeforeExpand(object sender, TreeViewCancelEventArgs e)
		{
			// Skip events triggered by sync
			if (suppressExpandCollapseEvent)
				return;

			// Untagged nodes raise nothing, because listeners identify nodes only by their tag.
			if (e.Node?.Tag != null)
			{
				// Fire Expand event for all nodes with tags
				NodeExpandCollapseRequested?.Invoke(this,
					new ExpandCollapseEventArgs(e.Node.Tag.ToString(), true));
			}
		}

		/// <summary>
		/// Mirror of tvECAD_BeforeExpand; it reports a collapse with expand set to false.
		/// </summary>
		void tvECAD_BeforeCollapse(object sender, TreeViewCancelEventArgs e)
		{
			// Skip events triggered by sync
			if (suppressExpandCollapseEvent)
				return;

			if (e.Node?.Tag != null)
			{
				// Fire Collapse event for all nodes with tags
				NodeExpandCollapseRequested?.Invoke(this,
					new ExpandCollapseEventArgs(e.Node.Tag.ToString(), false));
			}
		}

		/// <summary>
		/// Forwards context commands raised by a control on the same parent form to this control's
		/// menu handlers, so a command chosen elsewhere acts on this tree. The sender is cast to
		/// UserControl before the form comparison, so it must be one.
		/// </summary>
		void clsSelectionManager_SelectionContextClicked(object sender, clsSelectionManager.EventType eventType)
		{
			if (((UserControl)sender).ParentForm == this.ParentForm && !lShowRevisions)
			{
				if (eventType == clsSelectionManager.EventType.FILTERIN)
				{
					mnuFilterIn_Click(sender, new EventArgs());
				}
				else if (eventType == clsSelectionManager.EventType.FILTEROUT)
				{
					mnuFilterOut_Click(sender, new EventArgs());
				}
				else if (eventType == clsSelectionManager.EventType.PROPERTIES)
				{
					mnuProperties_Click(sender, new EventArgs());
				}
				else if (eventType == clsSelectionManager.EventType.ZOOM)
				{
					mnuZoomSelection_Click(sender, new EventArgs());
				}
				else if (eventType == clsSelectionManager.EventType.BUILDIN)
				{
					mnuBuildinCAD_Click(sender, new EventArgs());
				}
			}
			else if (((UserControl)sender).ParentForm == this.ParentForm && lShowRevisions)
			{
				// In revision mode only Properties is forwarded; filter, zoom and build-in
				// commands are ignored.
				if (eventType == clsSelectionManager.EventType.PROPERTIES)
				{
					mnuProperties_Click(sender, new EventArgs());
				}
			}
		}

		/// <summary>
		/// Each instance's Tag is taken as a TreeNode and is selected or deselected by its Selected
		/// flag; NodeSelected is then raised once if anything was selected.
		/// </summary>
		void clsSelectionManager_InstanceSelected(clsInstance[] senders)
		{
			bool nodeselected = false;

			SelectedFromPreview = true;

			// When events are queued, the previous selection is cleared first, so the incoming set
			// replaces it instead of adding to it.
			if (clsSelectionManager.QueueEvents)
			{
				removePaintFromNodes();
				m_coll.Clear();
				tvECAD.SelectedNode = null;
			}

			if (senders != null)
			{
				foreach (clsInstance sender in senders)
				{
					// AddSelectedNode sits on the left of ||, so it runs for every selected
					// instance even after an earlier one has already succeeded.
					if (sender.Selected)
						nodeselected = AddSelectedNode((TreeNode)sender.Tag, true) || nodeselected;
					else
						DeselectNode((TreeNode)sender.Tag);
				}
			}

			// Raised with true once for the whole batch, not once per instance, and only if at
			// least one node was found and selected.
			if (nodeselected && NodeSelected != null)
				NodeSelected.Invoke(this, true);

			SelectedFromPreview = false;
		}

		/// <summary>
		/// Owner-draw handler for both trees: it fills the node background, draws the expand glyph
		/// and the node icon to the left of the node bounds, then draws the text.
		/// </summary>
		void tvECAD_DrawNode(object sender, DrawTreeNodeEventArgs e)
		{
			// Hidden nodes, such as those inside a collapsed parent, are skipped entirely.
			if (!e.Node.IsVisible) { return; }

			Rectangle nodeBounds = e.Node.Bounds;
			int imageSize = cwDPIHelper.clsCWDPIHelper.Instance().GetImageSize();
			//draw the node background
			Brush backgroundColor = new SolidBrush(e.Node.BackColor);
			e.Graphics.FillRectangle(backgroundColor, nodeBounds);

			// The expand glyph is drawn only for non-root nodes that have children, so the root
			// never shows one.
			if (e.Node.Level != 0 && e.Node.Nodes.Count > 0)
			{
				int iExpandColImage = 88;
				if (e.Node.IsExpanded || e.Node.Nodes.Count < 1)
					iExpandColImage = 87;

				Image expandIcon = this.tvECAD.ImageList.Images[iExpandColImage];
				// Positions are offsets from the text bounds in DPI-scaled image widths: with an
				// image size of 16 and text at X=100, the glyph goes at X=68 and the icon at X=84,
				// each centred vertically on the row.
				Point expandSpot = new Point(nodeBounds.Location.X - (2 * imageSize), nodeBounds.Location.Y + nodeBounds.Height / 2 - expandIcon.Height / 2);
				e.Graphics.DrawImage(expandIcon, expandSpot);
			}

			//draw the node icon
			int imageIndex = e.Node.ImageIndex;
			// The icon is always taken from tvECAD's image list, also when drawing the filtered
			// tree, so both trees share the same image indices.
			Image icon = this.tvECAD.ImageList.Images[imageIndex];
			Point iconSpot = new Point(nodeBounds.Location.X - imageSize, nodeBounds.Location.Y + nodeBounds.Height / 2 - icon.Height / 2);
			e.Graphics.DrawImage(icon, iconSpot);

			Font nodeFont = e.Node.NodeFont;
			// Falls back to the tree's font when the node has none of its own.
			if (nodeFont == null) nodeFont = ((TreeView)sender).Font;

			StringFormat stringFormat = new StringFormat();
			stringFormat.LineAlignment = StringAlignment.Center;
			stringFormat.FormatFlags = StringFormatFlags.NoClip;
			stringFormat.FormatFlags = StringFormatFlags.NoWrap;

			//draw the node text
			Brush usedBrush = brForeColour;
			// Selection for drawing means membership in m_coll, not TreeView.SelectedNode, so
			// several nodes can show as highlighted at once.
			if (m_coll.Contains(e.Node))
				usedBrush = brHighlightTextColour;

			Rectangle textBounds = new Rectangle(nodeBounds.X, nodeBounds.Y, 0, nodeBounds.Height);
			e.Graphics.DrawString(e.Node.Text, nodeFont, usedBrush, textBounds, stringFormat);

		}

		#region Language Translation
		/// <summary>
		/// Sets menu captions from language string IDs; the trailing ellipsis on some items is
		/// appended after the lookup rather than taken from the language table.
		/// </summary>
		void TranslateForm()
		{
			mnuFilterOut.Text = clsLanguage.langStr(950);
			mnuFilterIn.Text = clsLanguage.langStr(951);
			mnuZoomSelection.Text = clsLanguage.langStr(952);
			mnuZoomFit.Text = clsLanguage.langStr(1080);
			mnuAssociate.Text = $"{clsLanguage.langStr(1650)}...";
			mnuDisassociate.Text = $"{clsLanguage.langStr(1651)}...";
			mnuSort.Text = clsLanguage.langStr(953);
			mnuSortAsc.Text = clsLanguage.langStr(954);
			mnuSortDsc.Text = clsLanguage.langStr(955);
			mnuFind.Text = clsLanguage.langStr(2105);
            mnuProperties.Text = $"{clsLanguage.langStr(167)}...";
			mnuBuildinCAD.Text = $"{clsLanguage.langStr(631)}...";
			mnuAcceptChange.Text = clsLanguage.langStr(1317);
			mnuRejectChange.Text = clsLanguage.langStr(1318);
			mnuUndoChange.Text = clsLanguage.langStr(1370);
			mnuAnimate.Text = clsLanguage.langStr(1384);
			mnuEditRefDesignator.Text = $"{clsLanguage.langStr(2323)}...";
		}
		#endregion


		#region Public Methods

		/// <summary>
		/// Shows or hides the wait picture without touching either tree.
		/// </summary>
		public void showHidePicWaitOnTreeView(bool val)
		{
			this.picWait.Visible = val;
		}
		/// <summary>
		/// Records whether the control runs inside the host and applies the resulting back colour
		/// to the control, tvECAD and picWait; tvECADFiltered keeps its own colour.
		/// </summary>
		public void ShownInCW(bool InCW)
		{
			lShowninCW = InCW;
			if (InCW)
			{
				backcolour = Color.FromArgb(255, 247, 247, 247);
			}
			else
			{
				backcolour = Color.FromArgb(255, 247, 247, 247);
			}


			this.BackColor = backcolour;
			tvECAD.BackColor = backcolour;
			picWait.BackColor = backcolour;
		}
		/// <summary>
		/// Takes the plated and non-plated hole lists from the argument into the control's own
		/// holder; only those two members are read.
		/// </summary>
		public void FillTreeViewHolesList(ref clsHolesList objHolesList)
		{
			objTreeViewHolesList.listNonPlatedHoles = objHolesList.listNonPlatedHoles;
			objTreeViewHolesList.listPlatedHoles = objHolesList.listPlatedHoles;
		}
		/// <summary>
		/// Populates the control: it stores the revision set and display options, rebuilds the tree
		/// and applies the saved sort order, and returns DrawTree's result.
		/// </summary>
		public bool ShowData(ref clsECADRevisions objRevisionsIn, byte DisplayMode, bool ShowRevisions)
		{
			bool retVal = false;
			try
			{
				// The tree stays hidden behind the wait picture while it is rebuilt and sorted.
				tvECAD.Visible = false;
				picWait.Visible = true;
				objRevisions = objRevisionsIn;
				lDisplayMode = DisplayMode;
				lShowRevisions = ShowRevisions;
				// Display mode 2 hides the filter menu items and their separator; any other value
				// shows them.
				if (lDisplayMode == 2)
				{
					mnuFilterOut.Visible = false;
					mnuFilterIn.Visible = false;
					toolStripSeparator1.Visible = false;
				}
				else
				{
					mnuFilterOut.Visible = true;
					mnuFilterIn.Visible = true;
					toolStripSeparator1.Visible = true;
				}
				// The report item and its separator appear only when revisions are shown.
				toolStripSeparator6.Visible = lShowRevisions;
				mnuShowReport.Visible = lShowRevisions;
				retVal = DrawTree(ref objRevisionsIn);
				// The sort order comes from the global options; any value other than ascending or
				// descending keeps the order in which DrawTree inserted the nodes.
				switch (cwOPTDEF.clsOptions.Instance.TreeSortOrder)
				{
					case (int)eTreeSortOrder.eAscending:
						SortAscending();
						break;
					case (int)eTreeSortOrder.eDescending:
						SortDescending();
						break;
					default:
						break;
				}
				picWait.Visible = false;
				tvECAD.Visible = true;
			}
			catch (System.Exception ex)
			{
				// Failures are reported in a message box; retVal keeps whatever DrawTree returned,
				// or false if the failure came before it.
				MessageBox.Show("Error in ShowData: " + ex.ToString());
			}
			return retVal;
		}

		/// <summary>
		/// Recursively searches the tree for a node matching the specified revision,
		/// node type, component keys, and extrusion layer.
		/// </summary>
		private TreeNode FindMatchingNodeRecursive(TreeNode node, int rev, string nodeType,
			int cpt, int inst, int extr)
		{
			// A node without a tag ends the search on that branch and its children are not
			// visited, unlike in FindMatchingNodeRecursiveForExpandCollapse.
			if (node == null || node.Tag == null)
				return null;

			// Parse tag: "Rev,NodeType,CPTKey,INSTKey,EXTRKey"
			string[] tagParts = node.Tag.ToString().Split(',');
			// Tags with fewer than four parts never match, but their children are still searched;
			// Convert.ToInt32 throws on a non-numeric revision, component, instance or extrusion
			// part.
			if (tagParts.Length >= 4)
			{
				int nodeRev = Convert.ToInt32(tagParts[0]);
				string nodeType_str = tagParts[1];
				int nodeCpt = Convert.ToInt32(tagParts[2]);
				int nodeInst = Convert.ToInt32(tagParts[3]);
				// A four-part tag counts as extrusion layer 0, so the root tag "0,ID,0,0" matches
				// rev 0, type ID, cpt 0, inst 0 and extr 0.
				int nodeExtr = tagParts.Length >= 5 ? Convert.ToInt32(tagParts[4]) : 0;

				if (nodeRev == rev && nodeType_str == nodeType &&
					nodeCpt == cpt && nodeInst == inst && nodeExtr == extr)
				{
					return node; // Exact match found
				}
			}

			// Recursively search children
			foreach (TreeNode child in node.Nodes)
			{
				TreeNode result = FindMatchingNodeRecursive(child, rev, nodeType, cpt, inst, extr);
				if (result != null)
					return result;
			}

			return null;
		}

		/// <summary>
		/// Selects a tree node matching the specified revision and property set.
		/// Ensures the node is visible (expanded if necessary).
		/// </summary>
		public void SelectNodeByRevision(int rev, string nodeType, int cpt, int inst, int extr)
		{
			// Suppress NodeSelected event during programmatic selection
			try
			{
				// The flag is raised for the whole search and cleared in finally, so it is false
				// again after a match, after no match, or after an exception from parsing a tag.
				suppressNodeSelected = true;

				// The first match in depth-first order wins; if nothing matches, the current
				// selection is left unchanged.
				foreach (TreeNode rootNode in tvECAD.Nodes)
				{
					TreeNode target = FindMatchingNodeRecursive(rootNode, rev, nodeType, cpt, inst, extr);
					if (target != null)
					{
						tvECAD.SelectedNode = target;
						// EnsureVisible expands the node's ancestors and scrolls so the selected
						// node is on screen.
						target.EnsureVisible();
						return;
					}
				}
			}
			finally
			{
				suppressNodeSelected = false;
			}
		}

		/// <summary>
		/// Synchronizes the tree view's expanded/collapsed state with an external request.
		/// </summary>
		/// <param name="rev">Revision number</param>
		/// <param name="nodeType">Node type code</param>
		/// <param name="cpt">Component key</param>
		/// <param name="inst">Instance key</param>
		/// <param name="extr">Extrusion layer</param>
		/// <param name="expand">True to expand, false to collapse</param>
		public void SyncExpandCollapse(int rev, string nodeType, int cpt, int inst, int extr, bool expand)
		{
			// Exceptions, including tag parse failures, are swallowed, so a request that cannot be
			// matched or parsed raises no error.
			try
			{
				// Set before calling Expand or Collapse, so tvECAD_BeforeExpand and
				// tvECAD_BeforeCollapse do not send this change back out through
				// NodeExpandCollapseRequested.
				suppressExpandCollapseEvent = true;

				// Search tree for matching node
				TreeNode node = FindMatchingNodeRecursiveForExpandCollapse(
					tvECAD.Nodes, rev, nodeType, cpt, inst, extr);

				if (node != null)
				{
					// Only nodes with children are changed, and only when their state differs from
					// the request, so a request matching the current state does nothing.
					if (expand && !node.IsExpanded && node.Nodes.Count > 0)
					{
						node.Expand();
					}
					else if (!expand && node.IsExpanded && node.Nodes.Count > 0)
					{
						node.Collapse();
					}
				}
			}
			catch (Exception)
			{
				// Silently ignore sync errors
			}
			finally
			{
				suppressExpandCollapseEvent = false;
			}
		}

		/// <summary>
		/// Recursively searches the tree for a node matching the specified parameters.
		/// Used for expand/collapse synchronization.
		/// </summary>
		private TreeNode FindMatchingNodeRecursiveForExpandCollapse(
			TreeNodeCollection nodes, int rev, string nodeType, int cpt, int inst, int extr)
		{
			// Unlike FindMatchingNodeRecursive, this walks a whole collection and also searches
			// below untagged nodes.
			foreach (TreeNode node in nodes)
			{
				// Check if this node's tag matches
				if (node.Tag != null)
				{
					string[] tagParts = node.Tag.ToString().Split(',');
					if (tagParts.Length >= 4)
					{
						int nodeRev = Convert.ToInt32(tagParts[0]);
						string nodeType_str = tagParts[1];
						int nodeCpt = Convert.ToInt32(tagParts[2]);
						int nodeInst = Convert.ToInt32(tagParts[3]);
						int nodeExtr = tagParts.Length >= 5 ? Convert.ToInt32(tagParts[4]) : 0;

						if (nodeRev == rev && nodeType_str == nodeType &&
							nodeCpt == cpt && nodeInst == inst && nodeExtr == extr)
						{
							return node; // Match found
						}
					}
				}

				// Recursively search child nodes
				TreeNode result = FindMatchingNodeRecursiveForExpandCollapse(node.Nodes, rev, nodeType, cpt, inst, extr);
				if (result != null)
					return result;
			}

			return null;
		}

		/// <summary>
		/// Walks the shown tree, or both trees while the filtered one is showing, through
		/// RecurseNodes from the first root node. It then sets the root icon by whether any change
		/// of type RS_REV_CREATED exists.
		/// </summary>
		public void RefreshTree(string NodesToRefresh, bool RefreshRefDes, bool RefreshNames)
		{
			try
			{
				TreeNode oNode = null;
				TreeNode oNode2 = null;
				// While tvECAD is visible, only it is refreshed and the change check uses the
				// UseNewIDX3Project option; otherwise both trees are refreshed and the check
				// passes false.
				if (tvECAD.Visible)
				{
					if (tvECAD.Nodes.Count != 0)
					{
						oNode = tvECAD.Nodes[0];
					}
					if (oNode != null)
					{
						RecurseNodes(oNode, NodesToRefresh, RefreshRefDes, RefreshNames);
					}
					// The root gets image 54 when such a change exists and image 0 otherwise, for
					// both its normal and its selected state.
					if (objRevisions.AnyChangesOfType(clsRevision.RevisionStatus.RS_REV_CREATED, cwOPTDEF.clsOptions.Instance.UseNewIDX3Project))
					{
						if (oNode != null)
						{
							oNode.ImageIndex = 54;
							oNode.SelectedImageIndex = 54;
						}
					}
					else
					{
						if (oNode != null)
						{
							oNode.ImageIndex = 0;
							oNode.SelectedImageIndex = 0;
						}
					}
				}
				else
				{
					if (tvECAD.Nodes.Count != 0)
					{
						oNode = tvECAD.Nodes[0];
					}
					if (tvECADFiltered.Nodes.Count != 0)
					{
						oNode2 = tvECADFiltered.Nodes[0];
					}
					if (oNode != null)
					{
						RecurseNodes(oNode, NodesToRefresh, RefreshRefDes, RefreshNames);
					}
					if (oNode2 != null)
					{
						RecurseNodes(oNode2, NodesToRefresh, RefreshRefDes, RefreshNames);
					}
					if (objRevisions.AnyChangesOfType(clsRevision.RevisionStatus.RS_REV_CREATED, false))
					{
						if (oNode != null)
						{
							oNode.ImageIndex = 54;
							oNode.SelectedImageIndex = 54;
						}
						if (oNode2 != null)
						{
							oNode2.ImageIndex = 54;
							oNode2.SelectedImageIndex = 54;
						}
					}
					else
					{
						if (oNode != null)
						{
							oNode.ImageIndex = 0;
							oNode.SelectedImageIndex = 0;
						}
						if (oNode2 != null)
						{
							oNode2.ImageIndex = 0;
							oNode2.SelectedImageIndex = 0;
						}
					}
				}
			} //Try
			catch (System.Exception ex)
			{
				// Errors are reported in a message box and then swallowed.
				MessageBox.Show("Error in RefreshTree: " + ex.ToString());
			} //Catch
		}

		/// <summary>
		/// Returns the tree the user is looking at: tvECAD when it is visible, otherwise the
		/// filtered tree.
		/// </summary>
		public TreeView GetECADTreeView()
		{
			if (tvECAD.Visible)
				return tvECAD;
			else if (tvECADFiltered != null) // tvECADFiltered could be null
				return tvECADFiltered;
			else
				return tvECAD;
		}

		#endregion

		/// <summary>
		/// Returns the root node of the given node.
		/// </summary>
		/// <param name="nodeIn"></param>
		/// <returns></returns>
		private TreeNode GetRootTreeNode(TreeNode nodeIn)
		{
			// nodeIn must not be null; a node that is already a root is returned as it is.
			TreeNode parent = nodeIn;
			while (parent.Parent != null)
			{
				parent = parent.Parent;
			}
			return parent; // keeps going up until no more parents is present and returns the root node
		}

		/// <summary>
		/// Finds the matching node in tvECAD by name and index,
		/// removes it from the selection, clears the selected node
		/// and repaints the remaining selected nodes.
		/// </summary>
		/// <param name="nodeIn"></param>
		public void DeselectNode(TreeNode nodeIn)
		{
			// Nodes are matched by Name across all levels of tvECAD and then by Index, which is a
			// node's position among its own siblings.
			if (nodeIn == null) return;

			//without this check- when you load a cwdll from book pub_view, its highlight the corresponding node, first select first node and then highlights the corrensopnding node
			if (this.ParentForm != null && this.ParentForm.MdiParent != null && this.ParentForm.MdiParent.ActiveMdiChild == this.ParentForm)
			{
				//this for loop matches the currently set node for all the nodes in trvNode collection
				TreeNode[] trvNode = tvECAD.Nodes.Find(nodeIn.Name, true);

				if (trvNode != null && trvNode.Length != 0)
				{
					for (int i = 0; i < trvNode.Length; i++)
					{
						// Unlike AddSelectedNode, the index must match even when only one node has
						// the name; for example, a single match at index 2 is not deselected for a
						// nodeIn at index 0.
						if (trvNode[i].Index == nodeIn.Index)
						{
							// Paint is removed from all selected nodes before the node leaves
							// m_coll and is redrawn for the rest afterwards, so the removed node
							// is not left painted.
							removePaintFromNodes();
							m_coll.Remove(trvNode[i]);
							tvECAD.SelectedNode = null;
							paintSelectedNodes(false);
							return;
						}
					}
				}
			}
		}


		/// <summary>
		/// Finds the matching node in tvECAD by name (and by index when several match)
		/// and makes it the selected node.
		/// </summary>
		/// <param name="nodeIn"></param>
		public bool AddSelectedNode(TreeNode nodeIn, bool paintNodes)
		{
			// Returns true only when a node was made tvECAD.SelectedNode.
			bool retVal = false;
			if (nodeIn == null) return retVal;

			// Uses the same active-MDI-child condition as DeselectNode, so a control on a form
			// that is not the active child returns false.
			if (this.ParentForm != null && this.ParentForm.MdiParent != null && this.ParentForm.MdiParent.ActiveMdiChild == this.ParentForm)
			{
				//this for loop matches the currently passed node for all the nodes in trvNode collection
				TreeNode[] trvNode = tvECAD.Nodes.Find(nodeIn.Name, true);

				if (trvNode != null && trvNode.Length != 0)
				{
					// A single match by Name is selected whatever its Index; with several, the
					// first whose Index equals nodeIn's wins, e.g. nodes named R1 at sibling
					// positions 0 and 3 with nodeIn at position 3 selects the second.
					if (1 == trvNode.Length)
					{
						tvECAD.SelectedNode = trvNode[0];
						retVal = true;
					}
					else
					{
						for (int i = 0; i < trvNode.Length; i++)
						{
							if (trvNode[i].Index == nodeIn.Index)
							{
								tvECAD.SelectedNode = trvNode[i];
								retVal = true;
								break;
							}
						}
					}
				}
			}
			return retVal;
		}

		/// <summary>
		/// Looks up a node by its exact tag string, expands it, scrolls to it and makes it the only
		/// entry in m_coll before repainting; tvECAD.SelectedNode itself is not changed.
		/// </summary>
		public bool FindNodeByTag(string TagIn)
		{
			try
			{
				TreeNode TempNode = FindNode(tvECAD.Nodes, TagIn);
				if (TempNode != null)
				{
					TempNode.Expand();
					TempNode.EnsureVisible();
					removePaintFromNodes();
					m_coll.Clear();
					m_coll.Add(TempNode);
					paintSelectedNodes(false);
					this.Focus();
					return true;
				}
				else
					return false;
			}//try
			catch (System.Exception ex)
			{
				MessageBox.Show("Error in FindNodeByTag: " + ex.ToString());
				return false;
			}//catch
		}

		//this function traverses the tree depth-first
		private TreeNode FindNode(TreeNodeCollection _nodeCollection, string SearchVal)
		{
			// Depth-first search in which the first match wins; untagged nodes are neither
			// compared nor searched below.
			try
			{
				foreach (TreeNode CurrentNode in _nodeCollection)
				{
					if (CurrentNode.Tag != null)
					{
						if (CurrentNode.Tag.ToString() == SearchVal)
						{
							return CurrentNode;
						}

						TreeNode TempNode = FindNode(CurrentNode.Nodes, SearchVal);
						if (TempNode != null)
						{
							return TempNode;
						}
					}
				}//CurrentNode
				return null;
			}//try
			catch (System.Exception ex)
			{
				MessageBox.Show("Error in FindNode: " + ex.ToString());
				return null;
			}//catch
		}

		/// <summary>
		/// Sorts the filtered tree when it is visible and holds nodes, otherwise the main tree,
		/// with the wait cursor shown for the duration.
		/// </summary>
		public void SortAscending()
		{
			Cursor.Current = Cursors.WaitCursor;
			if (tvECADFiltered != null && tvECADFiltered.Visible && tvECADFiltered.Nodes.Count != 0)
			{
				tvECADFiltered.TreeViewNodeSorter = new NodeSorter(false, false);
				tvECADFiltered.Sort();
			}
			else
			{
				tvECAD.TreeViewNodeSorter = new NodeSorter(false, false);
				tvECAD.Sort();
			}

			Cursor.Current = Cursors.Default;
		}
		/// <summary>
		/// Same as SortAscending, except that NodeSorter is built with true as its first argument.
		/// </summary>
		public void SortDescending()
		{
			Cursor.Current = Cursors.WaitCursor;
			if (tvECADFiltered != null && tvECADFiltered.Visible && tvECADFiltered.Nodes.Count != 0)
			{
				tvECADFiltered.TreeViewNodeSorter = new NodeSorter(true, false);
				tvECADFiltered.Sort();
			}
			else
			{
				tvECAD.TreeViewNodeSorter = new NodeSorter(true, false);
				tvECAD.Sort();
			}

			Cursor.Current = Cursors.Default;
		}
		/// <summary>
		/// Rebuilds tvECAD from scratch: one view under a single root when there is one revision or
		/// revisions are hidden, otherwise one child per revision under the root. It returns false
		/// after showing a message if building fails.
		/// </summary>
		private bool DrawTree(ref clsECADRevisions objRevisionsIn)
		{
			TreeNode ChildNode = null;
			try
			{
				tvECAD.Nodes.Clear();
				this.Visible = true;
				// | evaluates both operands; this branch is taken when there is exactly one
				// revision or when revisions are not shown.
				if (objRevisionsIn.nRevisions == 1
					| !lShowRevisions)
				{
					//Only one revision or single revision mode
					if (string.IsNullOrEmpty(objRevisionsIn.Title))
					{
						// The root text is the title, or the board name when the title is null or
						// empty.
						Rootnode = tvECAD.Nodes.Add("", objRevisionsIn.BoardName, 0, 0);
					}
					else
					{
						Rootnode = tvECAD.Nodes.Add("", objRevisionsIn.Title, 0, 0);
					}
					// Every root tag is "0,ID,0,0", which the lookup methods read as revision 0
					// with extrusion layer 0.
					Rootnode.Tag = "0,ID,0,0";
					// With one revision shown, its nodes use revision key 2, the key the first
					// revision also gets in the multi-revision branch; the latest-only view uses
					// key 1.
					if (lShowRevisions)
					{
						AddRevisionNodes(ref Rootnode, ref objRevisionsIn.Revisions[0], 2);
					}
					else
					{
						AddRevisionNodes(ref Rootnode, ref objRevisionsIn.latest, 1);
					}
				}
				else
				{
					//Multiple revisions
					if (string.IsNullOrEmpty(objRevisionsIn.Title))
					{
						// The count shown is nRevisions - 1; for example, four revisions give
						// "(3)".
						Rootnode = tvECAD.Nodes.Add("", objRevisionsIn.BoardName + " " + clsLanguage.langStr(1319) + " (" + (objRevisionsIn.nRevisions - 1).ToString() + ")", 0, 0);
					}
					else
					{
						Rootnode = tvECAD.Nodes.Add("", objRevisionsIn.Title + " " + clsLanguage.langStr(1319) + " (" + (objRevisionsIn.nRevisions - 1).ToString() + ")", 0, 0);
					}
					Rootnode.Tag = "0,ID,0,0";
					// Revision i gets key i + 2, so revision 0 is tagged "2,RV,0,0" and its
					// subtree is built with the same key.
					for (int i = 0; i <= objRevisionsIn.nRevisions - 1; i++)
					{
						ChildNode = new TreeNode();
						RefreshRevisionNode(objRevisionsIn.Revisions[i], i + 2, ChildNode);
						Rootnode.Nodes.Add(ChildNode);
						ChildNode.Tag = (i + 2).ToString() + ",RV,0,0";
						AddRevisionNodes(ref ChildNode, ref objRevisionsIn.Revisions[i], i + 2);
						// && binds tighter than |, and this branch is reached only with revisions
						// shown, so a revision node is expanded when its status is RS_NONE and it
						// is not the first.
						if (!(lShowRevisions) | objRevisions.Revisions[i].GetRevisionStatus(false) == cwUDTDEF.clsRevision.RevisionStatus.RS_NONE && i > 0)
						{
							ChildNode.Expand();
						}
					}
				}
				// The root is always expanded; Expand raises BeforeExpand, so because the root is
				// tagged, NodeExpandCollapseRequested listeners are told about it, as they are for
				// expanded revision nodes.
				Rootnode.Expand();
				return true;
			} //Try
			catch (System.Exception ex)
			{
				MessageBox.Show("Error generating tree view: " + ex.Message);
				return false;
			} //Catch
		}
	}
}
