using cwUDTDEF;
using System.Windows.Forms;

namespace cwPropertiesCtl
{
    /// <summary>
    /// Properties of the ECAD file a design was read from: its paths, format, units, the program that
    /// wrote it and how many revisions it has. Board name and title can be edited.
    /// </summary>
    public class ctlFileInfo : ctlPropertiesBase
    {
        private clsECADRevisions objRevisions;
        internal readonly TextBox txtFile, txtLibrary, txtFormat, txtUnits, txtBoardName, txtTitle, txtVersion,
            txtApplication, txtVendor, txtCreated, txtRevisions;

        public ctlFileInfo()
        {
            SetCaption("File information", null);
            txtFile = AddText("ECAD file", false);
            txtLibrary = AddText("Library file", false);
            txtFormat = AddText("Format", false);
            txtUnits = AddText("Units", false);
            txtBoardName = AddText("Board name", true);
            txtTitle = AddText("Title", true);
            txtVersion = AddText("File version", false);
            txtApplication = AddText("Written by", false);
            txtVendor = AddText("Vendor", false);
            txtCreated = AddText("Created", false);
            txtRevisions = AddText("Revisions", false);
        }

        /// <summary>Shows the file data of a design; False when there is none.</summary>
        public bool LoadUDT(clsECADRevisions RevisionsIn, byte DisplayMode = clsECADRevisions.DisplayMode.ALL)
        {
            objRevisions = RevisionsIn;
            SetButtonsForDisplayMode(DisplayMode);
            BeginLoad();
            clsECADRevisions r = objRevisions ?? new clsECADRevisions();
            txtFile.Text = r.ECADFilePath;
            txtLibrary.Text = r.ECADLibraryFilePath;
            txtFormat.Text = EnumName(r.SourceFormat);
            txtUnits.Text = UnitName(r.Units);
            txtBoardName.Text = r.BoardName;
            txtTitle.Text = r.Title;
            txtVersion.Text = r.BoardFileVersion.ToString();
            txtApplication.Text = (r.SourceAppName + " " + r.SourceAppVersion).Trim();
            txtVendor.Text = r.SourceAppVendor;
            txtCreated.Text = r.objECAD == null ? "" : r.objECAD.CreationDate;
            txtRevisions.Text = r.nRevisions.ToString();
            EndLoad();
            return objRevisions != null;
        }

        /// <summary>
        /// Writes the edits into the design shown. RevisionType is 1 when an earlier revision than the
        /// latest is selected; only a save for the latest raises Recalculated.
        /// </summary>
        public void SaveUDT(clsECADRevisions RevisionsIn, int RevisionType = 0)
        {
            SaveShown(objRevisions, RevisionsIn, RevisionType);
        }

        protected override void Write()
        {
            objRevisions.BoardName = txtBoardName.Text;
            objRevisions.Title = txtTitle.Text;
            ClearDirty();
        }

        private static string UnitName(clsECADRevisions.IDFUnits Units)
        {
            switch (Units)
            {
                case clsECADRevisions.IDFUnits.MM: return "mm";
                case clsECADRevisions.IDFUnits.thou: return "thou";
                case clsECADRevisions.IDFUnits.Inch: return "inch";
                case clsECADRevisions.IDFUnits.micron: return "micron";
                case clsECADRevisions.IDFUnits.tenThousandInch: return "1/10000 inch";
                default: return Units.ToString();
            }
        }

        protected override void ApplyChanges()
        {
            SaveUDT(objRevisions);
        }
    }
}
