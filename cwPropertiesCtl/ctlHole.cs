using cwUDTDEF;
using System.Windows.Forms;

namespace cwPropertiesCtl
{
    public delegate void UpdateHoleNameEventHandler();

    /// <summary>
    /// Properties of a plated or non-plated hole: its name, size, type, position, owner and the part it
    /// belongs to. Name, size, type and position can be edited.
    /// </summary>
    public class ctlHole : ctlPropertiesBase
    {
        /// <summary>Raised when a save changed the hole's name, so the tree shows the new one.</summary>
        public event UpdateHoleNameEventHandler UpdateHoleName;

        private clsHole objHole;
        internal readonly TextBox txtName, txtID, txtDiameter, txtPlated, txtX, txtY, txtOwner, txtPart, txtFeature;
        internal readonly ComboBox cboType;

        public ctlHole()
        {
            SetCaption("Hole", "i_cwplatedhole");
            txtName = AddText("Name", true);
            txtID = AddText("ID", false);
            txtDiameter = AddText("Diameter", true);
            // Item i is clsHole.enmHoleType value i.
            cboType = AddList("Hole type", true, "Undefined", "Hole", "Via", "Pin", "Tooling", "Mounting", "Non-plated", "Cutout");
            txtPlated = AddText("Plated", false);
            txtX = AddText("X", true);
            txtY = AddText("Y", true);
            txtOwner = AddText("Owner", false);
            txtPart = AddText("Associated part", false);
            txtFeature = AddText("CAD feature", false);
        }

        /// <summary>Shows hole Index of the revision's plated or non-plated holes; False when there is none.</summary>
        public bool LoadUDT(clsRevision RevisionIn, int Index, bool Plated, byte DisplayMode = clsECADRevisions.DisplayMode.ALL)
        {
            clsBoard board = FirstBoard(RevisionIn);
            objHole = board == null ? null : ItemAt(Plated ? board.PlatedHoles : board.NonPlatedHoles, Index);
            SetButtonsForDisplayMode(DisplayMode);
            SetCaption(Plated ? "Plated hole" : "Non-plated hole", Plated ? "i_cwplatedhole" : "I_CWNonPlatedHole");
            BeginLoad();
            clsHole h = objHole ?? new clsHole();
            txtName.Text = h.customName ?? "";
            txtID.Text = h.ID;
            txtDiameter.Text = Num(ShapeDiameter(h.Shape));
            cboType.SelectedIndex = (int)h.HoleType;
            txtPlated.Text = h.Plated ? "Yes" : "No";
            txtX.Text = Num(h.Xpos);
            txtY.Text = Num(h.Ypos);
            txtOwner.Text = h.HoleOwner == clsHole.enmHoleOwner.ECAD ? "ECAD" : h.HoleOwner == clsHole.enmHoleOwner.MCAD ? "MCAD" : "";
            txtPart.Text = h.AssociatedPart;
            txtFeature.Text = h.ParentFeature;
            EndLoad();
            return objHole != null;
        }

        /// <summary>Writes the edits into the hole shown.</summary>
        public void SaveUDT()
        {
            SaveShown(objHole, objHole);
        }

        protected override void ApplyChanges()
        {
            SaveUDT();
        }

        protected override void Write()
        {
            string oldName = objHole.customName ?? "";
            objHole.customName = txtName.Text;
            double diameter = ReadNum(txtDiameter, ShapeDiameter(objHole.Shape));
            clsLineSegment circle = FirstCircle(objHole.Shape);
            if (circle != null && diameter > 0)
                circle.Diameter = diameter;
            if (cboType.SelectedIndex >= 0)
                objHole.HoleType = (clsHole.enmHoleType)cboType.SelectedIndex;
            objHole.Xpos = ReadNum(txtX, objHole.Xpos);
            objHole.Ypos = ReadNum(txtY, objHole.Ypos);
            ClearDirty();
            if (oldName != objHole.customName)
                UpdateHoleName?.Invoke();
        }
    }
}
