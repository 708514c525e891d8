namespace cwUDTTree
{
    public partial class ctlUDTTree
    {
        /// <summary>
        /// Positions of the node pictures in ilTreeview, as InitializeComponent adds them.
        /// </summary>
        public enum enmImages
        {
            Board = 8,                              // I_CWPCB
            BoardDeleted = 6,                       // I_CWPCBNew: not built in the model
            BoardPlaced_NoHeight = 7,               // I_CWPCBWarning
            BoardAcceptedAll = 69,                  // I_CWPCBAccept
            BoardRejectedAll = 70,                  // I_CWPCBReject
            BoardExtrusion = 19,                    // I_CWOutline
            BoardIsFiltered = 20,                   // I_CWOutlineFiltered
            ExtrusionNew = 44,                      // I_CWOutlineAdded
            ExtrusionMoved = 45,                    // I_CWOutlineMoved
            ExtrusionChanged = ExtrusionMoved,
            BoardDeleteChild = 46,                  // I_CWOutlineRemoved
            ExtrusionAcceptedAll = 61,              // I_CWOutlineAccept
            ExtrusionRejectedAll = 62,              // I_CWOutlineReject

            Component = 1,                          // I_CWChip
            ComponentDeleted = 2,                   // I_CWComponentNew: not built in the model
            ComponentPlacedUnknown = 5,             // I_CWComponentWarning
            ComponentPlaced_NoHeight = ComponentPlacedUnknown,
            ComponentAllFiltered = 27,              // I_CWChipFiltered
            ComponentAllFiltered_UNKNOWN = 85,      // I_CWComponentNewFiltered
            ComponentAcceptedAll = 55,              // I_CWComponentAccept
            ComponentRejectedAll = 56,              // I_CWComponentReject
            Component3DPlaced = 75,                 // Mechanical_cpt
            Component3DDeleted = 78,                // I_CWMechanicalCptNew
            Component3DPlacedUnknown = 79,          // I_CWMechanicalCptWarning
            Component3DPlaced_NoHeight = Component3DPlacedUnknown,
            Component3DAllFiltered = 76,            // I_CWMechanicalCptFiltered
            Component3DAllFiltered_Unknown = Component3DAllFiltered,

            Instance = 3,                           // I_CWCptInstance
            InstanceIsFiltered = 4,                 // I_CWCptInstanceFiltered
            InstanceNew = 41,                       // I_CWRevisionNew
            InstanceMoved = 39,                     // I_CWComponentMoved
            Instance3D = 81,                        // I_CWMechanicalCptInstance
            Instance3DIsFiltered = 80,              // I_CWMechanicalCptInstanceFiltered

            KeepOutArea = 17,                       // I_CWKeepout
            KeepOutArea_AllFiltered = 18,           // I_CWKeepoutFiltered
            KeepOutArea_IsFiltered = 28,            // I_CWKeepoutFiltered
            KeepOutArea_AccceptedAll = 64,          // I_CWKeepoutAccept
            KeepOutArea_RejectedAll = 63,           // I_CWKeepoutReject
            KeepOutNew = InstanceNew,
            KeepOutMoved = InstanceMoved,
            KeepOutChanged = KeepOutMoved,

            Trace = 21,                             // I_CWTraces
            TraceInstance = 22,                     // I_CWTrace
            TraceAllFiltered = 29,                  // I_CWTracesFiltered
            TraceIsFiltered = 30,                   // I_CWTraceFiltered
            Pad = 23,                               // I_CWPads
            PadInstance = 24,                       // I_CWPad
            PadAllFiltered = 31,                    // I_CWPadsFiltered
            PadIsFiltered = 32,                     // I_CWPadFiltered

            // Spellings of the board shape pictures used by the revision tree
            BoardShape = BoardExtrusion,
            BoardAddChild = ExtrusionNew,
            BoardModifyChild = ExtrusionChanged,
            BoardAcceptedChild = ExtrusionAcceptedAll,
            BoardConfirmedChild = ExtrusionAcceptedAll,
        }
    }
}
