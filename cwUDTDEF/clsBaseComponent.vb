''' <summary>Base of every board entity (component, hole, keep-out, trace, pad, via, filled area, note):
''' its type, name, shape, instances, properties, filter state and change state.</summary>
<Serializable>
Public Class clsBaseComponent

    ''' <summary>Kind of a board entity. Importers and writers of each format use their own spellings:
    ''' one member per meaning, the other spellings are aliases declared after it (a filter rule shows the first name).</summary>
    Public Enum ComponentType
        ''' <summary>
        ''' NONE is the default of Type, so a newly made entity has no kind until an importer sets
        ''' one; it is a different value from UNKNOWN (1). An alias has the same underlying value as
        ''' its target, so an equality test or Select Case on any spelling also matches every other
        ''' spelling of that value.
        ''' </summary>
        NONE = 0
        UNKNOWN = 1
        enUnknown = UNKNOWN
        eNotDefined = UNKNOWN
        enm_Unknown = UNKNOWN
        Note = 2
        ANNOTATION = Note
        GEO_ANNOTATION = Note
        enm_Annotation = Note
        Assembly = 4
        ctAssembly = Assembly
        Bend = 5
        CWBLOCK = 6
        BOARD = 7
        Area = BOARD
        ctBoard = BOARD
        enBoard = BOARD
        swCptBoard = BOARD
        cwBoard = BOARD
        GEO_BOARD = BOARD
        enm_Board = BOARD
        BOARD_BODY_KEEPIN = 8
        BOARD_BODY_KEEPOUT = 9
        cwBoardCoponentKeepIn = 10
        cwBoardComponentKeepOut = 11
        cwBoardDIP = 12
        ''' <summary>
        ''' Board_Fill has the same value as BOARD (7), not a fill value, so a board fill cannot be
        ''' told apart from the board by its Type.
        ''' </summary>
        Board_Fill = BOARD
        BoardForm = 14
        BOARDGEOMETRICALOUTLINE = 15
        cwBoardHole = 16
        KeepinBoard = 17
        Board_Keepin = KeepinBoard
        KeepoutBoard = 18
        Board_Keepout = KeepoutBoard
        cwBoardMessage = 19
        cwBoardMinTraceHole = 20
        cwBoardMinViaHole = 21
        BOARDOUTLINE = 22
        eBoardOutline = BOARDOUTLINE
        BOARD_OUTLINE = BOARDOUTLINE
        BOARDOUTLINECUTOUT = 23
        BOARDOUTLINECUTOUTOBSTRUCT = 24
        cwBoardPad = 25
        cwBoardRouteKeepIn = 26
        cwBoardSilk = 27
        cwBoardSMD = 28
        cwBoardTestpoint = 29
        cwBoardTrace = 30
        cwBoardTraceKeepIn = 31
        cwBoardVia = 32
        cwBoardViaRouteKpO = 33
        cwBodyKeepOut = 34
        enBodyOutline = 35
        cwBookKeepIn = 36
        cwBookKeepOut = 37
        ''' <summary>
        ''' BOTTOM_ROTATING equals Assembly (4), while TOP_ROTATING further down equals Component
        ''' (51), so the two rotating kinds compare unequal to each other.
        ''' </summary>
        BOTTOM_ROTATING = Assembly
        BoxForm = 39
        BSurface = 40
        CAPACITOR = 41
        cwtCapacitorElectrolytic = 42
        cwtCapacitorMultilayer = 43
        CarrierFlat = 44
        Cavity = 45
        CELL = 46
        cwCircuit = 47
        cwCircuitHybrid = 48
        GEO_COKINS = 49
        GEO_COKOTS = 50
        Component = 51
        Comp = Component
        enComponent = Component
        eComponent = Component
        CWCOMPONENT = Component
        GEO_COMPONENT = Component
        Component_2D = 52
        eBDFComponent = Component_2D
        COMPONENT_3D = 53
        COMPONENT_BOARD = BOARD
        COMPONENT_CAVITYPCB = 55
        COMPONENT_COMP_KEEPIN = 56
        COMPONENT_COMP_KEEPOUT = 57
        COMPONENT_HOLE_KEEPOUT = 58
        COMPONENT_SILKSCREEN_KEEPOUT = 59
        eComponentInsert = 60
        tdtComponentInsertionKeepOut = 61
        CompKeepIn = 62
        ComponentKeepIn = CompKeepIn
        PlacementKeepin = CompKeepIn
        iTypeCompKeepIn = CompKeepIn
        IDFPlacementOutlinenPerm = CompKeepIn
        CompKeepOut = 63
        PlacementKeepout = CompKeepOut
        Component_KO = CompKeepOut
        enPlacementKeepout = CompKeepOut
        COMPONENTKEEPOUT = CompKeepOut
        iTypeCompKeepOut = CompKeepOut
        IDFCompLocationKeepOut = CompKeepOut
        componentTypePlacementKeepOut = CompKeepOut
        COMPONENT_KEEPOUT = CompKeepOut
        ''' <summary>
        ''' COMPONENT_SMD, COMPONENT_PCB, ElectricComponent, Part, Smd and Through all equal
        ''' Component (51), so a surface-mount part and a through-hole part have the same Type
        ''' value.
        ''' </summary>
        COMPONENT_SMD = Component
        Component_Mount_Pad = 65
        COMPONENT_NONPLATEDHOLE = 66
        enm_ComponentObstruct = 67
        COMPONENT_OUTLINE = 68
        enm_ComponentOutline = COMPONENT_OUTLINE
        COMPONENT_PAD = 69
        COMPONENT_PCB = Component
        enm_ComponentPin = 71
        ComponentPlacement = 72
        ComponentPlacementObs = 73
        COMPONENT_PLATEDHOLE = 74
        COMPONENT_ROUTE_KEEPIN = 75
        COMPONENT_ROUTE_KEEPOUT = 76
        COMPONENT_TEST_POINT_KEEPOUT = 77
        COMPONENT_TEXT = 78
        COMPONENT_THROUGHHOLE = 79
        COMPONENT_TRACE = 80
        COMPONENT_TRACE_KEEPOUT = 81
        COMPONENT_VIA_KEEPOUT = 82
        ctConductiveLayer = 84
        Copper = 85
        ecaCopper = Copper
        cwCopperKeepIn = 86
        COPPERKEEPOUT = 87
        CopperOut = 88
        CutOut = 89
        CWCutOut = CutOut
        ctCutout = CutOut
        DECOMPOSED_BOARD_OUTLINE = 90
        DECOMPOSED_CAVITY_OUTLINE = 91
        DIELECTRICKEEPOUT = 92
        ctDielectricLayer = 93
        DiscreteComponent = 94
        DRILL = 95
        ECADComponent = 96
        ElectricComponent = Component
        ElectricalCadComponentType = ElectricComponent
        ELECTRIC_COMPONENT = ElectricComponent
        enm_ElectricComponent = ElectricComponent
        ctFilledArea = 98
        eBDFCopper = ctFilledArea
        FILLEDAREA = ctFilledArea
        eFilledArea = ctFilledArea
        FA = ctFilledArea
        FILLED_AREA = ctFilledArea
        COPPER_FILLED_AREA = ctFilledArea
        enm_FilledArea = ctFilledArea
        eFill = 100
        FoldLine = 101
        Frame = 102
        GEO_FUNCITEMSHAPE = 103
        GENERICKEEPOUT = 104
        HOLE = 105
        eHole = HOLE
        HOLECOMPONENT = 106
        KeepinHole = 107
        HoleKeepOut = 108
        KeepoutHole = HoleKeepOut
        HoleObstacle = HoleKeepOut
        iTypeHoleKeepOut = HoleKeepOut
        HOLE_OBSTRUCT = HoleKeepOut
        HOLE_KEEPOUT = HoleKeepOut
        enm_HoleObstruct = HoleKeepOut
        enHotKeepout = 109
        IC = 110
        IDFMDCHip = 111
        INDUCTOR = 112
        INSTANCE = 113
        cwtIntegratedCircuit = 114
        Keepin = 115
        enKeepin = Keepin
        ''' <summary>
        ''' eKeep_In equals CompKeepIn (62), not Keepin (115), and eKeep_Out below equals
        ''' CompKeepOut (63), not Keepout (120); a test against Keepin or Keepout does not match
        ''' these spellings.
        ''' </summary>
        eKeep_In = CompKeepIn
        KEEPIN_AREA_PLACE = 116
        KPI_COMPONENTS = 118
        KeepInOut = 119
        Keepout = 120
        componentTypeKeepOut = Keepout
        enKeepout = Keepout
        tdtKeepOut = Keepout
        eKeep_Out = CompKeepOut
        KEEPOUT_ALLNOCOMP = 121
        KEEPOUT_ALLNOVIAS = 122
        KEEPOUT_ALLTYPES = 123
        ''' <summary>
        ''' KEEPOUT_AREA equals CompKeepOut (63), so a generic keep-out area read under this
        ''' spelling is handled as a placement keep-out.
        ''' </summary>
        KEEPOUT_AREA = CompKeepOut
        KEEPOUT_BOARD_INTERFACE = 129
        KEEPOUT_BOARD_INTERFACE_KEEPIN = 130
        KEEPOUT_BOARD_INTERFACE_KEEPOUT = 131
        KEEPOUT_BOT = 132
        KEEPOUT_BOTH = 133
        KPO_COMPONENTS = 134
        KEEPOUT_COMPONENTPLACEMENT = 135
        KEEPOUT_COMPONENTPLACEMENT_KEEPOUT = 136
        KEEPOUT_DRILL = 137
        Keepoutfrom = 138
        enKeepoutGM1 = 139
        enKeepoutGM2 = 140
        KeepOutIn = 141
        KEEPOUT_INNER = 142
        KeepOutOut = 143
        KEEPOUT_OUTLINE = 144
        enKeepoutOutlineFlex = 145
        enKeepoutOutlineGM2 = 146
        KEEPOUT_OUTTER = 147
        enKeepoutPins = 148
        enKeepoutPinsFlex = 149
        enKeepoutPinsGM2 = 150
        enKeepoutRegion = 151
        KEEPOUT_TOP = 152
        KOZ_COMP_CLEARANCE = 154
        KOZ_COMP_INSERTION_PROFILE = CompKeepIn
        KOZ_COMP_KEEPOUT_COPPER = CompKeepOut
        KOZ_VLP_OVERALL_OUTLINE = 162
        eLayer24 = 165
        eLayer25 = 166
        LAYERGEOMETRICALKEEPOUT = 167
        LowerCylinderHeight = 168
        MAPPED_HOLE = 169
        ecaMask = 170
        MechanicalComponent = 171
        MechicalCadOutlineComponentType = MechanicalComponent
        MECHANICAL = MechanicalComponent
        MECHANICAL_COMPONENT = MechanicalComponent
        enm_MechanicalComponent = MechanicalComponent
        MILLEDARC = 172
        MILLEDCIRCLEHOLE = 173
        MILLEDPLATEBORDERHOLE = 174
        ctMiscLayer = 175
        [Module] = 176
        MountingHole = 177
        NonPlatedHole = 179
        eBDFNonPlated = NonPlatedHole
        NonPlateThroughHole = NonPlatedHole
        Hole_NonPlated = NonPlatedHole
        Holes_Non_Plated = NonPlatedHole
        eNonPlatedHole = NonPlatedHole
        enNonPlatedThroughHole = NonPlatedHole
        HOLENONPLATED = NonPlatedHole
        NPH = NonPlatedHole
        HOLE_NPTH = NonPlatedHole
        ctHole_NPTH = NonPlatedHole
        GEO_NONPLATEDHOLE = NonPlatedHole
        NONPLATED_HOLE = NonPlatedHole
        NONPLATTED_HOLE = NonPlatedHole
        eOblong = 180
        OBSTRUCT = 181
        OBSTRUCTOUTLINE = 182
        OtherOutline = 183
        Available = OtherOutline
        iTypeOutlineOther = OtherOutline
        OTHER_OUTLINE = OtherOutline
        enm_OtherOutline = OtherOutline
        OUTLINE = 184
        Outline_Arc = 185
        Outline_Circle = 186
        Outline_Ellipse = 187
        Outline_FreeArc = 188
        Outline_FreeArcAccess = 189
        Outline_FreeSpline = 190
        ctOutlineLayer = 191
        Outline_Line = 192
        ''' <summary>
        ''' eBDFKeepout equals Outline_Line (192), not any keep-out member, so a test against
        ''' Keepout does not match it.
        ''' </summary>
        eBDFKeepout = Outline_Line
        Outline_Mill = 193
        Outline_Partial3DFeature = 194
        Outline_Rect = 195
        Outline_Spline = 196
        Package = 197
        enPackageCell = 198
        PackagedComponent = 199
        Package_KO = 200
        ComponentType_Pad = 201
        PAD = ComponentType_Pad
        ctPad = ComponentType_Pad
        ePad = ComponentType_Pad
        eBDFPad = ComponentType_Pad
        GEO_PAD = ComponentType_Pad
        enm_Pad = ComponentType_Pad
        Pad_KO = 202
        PadOut = 203
        pad_padstackDef = 204
        Padstack = 205
        cwPadStack = Padstack
        enm_Padstack = Padstack
        cwPadStackHybrid = 206
        enm_PadstackInstance = 207
        PANEL = 208
        enm_Panel = PANEL
        Part = Component
        CWPART = Part
        ctPart = Part
        PartInstance = 210
        cwPartitionKeepout = 211
        PASTEMASKKEEPOUT = 212
        ComponentType_PCB = 213
        PCBBOARDHOLE = 214
        PCB_COMPONENT = 215
        PCB_Keepin = 216
        PCB_Keepout = 217
        ComponentType_PCBregion = 218
        PIN = 219
        Placed_Hole = 220
        PlacementGroupArea = 222
        PLACEMENT_AREA = PlacementGroupArea
        FENCE_COMPONENTS_AREA = PlacementGroupArea
        CompGroup = PlacementGroupArea
        AreaGroup = PlacementGroupArea
        PlaceGroup = PlacementGroupArea
        enPlacementGroupArea = PlacementGroupArea
        componentTypePlacementGroupArea = PlacementGroupArea
        cwPlacementGroupArea = PlacementGroupArea
        eComponentGroup = PlacementGroupArea
        iTypeCompGroup = PlacementGroupArea
        IDFPlacementRegion = PlacementGroupArea
        enPlacementGroups = PlacementGroupArea
        COMPONENT_GROUP = PlacementGroupArea
        PLACEMENT_GROUP_AREA = PlacementGroupArea
        enm_PlacementGroupArea = PlacementGroupArea
        cwPlacementGroupKeepout = 223
        PlaceOut = 224
        PourIn = 227
        PourOut = 228
        PRIMITIVECOMPONENT = 229
        PlatedThroughHole = 230
        eBDFPlated = PlatedThroughHole
        Hole_Plated = PlatedThroughHole
        ePlatedHole = PlatedThroughHole
        enPlatedThroughHole = PlatedThroughHole
        PHole = PlatedThroughHole
        PLATEDHOLE = PlatedThroughHole
        PTH = PlatedThroughHole
        HOLE_PTH = PlatedThroughHole
        ctHole_PTH = PlatedThroughHole
        GEO_PLATEDHOLE = PlatedThroughHole
        PLATED_HOLE = PlatedThroughHole
        PLATTED_HOLE = PlatedThroughHole
        ''' <summary>
        ''' PlatedCutOut, CWPlatedCutOut, ctCutoutPlated and conductiveCutout equal
        ''' PlatedThroughHole (230), while CutOut (89) is a separate value; a plated cut-out is
        ''' handled exactly like a plated hole.
        ''' </summary>
        PlatedCutOut = PlatedThroughHole
        CWPlatedCutOut = PlatedThroughHole
        ctCutoutPlated = PlatedThroughHole
        conductiveCutout = PlatedThroughHole
        cwRBComponent = BOARD
        RefPadstack = 232
        RefVariant = 233
        ReusableFeatureInstance = 234
        tdtRigidOutside = 235
        RI_ROUTE = 236
        GEO_RNHKOTS = 237
        GEO_ROKOTS = 238
        RO_ROUTE = 239
        Routing = 240
        ROUTE = Routing
        eRoute = Routing
        ROUTE_BOARD_BODY_KEEPIN = 241
        ROUTE_BOARD_BODY_KEEPOUT = 242
        CT_ROUTECUTOUT = 243
        RouteHole = 244
        ROUTE_HOLE_KEEPOUT = 245
        eRouteInsert = 246
        tdtRouteInsertionKeepOut = 247
        RouteKeepIn = 248
        KEEPIN_AREA_ROUTE = RouteKeepIn
        RoutingVoid = RouteKeepIn
        componentTypeRouteKeepIn = RouteKeepIn
        eRouteKeepIn = RouteKeepIn
        iTypeRouteKeepIn = RouteKeepIn
        ROUTING_KEEPIN = RouteKeepIn
        GEO_ROUTEKEEPIN = RouteKeepIn
        ROUTE_KEEPIN = RouteKeepIn
        RouteKeepOut = 249
        KEEPOUT_AREA_ROUTE = RouteKeepOut
        Route_KO = RouteKeepOut
        enRouteKeepout = RouteKeepOut
        iTypeRouteKeepOut = RouteKeepOut
        ''' <summary>
        ''' IDFUndefined equals RouteKeepOut (249), and IDFViaPermitted further down equals
        ''' ViaKeepOut (309).
        ''' </summary>
        IDFUndefined = RouteKeepOut
        componentTypeRouteKeepOut = RouteKeepOut
        eRouteKeepOut = RouteKeepOut
        tdtRouteKeepOut = RouteKeepOut
        ROUTE_KEEPOUT = RouteKeepOut
        ROUTING_KEEPOUT = RouteKeepOut
        RouteKeepOutIn = 250
        RouteKeepOutOut = 251
        RouteObstruct = 252
        ROUTE_OBSTRUCT = RouteObstruct
        enm_RouteObstruct = RouteObstruct
        ROUTEOUTLINE = 253
        ROUTE_OUTLINE = ROUTEOUTLINE
        enm_RouteOutline = ROUTEOUTLINE
        ROUTEOUTLINEOBSTRUCT = 254
        RoutePlaceOut = 255
        CT_ROUTEPLATEDCUTOUT = 256
        RoutOptimized = 257
        RoutSlot = 258
        GEO_RRKOTS = 259
        GEO_RSKOTS = 260
        GEO_RTKOTS = 261
        GEO_RTPKOTS = 262
        SHIELDINGKEEPOUT = 263
        Silkscreen = 264
        SILK_SCREEN = Silkscreen
        SILKSCREEN_FEATURE = 265
        SILKSCREENGRAPHIC = 266
        SilkKeepOut = 267
        SilkscreenKeepOut = SilkKeepOut
        SILKOBSTRUCT = SilkKeepOut
        iTypeSilkKeepOut = SilkKeepOut
        SILK_OBSTRUCT = SilkKeepOut
        SILKSCREEN_KEEPOUT = SilkKeepOut
        enm_SilkObstruct = SilkKeepOut
        SilkscreenOut = 268
        SILKSCREEN_OUTLINE = 269
        cwSlot = 270
        SLOT_HOLE = 271
        Smd = Component
        SMTComp = Smd
        SMT = Smd
        cwtSMTResistor = 273
        SolderMask = 274
        eSolderMask = SolderMask
        iTypeSoldermaskKeepOut = 275
        SOLDERMASKKEEPOUT = iTypeSoldermaskKeepOut
        SOLDERMASK_KEEPOUT = iTypeSoldermaskKeepOut
        SoldermaskOut = 276
        SolderPaste = 277
        SolderpasteOut = 278
        SubFunction = 279
        cwSurfaceKeepOut = 280
        TEST_POINT = 281
        TEST_PIN = 282
        TestPinKeepout = 283
        TestPointKeepOut = 284
        KEEPOUT_AREA_TEST_POINT = TestPointKeepOut
        TestpointObstacle = TestPointKeepOut
        TestPKeepOut = TestPointKeepOut
        TESTPOINTOBSTRUCT = TestPointKeepOut
        iTypeTestPKeepOut = TestPointKeepOut
        eTestKeepOut = TestPointKeepOut
        enTestPointKeepout = TestPointKeepOut
        tdtTestKeepOut = TestPointKeepOut
        TESTPOINT_OBSTRUCT = TestPointKeepOut
        TEST_POINT_KEEPOUT = TestPointKeepOut
        enm_TestPointObstruct = TestPointKeepOut
        TESTPOINT_OUTLINE = 285
        TestProbeKeepOut = 286
        Text = 287
        eBDFAnnotation = Text
        TextOut = 288
        THICKENED_BOARD_OUTLINE = 289
        THICKENED_ISLAND_KEEPOUT = 290
        Through = Component
        THTComp = Through
        cwtTHTResistor = 292
        TOOLHOLE = 293
        TOP_ROTATING = Component
        TRACE = 295
        eTrace = TRACE
        ctTrace = TRACE
        TRACK = TRACE
        eBDFTrace = TRACE
        COPPER_TRACE = TRACE
        GEO_TRACE = TRACE
        enm_Trace = TRACE
        ComponentType_TraceDetail = 296
        TrackForm = 297
        TraceKeepOut = 298
        KEEPOUT_AREA_TRACE = TraceKeepOut
        TraceObstacle = TraceKeepOut
        Track_KO = TraceKeepOut
        TRACEOBSTRUCT = TraceKeepOut
        iTypeTraceKeepOut = TraceKeepOut
        componentTypeTraceKeepOut = TraceKeepOut
        eTraceKeepOut = TraceKeepOut
        enTraceKeepout = TraceKeepOut
        TRACE_KEEPOUT = TraceKeepOut
        TRACE_OBSTRUCT = TraceKeepOut
        enm_TraceObstruct = TraceKeepOut
        TrackOut = 299
        TRACE_OUTLINE = 300
        TraceSegment = 301
        TSurface = 302
        UpperCylinderHeight = 303
        VendorPart = 304
        Via = 305
        eVia = Via
        enVia = Via
        THRUVIA = Via
        ctyVIA = Via
        eBDFVia = Via
        VIA_FEATURE = 306
        eViaHole = 307
        ViaHole = eViaHole
        ViaHoleKeepOut = 308
        ViaKeepOut = 309
        KEEPOUT_AREA_VIA = ViaKeepOut
        Via_KO = ViaKeepOut
        VIAOBSTRUCT = ViaKeepOut
        iTypeViaKeepOut = ViaKeepOut
        IDFViaPermitted = ViaKeepOut
        componentTypeViaKeepOut = ViaKeepOut
        eViaKeepOut = ViaKeepOut
        enViaKeepout = ViaKeepOut
        tdtViaKeepOut = ViaKeepOut
        VIA_KEEPOUT = ViaKeepOut
        enm_ViaObstruct = ViaKeepOut
        Via_ObstacleViaKeepout = 310
        ViaOut = 311
        VIA_OUTLINE = 312
        Via_padstackdef = 313
        cwViaTransitionKeepout = 314
        eVoid = 315
        XSECTION = BOARD
        ''' <summary>
        ''' Each KOZ_..._KEEPOUT_COPPER alias here points at a different existing keep-out member
        ''' (trace, route keep-in, route keep-out, soldermask, silk, test point, via, hole), so
        ''' these names add no new values.
        ''' </summary>
        KOZ_CIRCUITRY_COMP_KEEPOUT_COPPER = TraceKeepOut
        KOZ_RAISED_COMP_INSERTION_PROFILE = RouteKeepIn
        KOZ_RAISED_COMP_KEEPOUT_COPPER = RouteKeepOut
        KOZ_SOLDER_MASK_OPENING = iTypeSoldermaskKeepOut
        KOZ_SURFACE_COMP_KEEPOUT_COPPER = SilkKeepOut
        KOZ_TRACE_COMP_KEEPOUT_COPPER = TestPointKeepOut
        KOZ_VOLUME_COMP_KEEPOUT_COPPER = ViaKeepOut
        KOZ_WIREHARNESS_COMP_KEEPOUT_COPPER = HoleKeepOut
    End Enum

    ''' <summary>Build state of an entity in the CAD model.</summary>
    Public Enum enmBuildStatus
        ''' <summary>
        ''' NotBuilt is the default of Buildstatus. Undefined, NotPresent and NotExists all share
        ''' its value 0, so an entity whose state is not known compares equal to one that is not
        ''' built.
        ''' </summary>
        NotBuilt = 0
        NOT_BUILT = NotBuilt
        BS_NOTBUILT = NotBuilt
        NotPresent = NotBuilt
        NOT_PRESSENT = NotBuilt
        NotExists = NotBuilt
        Undefined = NotBuilt
        ''' <summary>
        ''' Built, Present, Exists, CADExists and Normal all share the value 1.
        ''' </summary>
        Built = 1
        BS_BUILT = Built
        Present = Built
        PRESSENT = Built
        Exists = Built
        CADExists = Built
        blnCADEXISTS = Built
        Normal = Built
        BuiltNotSynchronised = 2
        BUILT_NOT_SYNCHRONISED = BuiltNotSynchronised
        ModelingInCAD = 3
        BUILD_STATUS_MODELING_IN_CAD = ModelingInCAD
        NoChange = 4
        CW_STATUS_NOTHING = NoChange
        LibraryComponent = 5
        CW_STATUS_LIBRARYCOMPONENT = LibraryComponent
        NotPublished = 6
        ''' <summary>
        ''' UNKNOWN (7) is a separate value from Undefined (0).
        ''' </summary>
        UNKNOWN = 7
        NotValid = 8
    End Enum

    ''' <summary>
    ''' One counter is shared by every entity in the process. Being Shared, it is not stored with a
    ''' serialised entity, so it starts again from 0 in each process. NewUniqueReference advances it
    ''' with Interlocked.Increment, so two threads making entities at once still get different
    ''' numbers.
    ''' </summary>
    Private Shared m_NextReference As Long = 0

    Public parentobjECAD As clsUDTDEF = Nothing
    Public Name As String = ""
    Public ID As String = ""
    Public PartNumber As String = ""
    Public CADPath As String = ""
    Public Xpos As Double = 0
    Public Ypos As Double = 0
    ''' <summary>Rotation in degrees.</summary>
    Public Rotation As Double = 0
    Public OriginX As Double = 0
    Public OriginY As Double = 0
    Public Orientation As clsComponent.enmOrientation = clsComponent.enmOrientation.NotSpecified
    ''' <summary>The component this entity (pad, pin, hole, instance) belongs to.</summary>
    Public parentComponent As clsBaseComponent = Nothing
    ''' <summary>Document id of the CAD model built for the entity.</summary>
    Public swDocID As String = ""
    Public CADConfig As String = ""
    Public CADSystem As Byte = 0
    Public InHouseComponent As Boolean = False
    Public HasCWX As Boolean = False
    ''' <summary>
    ''' The default NONE (0) differs from ComponentType.UNKNOWN (1).
    ''' </summary>
    Public Type As ComponentType = ComponentType.NONE
    ''' <summary>
    ''' The constructor sets Shape, but Shape is a public field that may be set to Nothing;
    ''' GetSurfaceArea and CopyOwnedState check for that.
    ''' </summary>
    Public Shape As clsBaseGeometry
    ''' <summary>
    ''' Instances starts as an empty array rather than Nothing, so Length can be read at once. Slots
    ''' can still be Nothing after nInstances grows the array, which is why every loop over it
    ''' checks each element.
    ''' </summary>
    Public Instances As clsInstance() = New clsInstance() {}
    Public Properties As clsProperty() = New clsProperty() {}
    Public Height As Double = 0
    ''' <summary>
    ''' AddInstance() copies this value into each new instance when the instance is made; a later
    ''' change to OnTop does not reach instances that already exist.
    ''' </summary>
    Public OnTop As Boolean = True
    Public Buildstatus As enmBuildStatus = enmBuildStatus.NotBuilt
    Public Changed As clsInstance.InstanceChanged = clsInstance.InstanceChanged.NoChange
    Public Status As clsInstance.RevisionStatus = clsInstance.RevisionStatus.None
    ''' <summary>
    ''' The field initialiser runs for every New, including in derived classes. It does not run for
    ''' MemberwiseClone, so a copy made by CopyOf keeps its source's reference.
    ''' </summary>
    Public UniqueReference As String = NewUniqueReference()
    ''' <summary>
    ''' Only FilterIn and FilterOut change this flag. IsFilteredOut reads it, and so does
    ''' clsBaseGeometry.IsFilteredOut through the shape's parentComponent link.
    ''' </summary>
    Private m_FilteredOut As Boolean = False

    ''' <summary>
    ''' The shape gets a back-link to this entity so that the shape can report the entity's filter
    ''' state.
    ''' </summary>
    Public Sub New()
        Shape = New clsBaseGeometry
        Shape.parentComponent = Me
    End Sub

    ''' <summary>A reference no other entity made in this session shares.</summary>
    Protected Shared Function NewUniqueReference() As String
        ' The "N" format gives 32 hex digits without hyphens. The counter value follows a dash, so
        ' the first call in a process ends in "-1", the second in "-2", and so on.
        Return Guid.NewGuid().ToString("N") & "-" & CStr(Threading.Interlocked.Increment(m_NextReference))
    End Function

    ''' <summary>Number of instances; setting it cuts the list or pads it with empty places.</summary>
    Public Property nInstances() As Integer
        Get
            ' The count includes slots that are Nothing.
            Return Instances.Length
        End Get
        Set(ByVal value As Integer)
            ' A value of n keeps slots 0 to n-1. Growing from 2 to 5 keeps the two existing
            ' instances and adds three Nothing slots. A value of 0 or less becomes ReDim (-1),
            ' which gives an empty array, never Nothing.
            ReDim Preserve Instances(Math.Max(value, 0) - 1)
        End Set
    End Property

    ''' <summary>
    ''' Works like nInstances: growing leaves Nothing slots, and AddProperty appends after them
    ''' instead of filling them.
    ''' </summary>
    Public Property nProperties() As Integer
        Get
            Return Properties.Length
        End Get
        Set(ByVal value As Integer)
            ReDim Preserve Properties(Math.Max(value, 0) - 1)
        End Set
    End Property

    ''' <summary>Adds a new placement of this entity and returns it.</summary>
    Public Function AddInstance() As clsInstance
        ' The new instance takes over the entity's current top/bottom side.
        Dim objInstance As New clsInstance
        objInstance.OnTop = OnTop
        ' KeepParent is False, so the instance always gets this entity as its parent.
        Return AddInstance(objInstance, False)
    End Function

    ''' <summary>Appends an instance made elsewhere and returns it. With KeepParent True the instance keeps
    ''' the parent it names (e.g. its component when a board collects instances); otherwise this entity
    ''' becomes its parent.</summary>
    Public Function AddInstance(ByVal InstanceIn As clsInstance, ByVal KeepParent As Boolean) As clsInstance
        ' With KeepParent True, a parent already set is kept; for example, a board collecting a
        ' component's instance leaves that component as the parent. An instance with no parent is
        ' adopted even when KeepParent is True. A Nothing InstanceIn throws here whichever way
        ' KeepParent is set.
        If Not KeepParent OrElse InstanceIn.parentComponent Is Nothing Then InstanceIn.parentComponent = Me
        ' The array grows by exactly one slot (Length n gives indices 0 to n), so the new instance
        ' goes in the last slot. There is no duplicate check: adding the same instance twice lists
        ' it twice. Each call reallocates the whole array.
        ReDim Preserve Instances(Instances.Length)
        Instances(Instances.Length - 1) = InstanceIn
        Return InstanceIn
    End Function

    ''' <summary>Adds a property (optionally with its name and value) and returns it.</summary>
    Public Function AddProperty(Optional ByVal NameIn As String = "", Optional ByVal ValueIn As String = "") As clsProperty
        ' Name and value default to empty strings when not given.
        Dim objProperty As New clsProperty
        objProperty.Name = NameIn
        objProperty.Value = ValueIn
        ' Grows the array by one and fills the new last slot, after any Nothing slots that
        ' nProperties may have left.
        ReDim Preserve Properties(Properties.Length)
        Properties(Properties.Length - 1) = objProperty
        Return objProperty
    End Function

    ''' <summary>The first instance whose reference designator matches (case-insensitive), or Nothing.</summary>
    Public Function GetInstanceByRefDes(ByVal RefDesIn As String) As clsInstance
        ' The scan is linear and stops at the first match, so a later instance with the same
        ' reference designator is never returned. String.Compare with ignoreCase True compares in
        ' the current culture. A Nothing RefDesIn matches an instance whose RefDes is Nothing.
        For Each objInstance As clsInstance In Instances
            If objInstance IsNot Nothing AndAlso String.Compare(objInstance.RefDes, RefDesIn, True) = 0 Then Return objInstance
        Next
        Return Nothing
    End Function

    ''' <summary>True when the entity is hidden by a filter.</summary>
    Public Function IsFilteredOut() As Boolean
        Return m_FilteredOut
    End Function

    ''' <summary>The review state shared by all instances: ALL_ACCEPTED or ALL_REJECTED when every instance
    ''' is accepted or rejected, the common state when all have the same one, None when they differ or
    ''' there are no instances.</summary>
    Public Function AreAllInstancesAccepted() As clsInstance.RevisionStatus
        ' No instances, or a Nothing first slot, gives None.
        If Instances.Length = 0 OrElse Instances(0) Is Nothing Then Return clsInstance.RevisionStatus.None
        ' Every slot must have the same status as the first one. For example, Accepted, Accepted,
        ' Rejected returns None, because the loop exits at the third slot. A Nothing slot anywhere
        ' also gives None.
        Dim First As clsInstance.RevisionStatus = Instances(0).Status
        For Each objInstance As clsInstance In Instances
            If objInstance Is Nothing OrElse objInstance.Status <> First Then Return clsInstance.RevisionStatus.None
        Next
        ' Accepted x3 becomes AllAccepted, and a single accepted instance does too. Any other
        ' common status, such as None for every instance, is returned unchanged.
        Select Case First
            Case clsInstance.RevisionStatus.Accepted
                Return clsInstance.RevisionStatus.AllAccepted
            Case clsInstance.RevisionStatus.Rejected
                Return clsInstance.RevisionStatus.AllRejected
            Case Else
                Return First
        End Select
    End Function

    ''' <summary>Shows the entity and all its instances again.</summary>
    Public Overridable Sub FilterIn()
        ' The entity's flag and its instances' flags are stored separately: only this method and
        ' FilterOut set all of them together, so an instance can be filtered out on its own while
        ' the entity is in.
        m_FilteredOut = False
        For Each objInstance As clsInstance In Instances
            If objInstance IsNot Nothing Then objInstance.FilterIn()
        Next
    End Sub

    ''' <summary>Hides the entity and all its instances.</summary>
    Public Overridable Sub FilterOut()
        ' Overridable, so derived classes can extend hiding to their own lists. Nothing slots are
        ' skipped.
        m_FilteredOut = True
        For Each objInstance As clsInstance In Instances
            If objInstance IsNot Nothing Then objInstance.FilterOut()
        Next
    End Sub

    ''' <summary>Area the entity covers in the board plane: the sum over its extrusions; cut-outs are taken off
    ''' when SubtractCutouts is True and left out otherwise.</summary>
    Public Function GetSurfaceArea(Optional ByVal SubtractCutouts As Boolean = True) As Double
        Dim Area As Double = 0
        ' An entity without a shape covers no area.
        If Shape Is Nothing Then Return 0
        For Each objExtrusion As clsExtrusion In Shape.Extrusions
            If objExtrusion Is Nothing Then Continue For
            ' Cut, Cutout and Hole extrusions are subtracted only when SubtractCutouts is True.
            ' When it is False they are skipped, neither added nor subtracted. Every other
            ' extrusion type is added, so two outlines that overlap count their overlap twice.
            Select Case objExtrusion.ExtrudeType
                Case clsExtrusion.enmExtrudeType.Cut, clsExtrusion.enmExtrudeType.Cutout, clsExtrusion.enmExtrudeType.Hole
                    If SubtractCutouts Then Area -= objExtrusion.GetSurfaceArea()
                Case Else
                    Area += objExtrusion.GetSurfaceArea()
            End Select
        Next
        ' The result never goes below zero. For example, an outline of 100 with cut-outs of 30 and
        ' 80 sums to -10 and returns 0; with SubtractCutouts False the same shape returns 100.
        Return Math.Max(Area, 0)
    End Function

    ''' <summary>Gives the entity a new unique reference that starts with PrefixIn.</summary>
    Public Sub AssignUniqueRef(ByVal PrefixIn As String)
        ' With prefix "PAD" the result has the form PAD_<32 hex digits>-<counter>. This replaces
        ' the reference that CopyOf keeps for matching between revisions, so after this call the
        ' entity no longer matches its earlier copies by reference.
        UniqueReference = PrefixIn & "_" & NewUniqueReference()
    End Sub

    ''' <summary>Replaces the shape, instances and properties taken over by MemberwiseClone with copies,
    ''' so that a copy shares no state with its source. Derived classes copy their own lists too.</summary>
    Protected Overridable Sub CopyOwnedState()
        ' Without the new back-link, the copied shape would report the filter state of the source
        ' entity instead of the copy.
        If Shape IsNot Nothing Then
            Shape = Shape.CopyOf()
            Shape.parentComponent = Me
        End If
        If Instances IsNot Nothing Then
            ' MemberwiseClone left the copy pointing at the source's array. Cloning the array
            ' first means the slot assignments below change only the copy's list, not the
            ' source's.
            Instances = CType(Instances.Clone(), clsInstance())
            For i As Integer = 0 To Instances.Length - 1
                If Instances(i) IsNot Nothing Then
                    ' Each copied instance is re-parented to the copy, including one that
                    ' AddInstance kept under another parent when KeepParent was True.
                    Instances(i) = Instances(i).CopyOf()
                    Instances(i).parentComponent = Me
                End If
            Next
        End If
        If Properties IsNot Nothing Then
            Properties = CType(Properties.Clone(), clsProperty())
            For i As Integer = 0 To Properties.Length - 1
                ' Nothing slots stay Nothing, so the copy has the same slot count as the source.
                If Properties(i) IsNot Nothing Then Properties(i) = Properties(i).CopyOf()
            Next
        End If
    End Sub

    ''' <summary>A copy (of the same class) that shares no state with this entity. The copy keeps the
    ''' unique reference of its source, so that the two can be matched between revisions.</summary>
    Public Overridable Function CopyOf() As clsBaseComponent
        ' MemberwiseClone keeps the runtime class, so a derived entity copies as its own class.
        ' Value fields and strings are taken over as they are, including UniqueReference and the
        ' filter flag. Reference fields such as parentComponent and parentobjECAD still point at
        ' the same objects as the source's; CopyOwnedState then replaces the shape and the
        ' instance and property lists, and leaves parentComponent and parentobjECAD shared.
        Dim objCopy As clsBaseComponent = CType(MemberwiseClone(), clsBaseComponent)
        ' The call is overridable and dispatches to the copy's runtime class, so a derived
        ' override that copies its own lists also runs.
        objCopy.CopyOwnedState()
        Return objCopy
    End Function

    ''' <summary>Same as CopyOf: a field by field copy made in memory.</summary>
    Public Function CopyNoSerialise() As clsBaseComponent
        ' Calls the same overridable CopyOf, so a derived class gets its overridden copy behaviour
        ' here too.
        Return CopyOf()
    End Function

End Class
