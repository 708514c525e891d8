/*
 * Shows a folder path as a breadcrumb bar whose root holds a Computer entry listing the drives and
 * a Network entry, and can swap the bar for a text box where a path is typed. Folder children are
 * loaded only when an item is selected, and network hosts get their shares through a WMI
 * Win32_Share query. The selection, popup and click handlers share the mSelectionChanged and
 * mPopupActivated flags, so a plain click on the bar opens the text box but a click that picked an
 * item does not. Typed text goes back through BuildCrumbPath, which rebuilds a chain of items and
 * selects its last one.
 */
using System;
using System.Drawing;
using System.IO;
using System.Management;
using System.Windows.Forms;
using cwCustomControls.Properties;
using DevComponents.DotNetBar;
using cwDPIHelper;

namespace cwCustomControls
{
    /// <summary>
    /// Signature of SelectionChanged; the inner bar's own event arguments are passed through
    /// unchanged.
    /// </summary>
    public delegate void SelectionChangedEventHandler(object sender, CrumbBarSelectionEventArgs e);

    public partial class ctlCWCrumbBar : UserControl
    {
        /// <summary>
        /// Raised from the inner bar's selection handler before any children are loaded for the new
        /// item, so subscribers may see it without subitems.
        /// </summary>
        public event SelectionChangedEventHandler SelectionChanged;

        /// <summary>
        /// Parent of one item per drive, each tagged with its DriveInfo; BuildCrumbPath casts every
        /// subitem tag to DriveInfo, so only drive items may be added here.
        /// </summary>
        CrumbBarItem mMyComputer = new CrumbBarItem();
        /// <summary>
        /// Parent of network host items; BuildCrumbPath clears it and adds one host for a UNC path,
        /// and selecting it opens the text box.
        /// </summary>
        CrumbBarItem mNetwork = new CrumbBarItem();
        /// <summary>
        /// Set by a selection change made while no popup is open, and reset by the next Click so
        /// that click does not toggle to the text box.
        /// </summary>
        private bool mSelectionChanged = false;
        /// <summary>
        /// Set when a dropdown opens and cleared only by the next selection change; while set,
        /// Click never toggles and a selection change does not set mSelectionChanged.
        /// </summary>
        private bool mPopupActivated = false;

        // DPI Helper
        private clsCWDPIHelper objDPIHelper;

        // Resource Manager
        private System.Resources.ResourceManager rm;
        public ctlCWCrumbBar()
        {
            objDPIHelper = clsCWDPIHelper.Instance();
            rm = cwCustomControls.Properties.Resources.ResourceManager;

            // Creates crumbBar1 and txtPath, so it must run before any item is added.
            InitializeComponent();
            CrumbBarItem root = new CrumbBarItem();
            root.Text = "";
            crumbBar1.Items.Add(root);

            mMyComputer.Text = "Computer";
            mMyComputer.Image = objDPIHelper.GetImageResource(ref rm, "computer");
            root.SubItems.Add(mMyComputer);

            mNetwork.Text = "Network";
            mNetwork.Image = objDPIHelper.GetImageResource(ref rm, "network");
            root.SubItems.Add(mNetwork);

            foreach (DriveInfo di in DriveInfo.GetDrives())
            {
                CrumbBarItem dr = new CrumbBarItem();
                dr.Tag = di;
                // Drive names lose their backslash for display, e.g. "C:\" shows as "C:"; the tag
                // keeps the full name.
                dr.Text = di.Name.Replace("\\", "");

                if (di.DriveType == DriveType.Network)
                {
                    dr.Image = objDPIHelper.GetImageResource(ref rm, "networkdrive");
                }
                else if (di.DriveType == DriveType.CDRom)
                {
                    dr.Image = objDPIHelper.GetImageResource(ref rm, "dvdrom");
                }
                else
                {
                    // Any drive type other than network or CD, such as removable, uses the hard
                    // disk icon.
                    dr.Image = objDPIHelper.GetImageResource(ref rm, "hdd");
                }

                mMyComputer.SubItems.Add(dr);
            }

            crumbBar1.SelectedItem = mMyComputer;
            // Clears the flag the initial selection may have set, so the first user click is not
            // swallowed.
            mSelectionChanged = false;
        }


        /// <summary>
        /// Connects to root\cimv2 on the given host and adds a folder item per share with a
        /// non-null name, tagged with its UNC path, e.g. host "srv" and share "data" give
        /// \\srv\data. Connection or query failures propagate to the caller.
        /// </summary>
        private void GetShares(String uncServer, CrumbBarItem crumbBarToAddTo)
        {
            String Server = "";
            using (ManagementClass objMC = new ManagementClass("\\\\" + uncServer + "\\root\\cimv2",
                                                                                         "Win32_Share",
                                                                                        new ObjectGetOptions()))
            {
                foreach (ManagementObject mo in objMC.GetInstances())
                    if (mo.Properties["Name"].Value != null)
                    {
                        CrumbBarItem cbi;
                        cbi = new CrumbBarItem();
                        Server = mo.Properties["Name"].Value.ToString();


                        cbi.Tag = new DirectoryInfo("\\\\" + uncServer + "\\" + Server);
                        cbi.Text = Server;
                        cbi.Image = objDPIHelper.GetImageResource(ref rm, "folder");
                        crumbBarToAddTo.SubItems.Add(cbi);
                    }
            }
            return;
        }

        /// <summary>
        /// Forwards the event, restores the bar view, then lazily fills the new item's children
        /// according to its tag type.
        /// </summary>
        private void crumbBar1_SelectedItemChanged(object sender, CrumbBarSelectionEventArgs e)
        {
            if ((!mPopupActivated) && (crumbBar1.Visible))
            {
                mSelectionChanged = true;
            }
            if (SelectionChanged != null) SelectionChanged(sender, e);

            mPopupActivated = false;
            txtPath.Visible = false;
            crumbBar1.Visible = true;
            CrumbBarItem sel = e.NewSelectedItem;
            // An item with two or more children counts as loaded; one with one child, such as a
            // link in a chain built by BuildCrumbPath, is cleared and refilled with the full
            // listing.
            if ((sel is null) || (sel.SubItems.Count > 1)) return;

            if (sel == mMyComputer) return;
            // For Network this runs before the check below, so its host items are dropped when it
            // is selected.
            sel.SubItems.Clear();
            DirectoryInfo dir = null;

            if (sel.Tag is DriveInfo)
            {
                dir = (((DriveInfo)sel.Tag)).RootDirectory;
            }
            else if (sel.Tag is DirectoryInfo)
            {
                dir = (DirectoryInfo)sel.Tag;
            }

            if (sel == mNetwork)
            {
                // The bar was made visible just above, so this call hides it and opens the text
                // box with an empty path.
                crumbBar1_DoubleClick(sender, e);
                return;
            }



            // A string tag marks a host item created by BuildCrumbPath; its children are its
            // shares.
            if (sel.Tag is String)
            {
                // A host that cannot be queried is left with no children.
                try
                {
                    GetShares(sel.Tag.ToString(), sel);
                }
                catch
                {
                }
                return;
            }


            if (dir is null) return;

            try
            {
                // Access or I/O errors are swallowed, leaving the item with no children.
                DirectoryInfo[] dilist = dir.GetDirectories();
                if (!(dilist is null))
                {
                    foreach (DirectoryInfo di in dilist)
                    {
                        CrumbBarItem di1 = new CrumbBarItem();
                        di1.Tag = di;
                        di1.Text = di.Name;
                        di1.Image = objDPIHelper.GetImageResource(ref rm, "folder");
                        sel.SubItems.Add(di1);
                    }
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Depth-first search returning true when the item or any descendant is selected.
        /// </summary>
        private bool RecurseItemsCheckMouseHover(CrumbBarItem it)
        {
            if (it.IsSelected) return true;
            if (!(it.SubItems is null))
            {
                foreach (CrumbBarItem i1 in it.SubItems)
                {
                    if (RecurseItemsCheckMouseHover(i1) == true) return true;
                }
            }
            return false;
        }
        private void crumbBar1_Leave(object sender, EventArgs e)
        {
        }
        /// <summary>
        /// Leaving the text box drops the typed text without navigating.
        /// </summary>
        private void txtPath_Leave(object sender, EventArgs e)
        {
            txtPath.Visible = false;
            crumbBar1.Visible = true;
        }

        private void crumbBar1_PopupOpen(object sender, EventArgs e)
        {
            mPopupActivated = true;
        }

        private void crumbBar1_DoubleClick(object sender, EventArgs e)
        {
            if (crumbBar1.Visible)
            {
                // The text box is laid exactly over the bar and filled with the current path,
                // fully selected so typing replaces it.
                crumbBar1.Visible = false;
                txtPath.Width = crumbBar1.Width;
                txtPath.Height = crumbBar1.Height;
                txtPath.Location = crumbBar1.Location;
                txtPath.Visible = true;
                txtPath.Text = this.SelectedFolder();
                txtPath.Focus();
                txtPath.SelectAll();
            }
            else
            {
                txtPath.Visible = false;
                crumbBar1.Visible = true;
            }
        }

        /// <summary>
        /// Returns the drive name (e.g. "C:\") or the full path of a directory or file tag; host
        /// items, the root, Computer and Network give "".
        /// </summary>
        public string SelectedFolder()
        {
            if (!(crumbBar1.SelectedItem.Tag is null))
            {
                if (crumbBar1.SelectedItem.Tag.GetType() == typeof(DriveInfo))
                    return ((DriveInfo)crumbBar1.SelectedItem.Tag).Name; else
              if (crumbBar1.SelectedItem.Tag.GetType() == typeof(DirectoryInfo))
                    return ((DirectoryInfo)crumbBar1.SelectedItem.Tag).FullName; else
              if (crumbBar1.SelectedItem.Tag.GetType() == typeof(FileInfo))
                    return ((FileInfo)crumbBar1.SelectedItem.Tag).FullName;
            }
            return "";
        }
        private void txtPath_DoubleClick(object sender, EventArgs e)
        {
            txtPath.Visible = false;
            // Selecting an item here also runs the selection handler, which restores the bar
            // itself.
            BuildCrumbPath(txtPath.Text);
            crumbBar1.Visible = true;
        }

        /// <summary>
        /// Adds a child of the selection tagged with a FileInfo, e.g. folder "C:\Data" and "a.txt"
        /// give "C:\Data\a.txt", then selects it; the selection handler clears it and loads nothing
        /// for a FileInfo tag.
        /// </summary>
        public void AddToCrumbBar(String fileName)
        {

            CrumbBarItem dcbi = null;
            CrumbBarItem cbi = crumbBar1.SelectedItem;

            dcbi = new CrumbBarItem();
            dcbi.Tag = new FileInfo(this.SelectedFolder() + Path.DirectorySeparatorChar + fileName);
            dcbi.Text = fileName;
            dcbi.Image = objDPIHelper.GetImageResource(ref rm, "folder");
            cbi.SubItems.Add(dcbi);
            crumbBar1.SelectedItem = dcbi;
        }

        /// <summary>
        /// Empty text selects Computer. Otherwise the text must parse as a Uri and name an existing
        /// directory or a bare host such as "\\srv". The chain starts at the matching drive item or
        /// at a new host item under Network, one child per path segment is appended, and the last
        /// is selected, which then lazily loads its folders.
        /// </summary>
        public void BuildCrumbPath(String folder)
        {
            Uri i = null;
            CrumbBarItem rel = null;
            CrumbBarItem dcbi = null;
            String fold = "";
            String path = "";
            String[] items = null;

            if (folder != "")
            {
                // A bare drive like "D:" becomes "D:\" so it parses as a rooted path.
                if (folder.EndsWith(":")) folder = folder + "\\";
                if (!Uri.TryCreate(folder, UriKind.RelativeOrAbsolute, out i)) return;
                try
                {
                    // AbsolutePath throws for a relative Uri, which ends the call.
                    if (i.AbsolutePath == "") return;
                }
                catch
                {
                    return;
                }
                items = folder.Split(Path.DirectorySeparatorChar);
                if (System.IO.Directory.Exists(folder) || i.Host == i.LocalPath.Trim('\\'))
                {
                    if (i.IsUnc)
                    {
                        mNetwork.SubItems.Clear();
                        rel = mNetwork;
                        path = "\\";
                        path = path + "\\" + i.Host;
                        dcbi = new CrumbBarItem();
                        dcbi.Tag = i.Host;
                        dcbi.Text = i.Host;
                        dcbi.Image = objDPIHelper.GetImageResource(ref rm, "folder");
                        rel.SubItems.Add(dcbi);
                        rel = dcbi;
                    }
                    else
                    {
                        DriveInfo j = new DriveInfo(i.LocalPath);

                        foreach (CrumbBarItem cbi in mMyComputer.SubItems)
                        {
                            // Drive names compare case-insensitively, so "c:\x" matches the "C:\"
                            // item.
                            if (((DriveInfo)cbi.Tag).Name.ToUpper() == j.Name.ToUpper())
                            {
                                rel = cbi;
                                path = j.Name.Trim(Path.DirectorySeparatorChar);
                                break;
                            }
                        }
                    }

                    if (rel is null) return;

                    foreach (String item in items)
                    {
                        fold = item.Trim('\\');
                        if (fold != "")
                        {
                            // Segments naming the current host or drive are skipped, e.g.
                            // "C:\Windows\System32" splits to "C:", "Windows", "System32"; "C:" is
                            // skipped and items for C:\Windows and C:\Windows\System32 follow.
                            if (!(rel.Tag.GetType() == typeof(String) && rel.Tag.ToString().ToUpper() == item.ToUpper()))
                            {
                                if (!(rel.Tag.GetType() == typeof(DriveInfo) && ((DriveInfo)rel.Tag).Name.Trim('\\').ToUpper() == item.ToUpper()))
                                {
                                    path = path + Path.DirectorySeparatorChar + fold;
                                    dcbi = new CrumbBarItem();
                                    dcbi.Tag = new DirectoryInfo(path);
                                    dcbi.Text = fold;
                                    dcbi.Image = objDPIHelper.GetImageResource(ref rm, "folder");
                                    rel.SubItems.Add(dcbi);
                                    rel = dcbi;
                                }
                            }
                        }
                    }
                    if (!(rel is null)) crumbBar1.SelectedItem = rel;
                }
            }
            else
                crumbBar1.SelectedItem = mMyComputer;
        }

        private void txtPath_PreviewKeyDown(object sender, PreviewKeyDownEventArgs e)
        {
            // Enter commits the typed path the same way a double-click does.
            if (e.KeyCode == Keys.Return || e.KeyCode == Keys.Return)
            {
                txtPath_DoubleClick(sender, new EventArgs());
            }
        }

        private void crumbBar1_Click(object sender, EventArgs e)
        {
            // A click that just changed the selection, or came while a popup flag is set, is
            // consumed; any other click toggles to the text box.
            if (mSelectionChanged || mPopupActivated)
            {
                mSelectionChanged = false;
                return;
            }
            crumbBar1_DoubleClick(sender, e);
        }
    }
}
