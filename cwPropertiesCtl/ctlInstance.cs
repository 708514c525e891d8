using cwUDTDEF;
using System.Windows.Forms;

namespace cwPropertiesCtl
{
    public delegate void InstanceRecalculatedEventHandler(bool RefDesChanged);
    public delegate void ClearSelectedInstancesEventHandler();

    /// <summary>
    /// Properties of one placement of a component: the component it places, its reference designator,
    /// position, rotation and side, which can be edited, and its layer, owner and placement state.
    /// </summary>
    public class ctlInstance : ctlPropertiesBase
    {
        /// <summary>
        /// Raised after edits were written, with True when the reference designator changed; stands in
        /// for the panels' Recalculated, which this panel does not raise.
        /// </summary>
        public new event InstanceRecalculatedEventHandler Recalculated;
        /// <summary>Raised on a load that asks for it, so the board window drops its selected instances.</summary>
        public event ClearSelectedInstancesEventHandler ClearSelectedInstances;
        /// <summary>Raised when the user changes a field.</summary>
        public event FieldChangedEventHandler FieldChanged;

        private clsInstance objInstance;
        internal readonly TextBox txtComponent, txtPartNumber, txtRefDes, txtX, txtY, txtRotation, txtLayer, txtOwner, txtPlacement;
        internal readonly ComboBox cboSide;

        public ctlInstance()
        {
            SetCaption("Placed component", "i_cwcptinstance");
            txtComponent = AddText("Component", false);
            txtPartNumber = AddText("Part number", false);
            txtRefDes = AddText("Reference designator", true);
            txtX = AddText("X", true);
            txtY = AddText("Y", true);
            txtRotation = AddText("Rotation (degrees)", true);
            cboSide = AddList("Side", true, "Bottom", "Top");
            txtLayer = AddText("Layer", false);
            txtOwner = AddText("Owner", false);
            txtPlacement = AddText("Placement", false);
        }

        /// <summary>
        /// Shows instance InstIndex of component CptIndex of the revision's board, locked when ReadOnlyIn.
        /// With ClearSelection the board window is told to drop its selected instances. False when there
        /// is no such instance.
        /// </summary>
        public bool LoadObjECAD(clsRevision RevisionIn, int CptIndex, int InstIndex, bool ReadOnlyIn, bool ClearSelection, byte DisplayMode = clsECADRevisions.DisplayMode.ALL)
        {
            clsBoard board = FirstBoard(RevisionIn);
            clsComponent component = ItemAt(board == null ? null : board.Components, CptIndex);
            objInstance = ItemAt(component == null ? null : component.Instances, InstIndex);
            SetButtonsForDisplayMode(DisplayMode);
            SetCaption("Placed component", objInstance != null && objInstance.isMechComp ? "i_cwmechanicalcptinstance" : "i_cwcptinstance");
            BeginLoad();
            clsInstance i = objInstance ?? new clsInstance();
            txtComponent.Text = component == null ? "" : component.Name;
            txtPartNumber.Text = component == null ? "" : component.PartNumber;
            txtRefDes.Text = i.RefDes;
            txtX.Text = Num(i.Xpos);
            txtY.Text = Num(i.Ypos);
            txtRotation.Text = Num(i.Rotation);
            cboSide.SelectedIndex = i.OnTop ? 1 : 0;
            txtLayer.Text = LayerName(RevisionIn == null ? null : RevisionIn.objECAD, i.Layer);
            txtOwner.Text = OwnerName(i.Owner);
            txtPlacement.Text = i.Placement == clsInstance.InstancePlacement.Unknown ? "" : EnumName(i.Placement);
            EndLoad();
            SetReadOnly(ReadOnlyIn);
            if (ClearSelection)
                ClearSelectedInstances?.Invoke();
            return objInstance != null;
        }

        private static string OwnerName(clsInstance.InstanceOwner Owner)
        {
            switch (Owner)
            {
                case clsInstance.InstanceOwner.ECAD: return "ECAD";
                case clsInstance.InstanceOwner.MCAD: return "MCAD";
                case clsInstance.InstanceOwner.COMMON: return "ECAD and MCAD";
                case clsInstance.InstanceOwner.EDMD: return "EDMD";
                default: return "";
            }
        }

        /// <summary>Writes the fields into the instance shown; with Recalculate, Recalculated follows.</summary>
        public void UpdateObjECAD(bool Recalculate)
        {
            if (objInstance == null)
                return;
            bool refDesChanged = WriteFields();
            if (Recalculate)
                Recalculated?.Invoke(refDesChanged);
        }

        /// <summary>Writes the user's edits into the instance shown, then raises Recalculated.</summary>
        public void SaveObjECAD()
        {
            if (objInstance == null || !IsDirty)
                return;
            Recalculated?.Invoke(WriteFields());
        }

        protected override void ApplyChanges()
        {
            SaveObjECAD();
        }

        protected override void OnFieldChanged()
        {
            FieldChanged?.Invoke();
        }

        /// <summary>Writes the fields; True when the reference designator changed.</summary>
        private bool WriteFields()
        {
            bool refDesChanged = objInstance.RefDes != txtRefDes.Text;
            objInstance.RefDes = txtRefDes.Text;
            objInstance.Xpos = ReadNum(txtX, objInstance.Xpos);
            objInstance.Ypos = ReadNum(txtY, objInstance.Ypos);
            objInstance.Rotation = ReadNum(txtRotation, objInstance.Rotation);
            objInstance.OnTop = cboSide.SelectedIndex == 1;
            ClearDirty();
            return refDesChanged;
        }
    }
}
