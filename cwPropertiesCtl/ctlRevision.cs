/*
 * Shows a design revision's details in a panel of read-only text fields laid out by
 * ctlPropertiesBase. The constructor builds one row per field and hides Apply. LoadUDT fills every
 * row between BeginLoad and EndLoad, so loading never marks the panel dirty. A null revision fills
 * the rows from a fresh clsRevision, and LoadUDT then returns false.
 */
using cwUDTDEF;
using System.Globalization;
using System.Windows.Forms;

namespace cwPropertiesCtl
{
    /// <summary>
    /// Properties of a revision of a design: when and by whom it was made, its state, and the notes of
    /// the change and of the answer to it. Nothing here is edited.
    /// </summary>
    public class ctlRevision : ctlPropertiesBase
    {
        internal readonly TextBox txtID, txtDate, txtOwner, txtStatus, txtFile, txtSynchronised, txtChangedBy,
            txtChangeSystem, txtChangeDate, txtChangeNote, txtResponseBy, txtResponseDate, txtResponseNote;

        public ctlRevision()
        {
            // A null image name leaves the caption picture empty.
            SetCaption("Revision", null);
            txtID = AddText("Revision", false);
            txtDate = AddText("Date", false);
            txtOwner = AddText("Made by", false);
            txtStatus = AddText("Status", false);
            txtFile = AddText("ECAD file", false);
            txtSynchronised = AddText("Synchronised", false);
            txtChangedBy = AddText("Changed by", false);
            txtChangeSystem = AddText("Changed in", false);
            txtChangeDate = AddText("Change date", false);
            txtChangeNote = AddText("Change note", false);
            txtResponseBy = AddText("Answered by", false);
            txtResponseDate = AddText("Answer date", false);
            txtResponseNote = AddText("Answer note", false);
            // No field is editable, so Apply would have nothing to write; Close stays unless the
            // display mode hides the whole button row.
            btnApply.Visible = false;
        }

        /// <summary>Shows a revision; False when there is none.</summary>
        public bool LoadUDT(clsRevision RevisionIn, byte DisplayMode = clsECADRevisions.DisplayMode.ALL)
        {
            SetButtonsForDisplayMode(DisplayMode);
            BeginLoad();
            clsRevision r = RevisionIn ?? new clsRevision();
            txtID.Text = r.RevisionID.ToString(CultureInfo.CurrentCulture);
            txtDate.Text = r.Timestamp.ToString(CultureInfo.CurrentCulture);
            // EnumName picks the first declared name when one value has several names.
            txtOwner.Text = EnumName(r.Owner);
            txtStatus.Text = EnumName(r.GetRevisionStatus());
            txtFile.Text = r.ECADFilePath;
            txtSynchronised.Text = r.synchronised ? "Yes" : "No";
            txtChangedBy.Text = r.EDMDChangedBy;
            txtChangeSystem.Text = r.EDMDChangeSystem;
            // A date still at its default value shows as an empty field instead of that default
            // date.
            txtChangeDate.Text = r.EDMDChangedDate == default(System.DateTime) ? "" : r.EDMDChangedDate.ToString(CultureInfo.CurrentCulture);
            txtChangeNote.Text = r.EDMDChangeNote;
            txtResponseBy.Text = r.EDMDResponseBy;
            txtResponseDate.Text = r.EDMDResponseDate == default(System.DateTime) ? "" : r.EDMDResponseDate.ToString(CultureInfo.CurrentCulture);
            txtResponseNote.Text = r.EDMDResponseNote;
            EndLoad();
            return RevisionIn != null;
        }
    }
}
