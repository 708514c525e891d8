' Option values shared by the options classes and the parts that read them. Spellings the
' callers use for the same meaning are aliases of one member.

''' <summary>Length unit shown in the program and used by the IDF export (CwLm* names).</summary>
Public Enum CwLmDisplayUnit
    eSameAsCAD = 0
    eMM = 1
    eINCH = 2
    eMILS = eINCH
End Enum

''' <summary>Unit of a stored component height; mm is 0 (the CAD host's units), as its other writers and its readers take it.</summary>
Public Enum DisplayUnit
    eSameAsCAD = 0
    eMM = eSameAsCAD
    eINCH = 2
End Enum

''' <summary>Character set of an imported IDF or PADS file.</summary>
Public Enum CWENCODING
    cwASCII = 0
    cwJIS = 1
    cwUTF8 = 2
End Enum

Public Enum CwLmFileEncoding
    eIDF_ASCII = CWENCODING.cwASCII
    eIDF_JIS = CWENCODING.cwJIS
    eIDF_EUROPE = CWENCODING.cwUTF8
    ePADS_ASCII = CWENCODING.cwASCII
    ePADS_JIS = CWENCODING.cwJIS
    ePADS_EUROPE = CWENCODING.cwUTF8
End Enum

''' <summary>Owner given to holes exported without one (index of the options list).</summary>
Public Enum CwLmHoleOwner
    eHole_HOLE_OWNER_NONE = 0
    eHole_HOLE_OWNER_ECAD = 1
    eHole_HOLE_OWNER_MCAD = 2
End Enum

''' <summary>Type given to holes exported without one (index of the options list).</summary>
Public Enum CwLmHoleType
    eHole_HOLE_AGNOSTIC = 0
    eHole_HOLE_NPTH = 1
    eHole_HOLE_PTH = 2
    eHole_HOLE_BOARD = 3
    eHole_HOLE_COMPONENT = 4
End Enum

''' <summary>Unit of an exported PADS file.</summary>
Public Enum PADSUNITS
    Mils = 0
    Metric = 1
    Inch = 2
    MicroInch = 3
End Enum

Public Enum CwPADSDisplayUnit
    eSameAsCAD = PADSUNITS.Mils
    eMil = PADSUNITS.Metric
    eTen_Mils = PADSUNITS.Inch
    eMm = PADSUNITS.MicroInch
End Enum

''' <summary>Length unit of an exported EDMD (IDX) file.</summary>
Public Enum CWEDMDDisplayUnits
    eMil = 0
    eSameAsCAD = 1
    eMm = 2
End Enum

''' <summary>Schema version of an exported EDMD file.</summary>
Public Enum XMLVersions
    eXMLv01 = 0
    eXMLv02 = 1
    eXMLv03 = 2
End Enum

Public Enum ProStepVersion
    eVersionOneDotTwo = XMLVersions.eXMLv01
    eVersionTwo = XMLVersions.eXMLv02
    eVersionThree = XMLVersions.eXMLv03
End Enum

''' <summary>How EDMD files reach the other side.</summary>
Public Enum eEMDMDTransfer
    eFileTransfer = 0
    eEmail = 1
End Enum

''' <summary>File format of an EDMD export.</summary>
Public Enum FileFormatOption
    eIDX = 0
    eIDZ = 1
End Enum

Public Enum eProStepFileFormat
    eIDZFormat = FileFormatOption.eIDZ
    eIDXFormat = FileFormatOption.eIDX
End Enum

''' <summary>Whether each EDMD change goes to a new file or is added to one file.</summary>
Public Enum HandleChangeOption
    eCreateNew = 0
    eUpdate = 1
End Enum

Public Enum eProStepIDZChangeFile
    eUpdateFile = HandleChangeOption.eUpdate
    eCreateNewFile = HandleChangeOption.eCreateNew
End Enum

''' <summary>How collaborative spaces are searched.</summary>
Public Enum SearchCriterion
    nameBased = 0
    titleBased = 1
    eEcadComponent = titleBased
End Enum

''' <summary>Sort order of the component tree.</summary>
Public Enum eTreeSortOrder
    eNone = 0
    eAscending = 1
    eDescending = 2
End Enum

''' <summary>Delimiter between the primary and secondary names in the component tree.</summary>
Public Enum eDelimeter
    eUnderscore = 0
    eDash = 1
    eParentheses = 2
    eBrackets = 3
    eParentCheck = 4
    eBracketCheck = 5
End Enum

''' <summary>How copper features are modelled.</summary>
Public Enum eCopperModelling
    eCM_Extrusion = 0
    eCM_FilledArea = 1
    eCM_HoleFeature = 2
End Enum

''' <summary>Last answer given when a board or component model already exists.</summary>
Public Enum eOverwriteStatus
    eNotAsked = 0
    eSelectToOverwriteBoard = 1
    eSelectToUseExistingBoard = 2
    eCancelToOverwrite = 3
End Enum

''' <summary>State of the connection to the collaboration platform (SW3DExperienceState).</summary>
Public Enum eSW3DEXP
    SW3DEXPSTATE_3DEXPRessOFF = 0
    SW3DEXPSTATE_FileOpen = 1
End Enum

Public Enum eCWSW3DExperienceState
    StateOff = 0
    State3DX = 1
End Enum

''' <summary>Item of the platform login information.</summary>
Public Enum UserLoginInfoType
    Tenant = 0
    Username = 1
    Password = 2
    RoleName = 3
End Enum

''' <summary>Option values read by the IDF export.</summary>
Public Class options

    Public Enum EnumExportUnits
        idf_SameAsCAD = 0
        idf_Metric = 1
        idf_MilsTenthMil = 2
        idf_MilsHundredthMil = 3
    End Enum

    Public Enum EnumExportDelimiter
        Period = 0
        Comma = 1
    End Enum

    Public Enum EnumBlankFilename
        _False = 0
        _True = 1
    End Enum

End Class
