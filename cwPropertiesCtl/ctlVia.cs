using cwUDTDEF;
using System.Windows.Forms;

namespace cwPropertiesCtl
{
    /// <summary>
    /// Properties of a via: its name, position, drill size and the layers it joins. Name and position
    /// can be edited.
    /// </summary>
    public class ctlVia : ctlPropertiesBase
    {
        private clsVia objVia;
        internal readonly TextBox txtName, txtID, txtX, txtY, txtDiameter, txtFromLayer, txtToLayer, txtHeight;

        public ctlVia()
        {
            SetCaption("Via", "i_cwvias");
            txtName = AddText("Name", true);
            txtID = AddText("ID", false);
            txtX = AddText("X", true);
            txtY = AddText("Y", true);
            txtDiameter = AddText("Diameter", false);
            txtFromLayer = AddText("From layer", false);
            txtToLayer = AddText("To layer", false);
            txtHeight = AddText("Height", false);
        }

        /// <summary>Shows via Index of the revision's board; False when there is none.</summary>
        public bool LoadUDT(clsRevision RevisionIn, int Index, byte DisplayMode = clsECADRevisions.DisplayMode.ALL)
        {
            clsBoard board = FirstBoard(RevisionIn);
            clsUDTDEF design = RevisionIn == null ? null : RevisionIn.objECAD;
            objVia = ItemAt(board == null ? null : board.Vias, Index);
            SetButtonsForDisplayMode(DisplayMode);
            BeginLoad();
            clsVia v = objVia ?? new clsVia();
            int fromLayer = 0, toLayer = 0;
            foreach (clsExtrusion ext in v.Shape.Extrusions)
            {
                if (ext == null)
                    continue;
                fromLayer = ext.zMinLayer;
                toLayer = ext.zMaxLayer;
                break;
            }
            txtName.Text = v.Name;
            txtID.Text = v.ID;
            txtX.Text = Num(v.Xpos);
            txtY.Text = Num(v.Ypos);
            txtDiameter.Text = Num(ShapeDiameter(v.Shape));
            txtFromLayer.Text = LayerName(design, fromLayer);
            txtToLayer.Text = LayerName(design, toLayer);
            txtHeight.Text = Num(v.Shape.Height);
            EndLoad();
            return objVia != null;
        }

        /// <summary>
        /// Writes the edits into via Index of TargetIn when that is the via shown. RevisionType is 1 when
        /// TargetIn is an earlier revision than the latest; only a save into the latest redraws.
        /// </summary>
        public void SaveUDT(clsRevision TargetIn, int Index, int RevisionType = 0)
        {
            clsBoard board = FirstBoard(TargetIn);
            SaveShown(objVia, ItemAt(board == null ? null : board.Vias, Index), RevisionType);
        }

        protected override void ApplyChanges()
        {
            SaveShown(objVia, objVia);
        }

        protected override void Write()
        {
            objVia.Name = txtName.Text;
            objVia.Xpos = ReadNum(txtX, objVia.Xpos);
            objVia.Ypos = ReadNum(txtY, objVia.Ypos);
            ClearDirty();
        }
    }
}
