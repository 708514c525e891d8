using cwUDTDEF;
using System.Windows.Forms;

namespace cwPropertiesCtl
{
    public delegate void SendMessageEventHandler(string MessageText, byte Type);

    /// <summary>
    /// Properties of the board of a revision: its name, part number and thickness, which can be edited,
    /// and how many items of each kind it holds.
    /// </summary>
    public class ctlBoard : ctlPropertiesBase
    {
        /// <summary>A message for the status bar: Type 1 is a warning, 2 an error.</summary>
        public event SendMessageEventHandler SendMessage;

        private clsBoard objBoard;
        private clsRevision objRevision;
        internal readonly TextBox txtName, txtPartNumber, txtHeight, txtPanel, txtComponents, txtInstances,
            txtPlated, txtNonPlated, txtKeepouts, txtTraces, txtPads, txtVias, txtAreas, txtNotes;

        public ctlBoard()
        {
            SetCaption("Board", "i_cwoutline");
            txtName = AddText("Name", true);
            txtPartNumber = AddText("Part number", true);
            txtHeight = AddText("Thickness", true);
            txtPanel = AddText("Panel", false);
            txtComponents = AddText("Components", false);
            txtInstances = AddText("Placed components", false);
            txtPlated = AddText("Plated holes", false);
            txtNonPlated = AddText("Non-plated holes", false);
            txtKeepouts = AddText("Keep-ins and keep-outs", false);
            txtTraces = AddText("Traces", false);
            txtPads = AddText("Pads", false);
            txtVias = AddText("Vias", false);
            txtAreas = AddText("Filled areas", false);
            txtNotes = AddText("Notes", false);
        }

        /// <summary>Shows the board of a revision, locked when ReadOnlyIn; False when there is none.</summary>
        public bool LoadObjECAD(clsRevision RevisionIn, bool ReadOnlyIn, byte DisplayMode = clsECADRevisions.DisplayMode.ALL)
        {
            objBoard = FirstBoard(RevisionIn);
            objRevision = RevisionIn;
            SetButtonsForDisplayMode(DisplayMode);
            BeginLoad();
            clsBoard b = objBoard ?? new clsBoard();
            txtName.Text = b.Name;
            txtPartNumber.Text = b.PartNumber;
            txtHeight.Text = Num(b.Height);
            txtPanel.Text = b.IsPanel ? "Yes" : "No";
            txtComponents.Text = b.nComponents.ToString();
            txtInstances.Text = b.nComponentInstances().ToString();
            txtPlated.Text = b.nPlatedHoles.ToString();
            txtNonPlated.Text = b.nNonPlatedHoles.ToString();
            txtKeepouts.Text = b.nKeepouts.ToString();
            txtTraces.Text = b.nTraces.ToString();
            txtPads.Text = b.nPads.ToString();
            txtVias.Text = b.nVias.ToString();
            txtAreas.Text = b.nFilledAreas.ToString();
            txtNotes.Text = b.nNotes.ToString();
            EndLoad();
            SetReadOnly(ReadOnlyIn);
            return objBoard != null;
        }

        /// <summary>
        /// Writes the edits into the board of TargetIn when that is the board shown. ExtrudeID (counted
        /// from 1) names the outline selected in the tree, which takes the new thickness too; 0 for the
        /// board itself. With Recalculate the board is redrawn, unless TargetIn is an earlier revision
        /// than the latest (RevisionType 1).
        /// </summary>
        public void SaveObjECAD(clsRevision TargetIn, int ExtrudeID, bool Recalculate, int RevisionType = 0)
        {
            if (objBoard == null || !IsDirty || FirstBoard(TargetIn) != objBoard)
                return;
            double thickness = ReadNum(txtHeight, -1);
            if (thickness <= 0)
            {
                SendMessage?.Invoke("The board thickness must be a number greater than 0.", 2);
                return;
            }
            objBoard.Name = txtName.Text;
            objBoard.PartNumber = txtPartNumber.Text;
            objBoard.Height = thickness;
            clsExtrusion outline = ItemAt(objBoard.Shape.Extrusions, ExtrudeID - 1);
            if (outline != null)
                outline.zMax = outline.zMin + thickness;
            ClearDirty();
            SendMessage?.Invoke("", 0);
            if (Recalculate && RevisionType == 0)
                RaiseRecalculated();
        }

        protected override void ApplyChanges()
        {
            SaveObjECAD(objRevision, 0, true);
        }
    }
}
