using cwUDTDEF;
using System.Windows.Forms;

namespace cwPropertiesCtl
{
    /// <summary>
    /// Properties of a trace: its name, layer, width, length and thickness. Name, width and thickness
    /// can be edited.
    /// </summary>
    public class ctlTrace : ctlPropertiesBase
    {
        private clsTrace objTrace;
        internal readonly TextBox txtName, txtID, txtLayer, txtWidth, txtLength, txtSegments, txtHeight;

        public ctlTrace()
        {
            SetCaption("Trace", "i_cwtrace");
            txtName = AddText("Name", true);
            txtID = AddText("ID", false);
            txtLayer = AddText("Layer", false);
            txtWidth = AddText("Width", true);
            txtLength = AddText("Length", false);
            txtSegments = AddText("Segments", false);
            txtHeight = AddText("Thickness", true);
        }

        /// <summary>Shows trace Index of the revision's board; False when there is none.</summary>
        public bool LoadUDT(clsRevision RevisionIn, int Index, byte DisplayMode = clsECADRevisions.DisplayMode.ALL)
        {
            clsBoard board = FirstBoard(RevisionIn);
            objTrace = ItemAt(board == null ? null : board.Traces, Index);
            SetButtonsForDisplayMode(DisplayMode);
            BeginLoad();
            clsTrace t = objTrace ?? new clsTrace();
            txtName.Text = t.Name;
            txtID.Text = t.ID;
            txtLayer.Text = LayerName(RevisionIn == null ? null : RevisionIn.objECAD, t.Shape.layer);
            txtWidth.Text = Num(LineWidth(t.Shape));
            txtLength.Text = Num(PathLength(t.Shape));
            txtSegments.Text = SegmentCount(t.Shape).ToString();
            txtHeight.Text = Num(t.Height);
            EndLoad();
            return objTrace != null;
        }

        /// <summary>
        /// Writes the edits into trace Index of TargetIn when that is the trace shown. RevisionType is 1
        /// when TargetIn is an earlier revision than the latest; only a save into the latest redraws.
        /// </summary>
        public void SaveUDT(clsRevision TargetIn, int Index, int RevisionType = 0)
        {
            clsBoard board = FirstBoard(TargetIn);
            SaveShown(objTrace, ItemAt(board == null ? null : board.Traces, Index), RevisionType);
        }

        protected override void ApplyChanges()
        {
            SaveShown(objTrace, objTrace);
        }

        protected override void Write()
        {
            objTrace.Name = txtName.Text;
            double width = ReadNum(txtWidth, LineWidth(objTrace.Shape));
            if (width != LineWidth(objTrace.Shape))
            {
                foreach (clsExtrusion ext in objTrace.Shape.Extrusions)
                {
                    if (ext == null)
                        continue;
                    ext.LineWidth = width;
                    ext.variableLineWidth = false;
                }
            }
            objTrace.Height = ReadNum(txtHeight, objTrace.Height);
            ClearDirty();
        }
    }
}
