Imports cwUDTDEF

''' <summary>
''' The kinds of CAD part the main window builds for an entity (BuildCADModel), given as the
''' entity's type in the board model.
''' </summary>
Public Enum eCWComponentTypes
    CW_BOARD = clsBaseComponent.ComponentType.BOARD
    CW_FOOTPRINT = clsBaseComponent.ComponentType.ElectricComponent
    CW_GENERIC = clsBaseComponent.ComponentType.MechanicalComponent
    CW_2DOUTLINE = clsBaseComponent.ComponentType.Component_2D
    CW_KEEPOUT_BOARD = clsBaseComponent.ComponentType.KeepoutBoard
    CW_KEEPOUT_TOP = clsBaseComponent.ComponentType.KEEPOUT_TOP
    CW_KEEPOUT_BTM = clsBaseComponent.ComponentType.KEEPOUT_BOT
    CW_KEEPOUT_TOP_HEIGHT = clsBaseComponent.ComponentType.LAYERGEOMETRICALKEEPOUT
    CW_COMP_KEEPOUT_TOP = clsBaseComponent.ComponentType.CompKeepOut
    CW_COMP_KEEPOUT_BTM = clsBaseComponent.ComponentType.COMPONENT_COMP_KEEPOUT
    CW_KEEPOUT_QUICKCHECK_ENVELOPE = clsBaseComponent.ComponentType.KOZ_VLP_OVERALL_OUTLINE
    CW_SPACER = clsBaseComponent.ComponentType.BoxForm
    CW_PLANAR_COMP_MOUNT_KEEPOUT = clsBaseComponent.ComponentType.KOZ_COMP_CLEARANCE
End Enum

''' <summary>How a part is modelled: on the top plane (standard) or on the front plane.</summary>
Public Enum eOrientation
    Standard = clsComponent.enmOrientation.Top
    CDI = clsComponent.enmOrientation.NotSpecified
End Enum

''' <summary>The coordinate system put in a component part (CreateCoOrdinateSystem's orientation).</summary>
Public Enum eCoordinateSystem As Byte
    Component_CS = swCADFunc.LineSegmentOrientation.Front
End Enum

''' <summary>The board alignment kept in the assembly (GetCurrentAssyAlignment).</summary>
Public Enum AlignmentType As Byte
    NA = clsECADRevisions.enmAlignment.notDefined
    TOP = swCADFunc.LineSegmentOrientation.Top
End Enum

''' <summary>What Build returns.</summary>
Public Enum buildResults
    eNotSuccess = 0
    eSuccess = 1
    eModelNotFoundInPLM = 2
End Enum

''' <summary>The platform session state (clsOptions.SW3DExperienceState).</summary>
Public Enum swOpenState
    State3DEXP = cwOPTDEF.clsOptions.eSW3DExperienceState.Online
End Enum

''' <summary>What the feedback window shows (ShowFeedbackWindow's WindowUse).</summary>
Public Enum FeedbackSteps As Byte
    Progress = 0
    CompareResults = 1
    BuildAbout = 2
    SWCircuitBoard = Progress
End Enum

''' <summary>The image number of a feedback message (ShowFeedback's ImageNo); 7 and 8 are
''' shown even when only the important messages are.</summary>
Public Enum eFeedbackIcons
    Info = 0
    Warning = 7
    Checked = 8
End Enum

''' <summary>Images of the list views (ilListView), by their keys.</summary>
Public Enum eListViewImages
    imgCompComponentMoved = 23
    imgEDMDMailItemSent = 26
    imgEDMDMailItemAmend = 27
    imgCompComponentHeight = 30
    imgEDMDMailItemIDF = 32
End Enum

''' <summary>Layer kinds as the compare window names them.</summary>
Public Module LayerKinds
    Public Const PRIMARY As clsLayer.layerType = clsLayer.layerType.Conductor
    Public Const PLANE As clsLayer.layerType = clsLayer.layerType.BOTH_PLANE
End Module
