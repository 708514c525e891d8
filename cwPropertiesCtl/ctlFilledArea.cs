using cwUDTDEF;
using System.Windows.Forms;

namespace cwPropertiesCtl
{
    /// <summary>
    /// Properties of a filled area: its name, layer, area, thickness and side. Name and thickness can be
    /// edited.
    /// </summary>
    public class ctlFilledArea : ctlPropertiesBase
    {
        private clsFilledArea objArea;
        internal readonly TextBox txtName, txtID, txtLayer, txtArea, txtHeight, txtSide;

        public ctlFilledArea()
        {
            SetCaption("Filled area", "i_cwfilledarea");
            txtName = AddText("Name", true);
            txtID = AddText("ID", false);
            txtLayer = AddText("Layer", false);
            txtArea = AddText("Area", false);
            txtHeight = AddText("Thickness", true);
            txtSide = AddText("Side", false);
        }

        /// <summary>Shows filled area Index of the revision's board; False when there is none.</summary>
        public bool LoadUDT(clsRevision RevisionIn, int Index, byte DisplayMode = clsECADRevisions.DisplayMode.ALL)
        {
            clsBoard board = FirstBoard(RevisionIn);
            objArea = ItemAt(board == null ? null : board.FilledAreas, Index);
            SetButtonsForDisplayMode(DisplayMode);
            BeginLoad();
            clsFilledArea a = objArea ?? new clsFilledArea();
            txtName.Text = a.Name;
            txtID.Text = a.ID;
            txtLayer.Text = LayerName(RevisionIn == null ? null : RevisionIn.objECAD, a.Shape.layer);
            txtArea.Text = Num(a.GetSurfaceArea(true));
            txtHeight.Text = Num(a.Height);
            txtSide.Text = Side(a.OnTop);
            EndLoad();
            return objArea != null;
        }

        /// <summary>
        /// Writes the edits into filled area Index of TargetIn when that is the area shown. RevisionType
        /// is 1 when TargetIn is an earlier revision than the latest; only a save into the latest redraws.
        /// </summary>
        public void SaveUDT(clsRevision TargetIn, int Index, int RevisionType = 0)
        {
            clsBoard board = FirstBoard(TargetIn);
            SaveShown(objArea, ItemAt(board == null ? null : board.FilledAreas, Index), RevisionType);
        }

        protected override void ApplyChanges()
        {
            SaveShown(objArea, objArea);
        }

        protected override void Write()
        {
            objArea.Name = txtName.Text;
            objArea.Height = ReadNum(txtHeight, objArea.Height);
            ClearDirty();
        }
    }
}
