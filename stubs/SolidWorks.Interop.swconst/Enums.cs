// Stand-in for the CAD host's constants interop assembly: the enumerations and values the program uses.
namespace SolidWorks.Interop.swconst
{
    public enum swAddControlOptions_e
    {
        swControlOptions_Enabled = 1,
        swControlOptions_Visible = 2,
    }

    public enum swAddGroupBoxOptions_e
    {
        swGroupBoxOptions_Checkbox = 1,
        swGroupBoxOptions_Expanded = 2,
        swGroupBoxOptions_Visible = 4,
    }

    public enum swAnnotationType_e
    {
        swNote = 0,
    }

    public enum swApplicationType_e
    {
    }

    public enum swAssociatedEntityStates_e
    {
        swIsEntityAmbiguous = 1,
        swIsEntityDeleted = 2,
        swIsEntityInvalid = 4,
        swIsEntitySuppressed = 8,
    }

    public enum swBodyOperationType_e
    {
        SWBODYINTERSECT = 0,
        swBodyOperationSubtract = 1,
        swBodyOperationUnion = 2,
        SWBODYADD = swBodyOperationUnion,
    }

    /// <summary>
    /// Here swAllBodies is 0; in the host's enumeration it is -1, and 0 is swSolidBody.
    /// </summary>
    public enum swBodyType_e
    {
        swAllBodies = 0,
    }

    public enum swCommandItemEnabledState_e
    {
        swCommandItem_Disabled = 0,
        swCommandItem_Enabled = 1,
    }

    public enum swCommandItemType_e
    {
        swMenuItem = 1,
        swToolbarItem = 2,
    }

    public enum swCommandTabButtonTextDisplay_e
    {
        swCommandTabButton_TextBelow = 0,
    }

    public enum swComponentSuppressionState_e
    {
        swComponentSuppressed = 0,
        swComponentLightweight = 1,
        swComponentFullyResolved = 2,
        swComponentResolved = 3,
    }

    public enum swConfigurationOptions2_e
    {
        swConfigOption_DontActivate = 1,
    }

    /// <summary>
    /// Values run from 0 to 2 here; the host numbers curve types from 3001, with LINE_TYPE 3001,
    /// CIRCLE_TYPE 3002 and SPCURVE_TYPE 3006.
    /// </summary>
    public enum swCurveTypes_e
    {
        CIRCLE_TYPE = 0,
        LINE_TYPE = 1,
        SPCURVE_TYPE = 2,
    }

    /// <summary>
    /// Here text is 1 and double is 0; the host uses variant type codes, with swCustomInfoText 30
    /// and swCustomInfoDouble 5.
    /// </summary>
    public enum swCustomInfoType_e
    {
        swCustomInfoDouble = 0,
        swCustomInfoText = 1,
    }

    public enum swDeleteSelectionOptions_e
    {
        swDelete_Absorbed = 1,
        swDelete_Children = 2,
    }

    public enum swDimensionProcessFor_e
    {
    }

    public enum swDocumentTypes_e
    {
        swDocNONE = 0,
        swDocPART = 1,
        swDocASSEMBLY = 2,
        swDocDRAWING = 3,
    }

    public enum swFeatureSuppressionAction_e
    {
        swSuppressFeature = 0,
        swUnSuppressFeature = 1,
    }

    public enum swInConfigurationOpts_e
    {
        swAllConfiguration = 0,
    }

    public enum swLeaderSide_e
    {
        swLS_SMART = 0,
    }

    public enum swLeaderStyle_e
    {
        swBENT = 0,
        swNO_LEADER = 1,
    }

    public enum swLengthUnit_e
    {
        swMM = 0,
        swCM = 1,
        swMETER = 2,
        swINCHES = 3,
    }

    public enum swMapReferenceType_e
    {
        swMapReferencePlane = 0,
    }

    public enum swMappingType_e
    {
        swMapPlanar = 0,
    }

    public enum swMessageBoxBtn_e
    {
        swMbAbortRetryIgnore = 0,
        swMbOk = 1,
        swMbOkCancel = 2,
        swMbRetryCancel = 3,
        swMbYesNo = 4,
        swMbYesNoCancel = 5,
    }

    public enum swMessageBoxIcon_e
    {
        swMbInformation = 0,
        swMbQuestion = 1,
        swMbStop = 2,
        swMbWarning = 3,
    }

    public enum swMessageBoxResult_e
    {
        swMbHitAbort = 0,
        swMbHitCancel = 1,
        swMbHitIgnore = 2,
        swMbHitNo = 3,
        swMbHitOk = 4,
        swMbHitRetry = 5,
        swMbHitYes = 6,
    }

    public enum swMoveRollbackBarTo_e
    {
        swMoveRollbackBarToBeforeFeature = 0,
        swMoveRollbackBarToEnd = 1,
    }

    public enum swOpenDocOptions_e
    {
        swOpenDocOptions_Silent = 1,
    }

    public enum swParamType_e
    {
        swParamTypeString = 0,
    }

    public enum swPropMgrPageComboBoxStyle_e
    {
        swPropMgrPageComboBoxStyle_AvoidSelectionText = 0,
    }

    public enum swPropertyManagerPageControlLeftAlign_e
    {
        swControlAlign_Indent = 0,
        swControlAlign_LeftEdge = 1,
    }

    public enum swPropertyManagerPageControlType_e
    {
        swControlType_Button = 0,
        swControlType_Checkbox = 4,
        swControlType_Combobox = 1,
        swControlType_Icons = 2,
        swControlType_Option = 3,
    }

    public enum swPropertyManagerPageOptionStyle_e
    {
        swOptionFirstInGroup = 0,
    }

    public enum swPropertyManagerPageOptions_e
    {
        swPropertyManagerOptions_CancelButton = 1,
        swPropertyManagerOptions_OkayButton = 2,
    }

    public enum swRefPlaneReferenceConstraints_e
    {
        swRefPlaneReferenceConstraint_Distance = 8,
    }

    /// <summary>
    /// Here swSaveAsOptions_Silent is 2; in the host it is 1.
    /// </summary>
    public enum swSaveAsOptions_e
    {
        swSaveAsOptions_AvoidRebuildOnSave = 1,
        swSaveAsOptions_Silent = 2,
    }

    public enum swSaveAsVersion_e
    {
        swSaveAsCurrentVersion = 0,
    }

    public enum swSaveEventType_e
    {
        Warning = 0,
    }

    public enum swSelectType_e
    {
        swSelNOTHING = 0,
        swSelEDGES = 1,
        swSelFACES = 2,
        swSelVERTICES = 3,
        swSelDATUMPLANES = 4,
        swSelSKETCHES = 9,
        swSelSKETCHSEGS = 10,
        swSelSKETCHPOINTS = 11,
        swSelNOTES = 15,
        swSelCOMPONENTS = 20,
        swSelBODYFEATURES = 22,
        swSelCOORDSYS = 61,
    }

    /// <summary>
    /// Views are numbered from 0 here, starting with swBackView; the host starts with swFrontView
    /// at 1 and swBackView at 2.
    /// </summary>
    public enum swStandardViews_e
    {
        swBackView = 0,
        swBottomView = 1,
        swFrontView = 2,
        swLeftView = 3,
        swRightView = 4,
        swTopView = 5,
    }

    public enum swTextJustification_e
    {
        swTextJustificationCenter = 0,
    }

    public enum swThickenDirection_e
    {
        swThickenBothSides = 0,
        swThickenDirection_Both = swThickenBothSides,
    }

    public enum swTreeControlItemType_e
    {
        swFeatureManagerItem_Unsupported = 0,
        swFeatureManagerItem_Feature = 1,
        swFeatureManagerItem_Component = 2,
    }

    public enum swUserPreferenceToggle_e
    {
        swShadedFaceHighlight = 0,
        swSketchInference = 1,
        swStoreDecalsInModelForDistribution = 2,
    }

}
