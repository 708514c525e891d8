using cwUDTDEF;
using System.Windows.Forms;
using ComponentType = cwUDTDEF.clsBaseComponent.ComponentType;

namespace cwPropertiesCtl
{
    /// <summary>
    /// Properties of a keep-in, keep-out, component group or other outline: its name, kind, routing
    /// layers, side, height, owner and area. Name, routing layers, side and height can be edited.
    /// </summary>
    public class ctlOutline : ctlPropertiesBase
    {
        private clsKeepout objKeepout;
        internal readonly TextBox txtName, txtID, txtKind, txtHeight, txtOwner, txtArea;
        internal readonly ComboBox cboLayers, cboSide;

        public ctlOutline()
        {
            SetCaption("Outline", "i_cwkeepout");
            txtName = AddText("Name", true);
            txtID = AddText("ID", false);
            txtKind = AddText("Kind", false);
            // Item i is clsKeepout.RoutingLayers value i.
            cboLayers = AddList("Routing layers", true, "None", "All", "Top", "Bottom", "Top and bottom", "Inner", "Components only", "Non-intersecting");
            cboSide = AddList("Side", true, "Bottom", "Top");
            txtHeight = AddText("Height", true);
            txtOwner = AddText("Owner", false);
            txtArea = AddText("Area", false);
        }

        /// <summary>
        /// The list of a board that holds outlines of a type. The add-in names component keep-outs by
        /// Keepout, the keep-ins by the insertion keep-out types and other outlines by RigidOutside.
        /// </summary>
        private static clsBaseComponent[] OutlinesOfType(clsBoard Board, ComponentType TypeIn)
        {
            if (Board == null)
                return null;
            switch (TypeIn)
            {
                case ComponentType.Keepout:
                    return Board.CompKeepOuts;
                case ComponentType.tdtComponentInsertionKeepOut:
                    return Board.CompKeepIns;
                case ComponentType.tdtRouteInsertionKeepOut:
                    return Board.RouteKeepIns;
                case ComponentType.tdtRigidOutside:
                    return Board.OtherOutlines;
            }
            clsBaseComponent[] list = Board.EntitiesOfType(TypeIn);
            // A type that is no outline gives the components.
            return list == Board.Components ? null : list;
        }

        /// <summary>Shows outline Index of a type on the revision's board; False when there is none.</summary>
        public bool LoadUDT(clsRevision RevisionIn, ComponentType TypeIn, int Index, byte DisplayMode = clsECADRevisions.DisplayMode.ALL)
        {
            objKeepout = ItemAt(OutlinesOfType(FirstBoard(RevisionIn), TypeIn), Index) as clsKeepout;
            SetButtonsForDisplayMode(DisplayMode);
            BeginLoad();
            clsKeepout k = objKeepout ?? new clsKeepout();
            SetCaption(KindName(k.TypeCode), k.TypeCode == "OO" || k.TypeCode == "CG" ? "i_cwoutline" : "i_cwkeepout");
            txtName.Text = k.Name;
            txtID.Text = k.ID;
            txtKind.Text = KindName(k.TypeCode);
            cboLayers.SelectedIndex = (int)k.RoutingLayerType;
            cboSide.SelectedIndex = k.OnTop ? 1 : 0;
            txtHeight.Text = Num(k.Height);
            txtOwner.Text = k.Owner == clsKeepout.KeepoutOwner.ECAD ? "ECAD" : k.Owner == clsKeepout.KeepoutOwner.MCAD ? "MCAD" : "";
            txtArea.Text = Num(k.GetSurfaceArea(true));
            EndLoad();
            return objKeepout != null;
        }

        /// <summary>
        /// Writes the edits into outline Index of a kind in TargetIn when that is the outline shown.
        /// RevisionType is 1 when TargetIn is an earlier revision than the latest; only a save into the
        /// latest redraws.
        /// </summary>
        public void SaveUDT(clsRevision TargetIn, clsPropertiesCB.eCADCompType TypeIn, int Index, int RevisionType = 0)
        {
            clsBoard board = FirstBoard(TargetIn);
            SaveShown(objKeepout, board == null ? null : ItemAt(board.EntitiesOfNode(TypeIn.ToString()), Index), RevisionType);
        }

        protected override void ApplyChanges()
        {
            SaveShown(objKeepout, objKeepout);
        }

        protected override void Write()
        {
            objKeepout.Name = txtName.Text;
            if (cboLayers.SelectedIndex >= 0)
                objKeepout.RoutingLayerType = (clsKeepout.RoutingLayers)cboLayers.SelectedIndex;
            objKeepout.OnTop = cboSide.SelectedIndex == 1;
            objKeepout.Height = ReadNum(txtHeight, objKeepout.Height);
            ClearDirty();
        }

        /// <summary>Name of the kind of outline with a two-letter code (clsKeepout.TypeCode).</summary>
        internal static string KindName(string TypeCode)
        {
            switch (TypeCode)
            {
                case "CK": return "Component keep-out";
                case "CI": return "Component keep-in";
                case "RK": return "Route keep-out";
                case "RI": return "Route keep-in";
                case "VK": return "Via keep-out";
                case "TK": return "Trace keep-out";
                case "PK": return "Test point keep-out";
                case "SK": return "Silkscreen keep-out";
                case "HK": return "Hole keep-out";
                case "SM": return "Solder mask keep-out";
                case "CG": return "Component group";
                case "OO": return "Other outline";
                default: return "Outline";
            }
        }
    }
}
