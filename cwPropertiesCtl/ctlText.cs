using cwUDTDEF;
using System.Windows.Forms;

namespace cwPropertiesCtl
{
    /// <summary>
    /// Properties of a text note (silkscreen annotation): its text, font, size and placement, all of
    /// which can be edited.
    /// </summary>
    public class ctlText : ctlPropertiesBase
    {
        private clsNote objNote;
        internal readonly TextBox txtText, txtFont, txtHeight, txtLength, txtX, txtY, txtRotation;
        internal readonly ComboBox cboSide;

        public ctlText()
        {
            SetCaption("Text", "i_cwtext");
            txtText = AddText("Text", true);
            txtFont = AddText("Font", true);
            txtHeight = AddText("Text height", true);
            txtLength = AddText("Text length", true);
            txtX = AddText("X", true);
            txtY = AddText("Y", true);
            txtRotation = AddText("Rotation (degrees)", true);
            cboSide = AddList("Side", true, "Bottom", "Top");
        }

        /// <summary>Shows note Index of the revision's board; False when there is none.</summary>
        public bool LoadUDT(clsRevision RevisionIn, int Index, byte DisplayMode = clsECADRevisions.DisplayMode.ALL)
        {
            clsBoard board = FirstBoard(RevisionIn);
            objNote = ItemAt(board == null ? null : board.Notes, Index);
            SetButtonsForDisplayMode(DisplayMode);
            BeginLoad();
            clsNote n = objNote ?? new clsNote();
            txtText.Text = n.Text;
            txtFont.Text = n.Font;
            txtHeight.Text = Num(n.Height);
            txtLength.Text = Num(n.Length);
            txtX.Text = Num(n.Xpos);
            txtY.Text = Num(n.Ypos);
            txtRotation.Text = Num(n.Rotation);
            cboSide.SelectedIndex = n.OnTop ? 1 : 0;
            EndLoad();
            return objNote != null;
        }

        /// <summary>
        /// Writes the edits into note Index of TargetIn when that is the note shown. RevisionType is 1
        /// when TargetIn is an earlier revision than the latest; only a save into the latest redraws.
        /// </summary>
        public void SaveUDT(clsRevision TargetIn, int Index, int RevisionType = 0)
        {
            clsBoard board = FirstBoard(TargetIn);
            SaveShown(objNote, ItemAt(board == null ? null : board.Notes, Index), RevisionType);
        }

        protected override void ApplyChanges()
        {
            SaveShown(objNote, objNote);
        }

        protected override void Write()
        {
            objNote.Text = txtText.Text;
            objNote.Font = txtFont.Text;
            objNote.Height = ReadNum(txtHeight, objNote.Height);
            objNote.Length = ReadNum(txtLength, objNote.Length);
            objNote.Xpos = ReadNum(txtX, objNote.Xpos);
            objNote.Ypos = ReadNum(txtY, objNote.Ypos);
            objNote.Rotation = ReadNum(txtRotation, objNote.Rotation);
            objNote.OnTop = cboSide.SelectedIndex == 1;
            ClearDirty();
        }
    }
}
