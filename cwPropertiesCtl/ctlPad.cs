using cwUDTDEF;
using System.Windows.Forms;

namespace cwPropertiesCtl
{
    /// <summary>
    /// Properties of a pad: its name, pin, layer and placement. Name and placement can be edited.
    /// </summary>
    public class ctlPad : ctlPropertiesBase
    {
        private clsPad objPad;
        internal readonly TextBox txtName, txtID, txtPin, txtLayer, txtX, txtY, txtRotation;
        internal readonly ComboBox cboSide;

        public ctlPad()
        {
            SetCaption("Pad", "i_cwpad");
            txtName = AddText("Name", true);
            txtID = AddText("ID", false);
            txtPin = AddText("Pin", false);
            txtLayer = AddText("Layer", false);
            txtX = AddText("X", true);
            txtY = AddText("Y", true);
            txtRotation = AddText("Rotation (degrees)", true);
            cboSide = AddList("Side", true, "Bottom", "Top");
        }

        /// <summary>Shows pad Index of the revision's board; False when there is none.</summary>
        public bool LoadUDT(clsRevision RevisionIn, int Index, byte DisplayMode = clsECADRevisions.DisplayMode.ALL)
        {
            clsBoard board = FirstBoard(RevisionIn);
            objPad = ItemAt(board == null ? null : board.Pads, Index);
            SetButtonsForDisplayMode(DisplayMode);
            BeginLoad();
            clsPad p = objPad ?? new clsPad();
            txtName.Text = p.Name;
            txtID.Text = p.ID;
            txtPin.Text = p.AssPinID;
            txtLayer.Text = LayerName(RevisionIn == null ? null : RevisionIn.objECAD, p.Shape.layer);
            txtX.Text = Num(p.Xpos);
            txtY.Text = Num(p.Ypos);
            txtRotation.Text = Num(p.Rotation);
            cboSide.SelectedIndex = p.OnTop ? 1 : 0;
            EndLoad();
            return objPad != null;
        }

        /// <summary>
        /// Writes the edits into pad Index of TargetIn when that is the pad shown. RevisionType is 1 when
        /// TargetIn is an earlier revision than the latest; only a save into the latest redraws the board.
        /// </summary>
        public void SaveUDT(clsRevision TargetIn, int Index, int RevisionType = 0)
        {
            clsBoard board = FirstBoard(TargetIn);
            SaveShown(objPad, ItemAt(board == null ? null : board.Pads, Index), RevisionType);
        }

        protected override void ApplyChanges()
        {
            SaveShown(objPad, objPad);
        }

        protected override void Write()
        {
            objPad.Name = txtName.Text;
            objPad.Xpos = ReadNum(txtX, objPad.Xpos);
            objPad.Ypos = ReadNum(txtY, objPad.Ypos);
            objPad.Rotation = ReadNum(txtRotation, objPad.Rotation);
            objPad.OnTop = cboSide.SelectedIndex == 1;
            ClearDirty();
        }
    }
}
