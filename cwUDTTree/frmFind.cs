/*
 * Implements a find dialog over a TreeView: typing in the combo box lists matching node texts as
 * suggestions, and Find or closing the dropdown selects the next or previous matching node.
 * FindMatchingNodes collects the nodes under the root of the selected node's tree whose text
 * contains the term into a static list, then steps through it with GetNextResult or
 * GetPreviousResult. The results, cursor, last pattern, case flag and history are static, so they
 * persist across dialog instances. A repeated Find with an unchanged term only advances the
 * cursor.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Resources;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using cwLanguage;
using cwOPTDEF;
using DevComponents.DotNetBar;
namespace cwUDTTree
{
	[ComVisible(false)]
	public partial class frmFind : Office2007Form
	{
		/// <summary>
		/// Texts of nodes matching the typed text, rebuilt on each keystroke to fill the dropdown;
		/// duplicate texts are kept.
		/// </summary>
		public ArrayList tvNodeNames = new ArrayList();

		/// <summary>
		/// Current search term, set from typing or a picked suggestion and trimmed before
		/// searching.
		/// </summary>
		private string searchString = "";

		public TreeNode topMostParentNode;

		/// <summary>
		/// Pattern the static results were built for; FindMatchingNodes rebuilds only when the term
		/// differs, and setting it to null forces a rebuild.
		/// </summary>
		public static string LastFindPattern;

		private static ArrayList LastFindResults;

		/// <summary>
		/// Position of the last returned match in LastFindResults; -1 means none has been returned
		/// yet.
		/// </summary>
		private static int LastTreeNodeIndex = 0;

		/// <summary>
		/// Caps how many history entries the dropdown shows, not how many EnteredSearches holds.
		/// </summary>
		private static int MaxSearches = 10;

		/// <summary>
		/// Search history, newest first, shared by every instance of the dialog.
		/// </summary>
		public static ArrayList EnteredSearches = new ArrayList();

		private TreeView refTreeView;

		private string AppName;

		private IContainer components;

		internal System.Windows.Forms.CheckBox chkCase;

		internal System.Windows.Forms.ComboBox cbFindWhat;

		internal System.Windows.Forms.Button btnCancel;

		internal System.Windows.Forms.Button btnFind;

		internal System.Windows.Forms.Label lblFind;

		internal System.Windows.Forms.CheckBox chkSearchUp;

		private static bool CaseSensitive = false;

		public frmFind()
		{
			InitializeComponent();
		}

		public frmFind(string AppNameIn, TreeView TreeIn)
		{
			InitializeComponent();
			AppName = AppNameIn;
			// TranslateForm must follow InitializeComponent, because it writes the texts of the
			// controls that call creates.
			TranslateForm();
			refTreeView = TreeIn;
			PopulateList(EnteredSearches);
		}

		private void TranslateForm()
		{
			clsLanguage.CurrentLanguage = clsOptions.Instance.CurrentLanguage;
			base.Text = clsLanguage.langStr(931);
			lblFind.Text = clsLanguage.langStr(788);
			chkSearchUp.Text = clsLanguage.langStr(932);
			chkCase.Text = clsLanguage.langStr(933);
			btnFind.Text = clsLanguage.langStr(789);
			btnCancel.Text = clsLanguage.langStr(719);
		}

		private void PopulateList(ArrayList list)
		{
			int num = 0;
			if (list != null && list.Count != 0)
			{
				// With 14 history entries num is 10, so entries 0 to 9 appear; a null or empty
				// list leaves the current items untouched.
				num = ((list.Count <= MaxSearches) ? list.Count : MaxSearches);
				string[] items = new string[num];
				list.CopyTo(0, items, 0, num);
				cbFindWhat.Items.Clear();
				cbFindWhat.Items.AddRange(items);
			}
		}

		public static TreeNode GetNextResult()
		{
			if (LastFindResults == null)
			{
				return null;
			}
			if (LastFindResults.Count == 0)
			{
				return null;
			}
			// Index starts at -1 after a rebuild and is incremented first, so the first Find lands
			// on the first match; with 3 matches the order is 0, 1, 2, 0.
			LastTreeNodeIndex++;
			if (LastTreeNodeIndex >= LastFindResults.Count)
			{
				LastTreeNodeIndex = 0;
			}
			return (TreeNode)LastFindResults[LastTreeNodeIndex];
		}

		public static TreeNode GetPreviousResult()
		{
			if (LastFindResults == null)
			{
				return null;
			}
			if (LastFindResults.Count == 0)
			{
				return null;
			}
			// From a fresh list (index -1) the first step back wraps to Count - 1, the last match
			// in tree order.
			LastTreeNodeIndex--;
			if (LastTreeNodeIndex < 0)
			{
				LastTreeNodeIndex = LastFindResults.Count - 1;
			}
			return (TreeNode)LastFindResults[LastTreeNodeIndex];
		}

		public static void RecursiveFind(TreeNode Node, string findstring)
		{
			RecursiveFind(Node, findstring, 0);
		}

		public static void RecursiveFind(TreeNode Node, string findstring, int level)
		{
			// Only the top call resets the list and cursor, so recursive calls append to one list
			// in pre-order, the order nodes appear when fully expanded.
			if (level == 0)
			{
				LastFindResults = new ArrayList();
				LastTreeNodeIndex = -1;
			}
			// Without case sensitivity both sides are upper-cased, so "ab" matches a node text
			// "Cab".
			if (CaseSensitive)
			{
				if (Node.Text.Contains(findstring))
				{
					LastFindResults.Add(Node);
				}
			}
			else if (Node.Text.ToUpper().Contains(findstring.ToUpper()))
			{
				LastFindResults.Add(Node);
			}
			foreach (TreeNode node in Node.Nodes)
			{
				RecursiveFind(node, findstring, level + 1);
			}
		}

		private void btnFind_Click(object sender, EventArgs e)
		{
			try
			{
				// Whitespace-only input counts as empty and searches nothing; focus still returns
				// to the combo box.
				searchString = searchString.Trim();
				if (!searchString.Equals(""))
				{
					FindMatchingNodes();
				}
				cbFindWhat.Focus();
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.ToString());
			}
		}

		private void btnCancel_Click(object sender, EventArgs e)
		{
			Close();
		}

		private static string WildcardToRegex(string pattern)
		{
			// Escapes the pattern, then turns the escaped * and ? back into .* and .; for example
			// "a*b?" becomes "^a.*b.$", which must match the whole text.
			return "^" + Regex.Escape(pattern).Replace("\\*", ".*").Replace("\\?", ".") + "$";
		}

		private void cbFindWhat_TextUpdate(object sender, EventArgs e)
		{
			try
			{
				searchString = cbFindWhat.Text;
				// When refListView is set, suggestions are skipped and only searchString is
				// updated.
				if (refListView != null)
				{
					return;
				}
				int num = 0;
				CaseSensitive = chkCase.Checked;
				// Searches start from the root of the selected node's tree, or from the first root
				// node when nothing is selected.
				topMostParentNode = ((refTreeView.SelectedNode == null) ? refTreeView.Nodes[0] : GetParentNode(refTreeView.SelectedNode));
				if (cbFindWhat.Items.Count != 0)
				{
					// Old suggestions are dropped on each keystroke, then the typed text and the
					// caret at its end are set again.
					cbFindWhat.Items.Clear();
					tvNodeNames.Clear();
					cbFindWhat.Text = searchString;
					cbFindWhat.Select(searchString.Length, 0);
				}
				searchString = searchString?.Trim() ?? "";
				if (!searchString.Equals(""))
				{
					RecursiveFindCharByChar(topMostParentNode, searchString, ref tvNodeNames);
					if (tvNodeNames.Count != 0)
					{
						num = tvNodeNames.Count;
						string[] items = new string[num];
						// The suggestions are sorted with the default comparer before display.
						tvNodeNames.Sort();
						tvNodeNames.CopyTo(0, items, 0, num);
						cbFindWhat.Items.AddRange(items);
						cbFindWhat.DroppedDown = true;
						cbFindWhat.SelectedIndex = -1;
						cbFindWhat.Text = searchString;
						cbFindWhat.Select(searchString.Length, 0);
						Cursor.Current = Cursors.Default;
					}
				}
				// Both halves reduce to an empty list, so the dropdown closes whenever there are
				// no suggestions.
				if ((searchString != "" && cbFindWhat.Items.Count == 0) || (searchString == "" && cbFindWhat.Items.Count == 0))
				{
					cbFindWhat.DroppedDown = false;
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.ToString());
			}
		}

		/// <summary>
		/// Climbs Parent links to the root; a root node returns itself.
		/// </summary>
		public static TreeNode GetParentNode(TreeNode node)
		{
			while (node.Parent != null)
			{
				node = node.Parent;
			}
			return node;
		}

		/// <summary>
		/// Unlike RecursiveFind, this collects texts rather than nodes and never resets the list,
		/// so the caller clears it first.
		/// </summary>
		private void RecursiveFindCharByChar(TreeNode Node, string str, ref ArrayList tvNodeNames)
		{
			try
			{
				if (CaseSensitive)
				{
					if (Node.Text.Contains(str))
					{
						tvNodeNames.Add(Node.Text);
					}
				}
				else if (Node.Text.ToUpper().Contains(str.ToUpper()))
				{
					tvNodeNames.Add(Node.Text);
				}
				foreach (TreeNode node in Node.Nodes)
				{
					RecursiveFindCharByChar(node, str, ref tvNodeNames);
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.ToString());
			}
		}

		private void cbFindWhat_KeyDown(object sender, KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Escape)
			{
				Close();
			}
		}

		private void cbFindWhat_SelectionChangeCommited(object sender, EventArgs e)
		{
			try
			{
				// Picking a suggestion only records it; the search runs when the dropdown then
				// closes.
				if (-1 != cbFindWhat.SelectedIndex)
				{
					searchString = cbFindWhat.Items[cbFindWhat.SelectedIndex].ToString();
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.ToString());
			}
		}

		private void cbFindWhat_DropDownClosed(object sender, EventArgs e)
		{
			try
			{
				// Any close of the dropdown with a non-empty term searches, whether a suggestion
				// was picked or the typed text stands.
				cbFindWhat.SelectedIndex = -1;
				if (!searchString.Equals(""))
				{
					cbFindWhat.Text = searchString;
					cbFindWhat.Select(searchString.Length, 0);
					FindMatchingNodes();
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message.ToString());
			}
		}

		private void FindMatchingNodes()
		{
			try
			{
				if (refListView != null)
				{
					FindInList();
					return;
				}
				topMostParentNode = ((refTreeView.SelectedNode == null) ? refTreeView.Nodes[0] : GetParentNode(refTreeView.SelectedNode));
				TreeNode treeNode = null;
				CaseSensitive = chkCase.Checked;
				// A new term rebuilds the results and resets the cursor to -1; an unchanged term
				// keeps the cursor, so each Find moves one match further.
				if (searchString != LastFindPattern)
				{
					LastFindPattern = searchString;
					RecursiveFind(topMostParentNode, LastFindPattern);
					// A new term goes to the front of the history and the dropdown is refreshed; a
					// repeated term keeps its old position.
					if (!EnteredSearches.Contains(LastFindPattern))
					{
						EnteredSearches.Insert(0, LastFindPattern);
						PopulateList(EnteredSearches);
					}
				}
				treeNode = ((!chkSearchUp.Checked) ? GetNextResult() : GetPreviousResult());
				// Reached only when the result list is empty; the message is built with the
				// pattern.
				if (treeNode == null)
				{
					cbFindWhat.Text = searchString;
					cbFindWhat.Select(searchString.Length, 0);
					MessageBox.Show(clsLanguage.langStr(599, ref LastFindPattern), AppName, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
				}
				else
				{
					// Selecting the node in the tree is how a match is shown.
					refTreeView.SelectedNode = treeNode;
					cbFindWhat.Text = searchString;
					cbFindWhat.Select(searchString.Length, 0);
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message.ToString());
			}
		}

		private void chkSearchUp_Click(object sender, EventArgs e)
		{
			cbFindWhat.Focus();
		}

		private void chkCase_Click(object sender, EventArgs e)
		{
			cbFindWhat.Focus();
			// Results are kept per pattern, so clearing it makes the next Find rebuild with the
			// new case setting.
			LastFindPattern = null;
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
		/// Builds the controls with default English texts that TranslateForm replaces; the combo
		/// box events wired here drive the search flow.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager componentResourceManager = new System.ComponentModel.ComponentResourceManager(typeof(cwUDTTree.frmFind));
			chkCase = new System.Windows.Forms.CheckBox();
			cbFindWhat = new System.Windows.Forms.ComboBox();
			btnCancel = new System.Windows.Forms.Button();
			btnFind = new System.Windows.Forms.Button();
			lblFind = new System.Windows.Forms.Label();
			chkSearchUp = new System.Windows.Forms.CheckBox();
			SuspendLayout();
			chkCase.AutoSize = true;
			chkCase.Location = new System.Drawing.Point(15, 71);
			chkCase.Name = "chkCase";
			chkCase.Size = new System.Drawing.Size(96, 17);
			chkCase.TabIndex = 2;
			chkCase.Text = "Case Sensitive";
			chkCase.UseVisualStyleBackColor = true;
			chkCase.Click += new System.EventHandler(chkCase_Click);
			cbFindWhat.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
			cbFindWhat.FormattingEnabled = true;
			cbFindWhat.Location = new System.Drawing.Point(113, 11);
			cbFindWhat.Name = "cbFindWhat";
			cbFindWhat.Size = new System.Drawing.Size(250, 21);
			cbFindWhat.TabIndex = 0;
			cbFindWhat.SelectionChangeCommitted += new System.EventHandler(cbFindWhat_SelectionChangeCommited);
			cbFindWhat.TextUpdate += new System.EventHandler(cbFindWhat_TextUpdate);
			cbFindWhat.DropDownClosed += new System.EventHandler(cbFindWhat_DropDownClosed);
			cbFindWhat.KeyDown += new System.Windows.Forms.KeyEventHandler(cbFindWhat_KeyDown);
			btnCancel.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			btnCancel.Location = new System.Drawing.Point(242, 71);
			btnCancel.Name = "btnCancel";
			btnCancel.Size = new System.Drawing.Size(121, 25);
			btnCancel.TabIndex = 4;
			btnCancel.Text = "Cancel";
			btnCancel.UseVisualStyleBackColor = true;
			btnCancel.Click += new System.EventHandler(btnCancel_Click);
			btnFind.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			btnFind.Location = new System.Drawing.Point(242, 43);
			btnFind.Name = "btnFind";
			btnFind.Size = new System.Drawing.Size(120, 25);
			btnFind.TabIndex = 3;
			btnFind.Text = "Find Next";
			btnFind.UseVisualStyleBackColor = true;
			btnFind.Click += new System.EventHandler(btnFind_Click);
			lblFind.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			lblFind.AutoEllipsis = true;
			lblFind.Location = new System.Drawing.Point(12, 14);
			lblFind.Name = "lblFind";
			lblFind.Size = new System.Drawing.Size(137, 13);
			lblFind.TabIndex = 7;
			lblFind.Text = "Find:";
			chkSearchUp.AutoSize = true;
			chkSearchUp.Location = new System.Drawing.Point(15, 48);
			chkSearchUp.Name = "chkSearchUp";
			chkSearchUp.Size = new System.Drawing.Size(77, 17);
			chkSearchUp.TabIndex = 1;
			chkSearchUp.Text = "Search Up";
			chkSearchUp.UseVisualStyleBackColor = true;
			chkSearchUp.Click += new System.EventHandler(chkSearchUp_Click);
			base.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
			base.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			base.ClientSize = new System.Drawing.Size(375, 106);
			base.Controls.Add(chkCase);
			base.Controls.Add(cbFindWhat);
			base.Controls.Add(btnCancel);
			base.Controls.Add(btnFind);
			base.Controls.Add(lblFind);
			base.Controls.Add(chkSearchUp);
			DoubleBuffered = true;
			base.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			base.ShowIcon = false;
			base.MaximizeBox = false;
			base.Name = "frmFind";
			base.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			base.Text = "Find in Tree";
			base.TopMost = true;
			ResumeLayout(false);
			PerformLayout();
		}
	}
}
