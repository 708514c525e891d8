Imports System.Security.Cryptography
Imports belbeLor
Imports cwEDMDUDT
Imports cwLanguage
Imports cwUDTDEF
Imports DevComponents.DotNetBar
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorksTools

Partial Public Class clsSWFunc

    ''' <summary>
    ''' GetClientRect fills lpRect with the client area in client coordinates, so Left and Top are
    ''' always 0 and Right and Bottom give the width and height. It returns False on failure. The
    ''' window is one of this program's, found by its handle.
    ''' </summary>
    Private Shared Function GetClientRect(ByVal hWnd As IntPtr, ByRef lpRect As RECT) As Boolean
        Dim objWindow As Control = Control.FromHandle(hWnd)
        If objWindow Is Nothing Then Return False
        lpRect.Left = 0
        lpRect.Top = 0
        lpRect.Right = objWindow.ClientSize.Width
        lpRect.Bottom = objWindow.ClientSize.Height
        Return True
    End Function

#Region " Private and Public Member Variables "

    'Class Instance
    Private Shared mInstance As clsSWFunc

    ' Local variables
    Private swProcess As Process

    'SolidWorks stuff

    'placed all model access variables as private only accessible by property after correcting the Memry leaks
    Private WithEvents objSWApp As SldWorks
    ''' <summary>
    ''' Assigning a WithEvents field unhooks its Handles methods from the old object and hooks them
    ''' to the new one. Setting it to Nothing stops the events.
    ''' </summary>
    Private WithEvents objSWModel As SolidWorks.Interop.sldworks.ModelDoc2
    Private WithEvents objSWTestModel As SolidWorks.Interop.sldworks.ModelDoc2
    Private WithEvents objSWBoardModel As SolidWorks.Interop.sldworks.ModelDoc2

    Private WithEvents objSWAssy As AssemblyDoc
    Private WithEvents objHook As New WinHooks.LocalWindowsHook(WinHooks.HookType.WH_KEYBOARD)
    Private objSWInternal As SWDSInternalLib.SldWorksDSInternal
    Private WithEvents AssyEventHandler As AssemblyEventHandler
    Private WithEvents PartDocEventHandler As PartEventHandler
    ''' <summary>
    ''' A Hashtable is untyped, so values read from it must be cast back to the stored document
    ''' type.
    ''' </summary>
    Private openAssyDocs As Hashtable
    Private openPartDocs As Hashtable

    Private WithEvents objSWProperties As frmSWProperties

    ' Attribute internal variables
    Private swAttDef As SolidWorks.Interop.sldworks.AttributeDef
    Private swAttDef2010 As SolidWorks.Interop.sldworks.AttributeDef

    Private AttIdentifierValue As Parameter
    Private AttRefDesValue As Parameter
    Private AttPartNoValue As Parameter
    Private AttPackValue As Parameter

    'Sketch attribute
    Private swSketchAttDef As AttributeDef
    Private sketchAttIdentifierValue As Parameter

    ' ***
    ' *** Internal Objects
    ' ***
    Private objUDTDEF As clsUDTDEF

    Private AssyAlignment As Byte
    Private SketchPlaneName As String

    Private swVersion As Integer
    'added to check the cancel scan
    'Variable to set status of Attributes registration

    ' *** added following variables to maintain the refdes name throughout the export wizard session
    Private cachedPlatedHoles As clsBaseComponent
    Private cachedUnplatedHoles As clsBaseComponent
    'Added for Tab Page
    Private swTaskPane As TaskpaneView
    Private swTaskPaneUDTTree As TaskpaneView
    Private WithEvents objExpWizard As New ctlExportWizard()
    Private objBoardComponent As Component2
    Private BoardZMax As Double
    Private BoardZMin As Double
    Private BoardZCtr As Double
    Private isAssy As Boolean

    Private objSWProgressBar As UserProgressBar


    Private objTopFace As Feature
    Private objBottomFace As Feature
    Private strTopFaceName As String
    Private strBottomFaceName As String
    Public topTracesBMP As String
    Public bottomTracesBMP As String

    'added for resolving Sync modification issues

    'Added For By Designer Event 
    Event FillModifiedHolesList As FillModifiedHolesListEventHandler
    Event HighlighFeature As HighlighFeatureEventHandler

    'added for the inhibit cutlist
    Public Event SWKeypress As SWKeypressEventHandler

    Event FillModifiedKeepoutList As FillModifiedKeepoutListEventHandler
    Event GetBoardSideofCurrKeepout As GetBoardSideofCurrKeepoutEventHandler
    Event GenerateNamesForHoleFeatures As GenerateNamesForHoleFeaturesEventHandler
    Event GetCustomNamesAndState As GetCustomNamesAndStateEventHandler

#End Region
End Class
