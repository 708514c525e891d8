using cwUDTDEF;
using System.Windows.Forms;

namespace cwPropertiesCtl
{
    /// <summary>
    /// Properties of a layer of the stack: its name, type, thickness, bounds, copper cover and
    /// visibility. Name, thickness, copper cover and visibility can be edited.
    /// </summary>
    public class ctlLayer : ctlPropertiesBase
    {
        private clsLayer objLayer;
        internal readonly TextBox txtName, txtNumber, txtType, txtHeight, txtLower, txtUpper, txtConductive;
        internal readonly CheckBox chkVisible;

        public ctlLayer()
        {
            SetCaption("Layer", "i_cwlayer");
            txtName = AddText("Name", true);
            txtNumber = AddText("Number", false);
            txtType = AddText("Type", false);
            txtHeight = AddText("Thickness", true);
            txtLower = AddText("Lower bound", false);
            txtUpper = AddText("Upper bound", false);
            txtConductive = AddText("Copper cover (%)", true);
            chkVisible = AddCheck("Visible", true);
        }

        private static clsLayer LayerAt(clsRevision RevisionIn, int Index)
        {
            return RevisionIn == null || RevisionIn.objECAD == null ? null : ItemAt(RevisionIn.objECAD.Layers, Index);
        }

        /// <summary>Shows layer Index of the revision's design; False when there is none.</summary>
        public bool LoadUDT(clsRevision RevisionIn, int Index, byte DisplayMode = clsECADRevisions.DisplayMode.ALL)
        {
            objLayer = LayerAt(RevisionIn, Index);
            SetButtonsForDisplayMode(DisplayMode);
            SetCaption("Layer", objLayer != null && !objLayer.visible ? "i_cwlayershidden" : "i_cwlayer");
            BeginLoad();
            clsLayer l = objLayer ?? new clsLayer();
            txtName.Text = l.name;
            txtNumber.Text = l.number.ToString();
            txtType.Text = EnumName(l.type);
            txtHeight.Text = Num(l.height);
            txtLower.Text = Num(l.lowerBound);
            txtUpper.Text = Num(l.upperBound);
            txtConductive.Text = Num(l.conductivePercentage);
            chkVisible.Checked = l.visible;
            EndLoad();
            return objLayer != null;
        }

        /// <summary>
        /// Writes the edits into layer Index of TargetIn when that is the layer shown and marks it
        /// changed. RevisionType is 1 when TargetIn is an earlier revision than the latest; only a save
        /// into the latest raises Recalculated.
        /// </summary>
        public void SaveUDT(clsRevision TargetIn, int Index, int RevisionType = 0)
        {
            SaveShown(objLayer, LayerAt(TargetIn, Index), RevisionType);
        }

        protected override void ApplyChanges()
        {
            SaveShown(objLayer, objLayer);
        }

        protected override void Write()
        {
            objLayer.name = txtName.Text;
            objLayer.height = ReadNum(txtHeight, objLayer.height);
            objLayer.conductivePercentage = ReadNum(txtConductive, objLayer.conductivePercentage);
            objLayer.visible = chkVisible.Checked;
            objLayer.Changed = true;
            ClearDirty();
        }
    }
}
