using System.Windows.Forms;
using cwLanguage;

namespace cwUDTTree
{
	public partial class frmFind
	{
		public delegate void MatchFoundEventHandler(int MatchID);

		/// <summary>
		/// Raised in list mode with the position in the list of the item that matches.
		/// </summary>
		public event MatchFoundEventHandler MatchFound;

		private ListView refListView;

		/// <summary>
		/// Makes the dialog search the items of a list instead of a tree.
		/// </summary>
		public void SetComponentList(ListView ListIn)
		{
			refListView = ListIn;
			refTreeView = null;
		}

		/// <summary>
		/// Steps from the selected item (down, or up with Search Up) to the next item whose text or
		/// sub-item text holds the search string, wrapping round the list.
		/// </summary>
		private void FindInList()
		{
			CaseSensitive = chkCase.Checked;
			if (!EnteredSearches.Contains(searchString))
			{
				EnteredSearches.Insert(0, searchString);
				PopulateList(EnteredSearches);
			}
			int count = refListView.Items.Count;
			int start = -1;
			foreach (ListViewItem item in refListView.Items)
			{
				if (item.Selected)
				{
					start = item.Index;
					break;
				}
			}
			int step = chkSearchUp.Checked ? -1 : 1;
			if (start < 0 && step < 0)
			{
				start = count;
			}
			for (int n = 1; n <= count; n++)
			{
				int index = ((start + n * step) % count + count) % count;
				if (ItemMatches(refListView.Items[index]))
				{
					MatchFound?.Invoke(index);
					cbFindWhat.Text = searchString;
					cbFindWhat.Select(searchString.Length, 0);
					return;
				}
			}
			string pattern = searchString;
			MessageBox.Show(clsLanguage.langStr(599, ref pattern), AppName, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
		}

		private bool ItemMatches(ListViewItem item)
		{
			foreach (ListViewItem.ListViewSubItem subItem in item.SubItems)
			{
				string text = subItem.Text ?? "";
				if (CaseSensitive ? text.Contains(searchString) : text.ToUpper().Contains(searchString.ToUpper()))
				{
					return true;
				}
			}
			return false;
		}
	}
}
