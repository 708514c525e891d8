Imports System.Windows.Forms

''' <summary>
''' Handles one assembly document's events and keeps its CircuitWorks tab in step with the model.
''' TreeDirty, TreeBusy and TreeVisible decide when the tree is rebuilt.
''' </summary>
Public Class AssemblyEventHandler
    Inherits DocumentEventHandler

    Private WithEvents iAssembly As SolidWorks.Interop.sldworks.AssemblyDoc
    Private WithEvents objSWFeatMgrTab As SolidWorks.Interop.sldworks.FeatMgrView
    Private WithEvents objCWTree As cwUDTTree.ctlUDTTree
    Private objRevisions As cwUDTDEF.clsECADRevisions
    Private SuspendNotifications As Boolean = False
    Public TreeDirty As Boolean = True
    ''' <summary>
    ''' Guards against re-entry: while a rebuild runs, further rebuild calls return False and the
    ''' add-item and regen handlers leave the tree alone.
    ''' </summary>
    Private TreeBusy As Boolean = False
    Private TreeVisible As Boolean = False

    Public Overrides Function Init(ByVal sw As SolidWorks.Interop.sldworks.SldWorks, ByVal addin As SwAddin, ByVal model As SolidWorks.Interop.sldworks.ModelDoc2) As Boolean
        userAddin = addin
        Me.iAssembly = model
        Me.iDocument = Me.iAssembly
        Me.iSwApp = sw

        'Add a Feature Manager Tab...
        AddFeatureMgrTab()

    End Function

    Function HasTreeBeenBuilt() As Boolean
        If objRevisions Is Nothing Then
            HasTreeBeenBuilt = False
        Else
            HasTreeBeenBuilt = True
        End If
    End Function

    Private Function AddFeatureMgrTab() As Boolean

        Dim objBitMapHandler As New SolidWorksTools.File.BitmapHandler()
        Dim BmpPath As String = ""
        Dim View As SolidWorks.Interop.sldworks.ModelViewManager
        Dim MyAssembly As System.Reflection.Assembly

        Try

            ' Get the assembly holding the bitmap resource.
            MyAssembly = System.Reflection.Assembly.GetAssembly(Me.GetType)

            BmpPath = objBitMapHandler.CreateFileFromResourceBitmap("cwSWAddIn.FeatureManager.bmp", MyAssembly)

            'Add the feature manager Tab...
            View = iDocument.ModelViewManager
            ' The control is created from this class ID; GetControl below is expected to return a
            ' ctlUDTTree.
            objSWFeatMgrTab = View.CreateFeatureMgrControl2(BmpPath, "{39F4D805-EEA4-3C08-8354-1250A611DC1D}", "", "CircuitWorks", 0)

            'Get the ctlUDTTree UserControl from the Feature Manager Tab...
            If Not (objSWFeatMgrTab Is Nothing) Then
                objCWTree = objSWFeatMgrTab.GetControl
                iDocument.FeatureManagerSplitterPosition = 0
            End If

            Return True

        Catch ex As System.Exception
            DevComponents.DotNetBar.MessageBoxEx.Show("Error adding CircuitWorks Feature Manager: " & ex.ToString(), "CircuitWorks", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        Finally
            MyAssembly = Nothing
            ' The bitmap handler is disposed on both the success and failure paths.
            objBitMapHandler.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Rebuilding is deferred until the tab is shown, so changes made while it is hidden only mark
    ''' the tree dirty.
    ''' </summary>
    Private Function objSWFeatMgrTab_ActivateNotify(ByRef View As Object) As Integer
        TreeVisible = True

        If TreeDirty And Not TreeBusy Then
            'Populate tree if required...
            RebuildCWFMTree(False)
        End If
    End Function

    Public Function RebuildCWFMTree(ByVal ForceRebuild As Boolean) As Boolean

        Dim Disp As Boolean, Abort As Boolean
        Dim Result As Boolean
        Dim nTop As Byte

        If TreeBusy Then Return False

        TreeBusy = True

        ' And binds tighter than Or here, so ForceRebuild rebuilds even when the tab is hidden or
        ' the tree is clean, while a normal call needs both TreeVisible and TreeDirty.
        Try   'Prevent.net error when a form is being used.

            'Populate the tree if it is visible and dirty................
            If TreeVisible And TreeDirty Or ForceRebuild Then

                'Show that we are busy...
                Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

                'Clear tree...
                If Not (objCWTree Is Nothing) Then objCWTree.Refresh()

                'Re-establish Active Doc.......
                swCADFunc.clsSWFunc.Instance.SetActiveDoc()

                'Handle opened view only documents...(Can't set prop for an opened view only doc.)
                If iAssembly.IsOpenedViewOnly Then
                    ' TreeDirty stays True, so the next activation of the tab tries again.
                    DevComponents.DotNetBar.MessageBoxEx.Show(cwLanguage.clsLanguage.langStr(1389), "CircuitWorks", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Else

                    'Check that assembly is aligned with the default
                    'view in CircuitWorks DB.  Used mainly for mechanical
                    'assemblies (pcb's must meet strict rules, so for the most part
                    'they are OK.
                    'Check for CircuitWorks Object file in SW File
                    nTop = swCADFunc.clsSWFunc.Instance.GetCurrentAssyAlignment()

                    If nTop = 0 Then
                        'No alignment info stored in CircuitWorks Object File.
                        Abort = swCADFunc.clsSWFunc.Instance.PromptUserForAligment(nTop)

                        ' A False return from the prompt is handled as the user cancelling; the
                        ' function then returns False with the tree left dirty.
                        If Not Abort Then
                            'User cancel, so exit with tree dirty, since it has not been rebuilt...
                            TreeDirty = True
                            ' Exit Function skips the reset at the end of this function, so
                            ' TreeBusy must be cleared here or every later rebuild would be
                            ' refused.
                            TreeBusy = False
                            DevComponents.DotNetBar.MessageBoxEx.Show(cwLanguage.clsLanguage.langStr(1390), "CircuitWorks", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Function
                        End If
                    End If

                    ' If nTop is still 0 after the prompt, nothing is exported and the tree stays
                    ' dirty.
                    If nTop > 0 Then
                        'Extract all component and board data from Solidworks file and put into an array....
                        Disp = cwOPTDEF.clsOptions.Instance.AddOnExport
                        cwOPTDEF.clsOptions.Instance.AddOnExport = False
                        ' objRevisions is replaced even when Result is False, so HasTreeBeenBuilt
                        ' reports True after any export attempt.
                        Try
                            objRevisions = swCADFunc.clsSWFunc.Instance.ExportAssembly(Result, True)
                        Finally
                            cwOPTDEF.clsOptions.Instance.AddOnExport = Disp
                        End Try

                        ' TreeDirty is cleared below whether or not the export succeeded, so a
                        ' failed export is retried only after the next change or a forced rebuild.
                        If Result = True Then
                            'Verify the component data with any stored locally...
                            MarkLibraryComponents(objRevisions.objECAD)

                            If Not (objCWTree Is Nothing) Then
                                'Populate the User Control Tree...
                                objCWTree.ShowData(objRevisions, 2, False)
                            End If

                        End If

                        'Reset Mouse Icon...
                        Cursor.Current = System.Windows.Forms.Cursors.Default 'Arrow

                        'Mark tree as up-to-date...
                        TreeDirty = False

                    End If                 'Check that Solidworks file is aligned with the CWDB default view (i.e. nTop > 0)..... 

                End If

            End If                'TreeVisible and Dirty

        Catch ex As System.Exception
            DevComponents.DotNetBar.MessageBoxEx.Show("Error enabling CircuitWorks Feature Manager: " & ex.ToString(), "CircuitWorks", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        'Clear the rebuild indicator...
        TreeBusy = False

        Return Result

    End Function

    ''' <summary>
    ''' Only board 0 is checked, and an empty board returns True. The caller does not use the return
    ''' value.
    ''' </summary>
    Private Function MarkLibraryComponents(ByRef objECADin As cwUDTDEF.clsUDTDEF) As Boolean

        Dim nCpt As Integer
        Dim Exist As Boolean

        Try
            For nCpt = 0 To objECADin.Boards(0).nComponents - 1
                Exist = belbeLor.clsLibrary.Instance.IsComponentInLibrary(objECADin.Boards(0).Components(nCpt), False, True, False)
            Next

            Return True

        Catch ex As Exception
            Return False

        End Try

    End Function

    Private Function objSWFeatMgrTab_DeactivateNotify(ByRef View As Object) As Integer
        TreeVisible = False
    End Function

    ''' <summary>
    ''' The node arguments are not used; the part opened is the component of the first item
    ''' currently selected in the model.
    ''' </summary>
    Private Sub objCWTree_BuildinCAD(ByVal Rev As Integer, ByVal Node As String, ByVal Cpt As Integer, ByVal Inst As Integer) Handles objCWTree.BuildinCAD

        Dim objModelDoc As SolidWorks.Interop.sldworks.ModelDoc2
        Dim objComponent As SolidWorks.Interop.sldworks.Component2
        Dim ObjSelMgr As SolidWorks.Interop.sldworks.SelectionMgr
        Dim Comp As Object

        'Get a handle to the object selected...
        ObjSelMgr = iAssembly.SelectionManager
        Comp = ObjSelMgr.GetSelectedObject5(1)

        'Get a handle to the component...
        objComponent = ObjSelMgr.GetSelectedObjectsComponent2(1)

        ' Nothing is opened when the selection is not a component.
        If Not objComponent Is Nothing Then
            'Get a handle to the Component's ModelDoc....
            objModelDoc = objComponent.GetModelDoc

            'Open the component..
            If Not objModelDoc Is Nothing Then
                swCADFunc.clsSWFunc.Instance.OpenCADPart(objModelDoc.GetPathName, "")
            End If
        End If

    End Sub

    Private Sub objCWTree_NodeChanged(ByVal Rev As Integer, ByVal Node As String, ByVal Cpt As Integer, ByVal Inst As Integer) Handles objCWTree.NodeChanged

        UpdateSWProperties(Node, Cpt, Inst, True)

    End Sub

    Private Sub objCWTree_NodeSelected(ByVal Rev As Integer, ByVal Node As String, ByVal Cpt As Integer, ByVal Inst As Integer) Handles objCWTree.NodeSelected

        ZoomSelected(Node, Cpt, Inst, False)
        userAddin.ShowProperties(objRevisions, Node, Cpt, Inst, False)

    End Sub

    Private Sub objCWTree_Properties(ByVal Rev As Integer, ByVal Node As String, ByVal Cpt As Integer, ByVal Inst As Integer) Handles objCWTree.Properties

        userAddin.ShowProperties(objRevisions, Node, Cpt, Inst, True)

    End Sub

    Private Sub objCWTree_ZoomExtents() Handles objCWTree.ZoomExtents

        swCADFunc.clsSWFunc.Instance.ZoomExtents()

    End Sub

    Private Sub objCWTree_ZoomSelected(ByVal Rev As Integer, ByVal Node As String, ByVal Cpt As Integer, ByVal Inst As Integer) Handles objCWTree.ZoomSelected

        ZoomSelected(Node, Cpt, Inst, True)

    End Sub

    Public Sub ShowSelItemProperties(ByVal ShowForm As Boolean)

        Dim Result As Boolean
        Dim CWID As String = ""
        Dim SWID As String = ""
        Dim ID() As String
        Dim Node As String
        Dim Cpt As Integer, Inst As Integer

        Try
            If (objRevisions Is Nothing) Then
                ' The rebuild is forced only when the form is requested; on a plain selection
                ' change with no tree, IDfromCADID returns "" and nothing is shown.
                If ShowForm Then RebuildCWFMTree(True)
            End If

            'Get the CW Properties for the selected component or board instance...
            Result = swCADFunc.clsSWFunc.Instance.GetSelectedItemProperties("", "", "", CWID, SWID)

            If Result Then
                If CWID = "" And Not SWID = "" Then
                    'No cwID yet stored with sw doc, so let's refer to the stored directory dtring from creation...
                    CWID = IDfromCADID(SWID)
                End If

                If Not CWID = "" Then
                    ' The ID must have at least three comma-separated fields with numeric second
                    ' and third fields; otherwise the exception is swallowed below.
                    ID = Split(CWID, ",")

                    Node = ID(0)
                    Cpt = CInt(ID(1))
                    Inst = CInt(ID(2))

                    'Select the correct node in the cwFMTree...
                    If Not objCWTree Is Nothing Then
                        ' Tree tags are one-based and prefixed with "1,", while the stored ID is
                        ' zero-based: "CO,3,0" selects tag "1,CO,4,1" and shows component 4,
                        ' instance 1.
                        objCWTree.FindNodeByTag("1," & Node & "," & (Cpt + 1) & "," & (Inst + 1))
                    End If

                    'Display the cwProperties for this node
                    userAddin.ShowProperties(objRevisions, Node, Cpt + 1, Inst + 1, ShowForm)

                End If

            End If

        Catch ex As Exception
            'muted to avoid error indication in CircuitWorks FM tab when part highlighted...

        End Try

    End Sub

    ''' <summary>
    ''' Returns the zero-based "CO,component,instance" ID of the first instance on board 0 whose CAD
    ''' feature matches, or "" when there is no tree or no match.
    ''' </summary>
    Private Function IDfromCADID(ByVal SWNameIn As String) As String

        Dim i As Integer, j As Integer

        If objRevisions Is Nothing Then
            Return ""
        End If

        'Check for a match...
        For i = 0 To objRevisions.objECAD.Boards(0).nComponents - 1
            For j = 0 To objRevisions.objECAD.Boards(0).Components(i).nInstances - 1
                'Check for a match...
                If objRevisions.objECAD.Boards(0).Components(i).Instances(j).AssociatedCADFeature = SWNameIn Then
                    Return "CO" & "," & i & "," & j
                End If
            Next
        Next

        Return ""

    End Function

    ''' <summary>
    ''' CptNoIn and InstNoIn are one-based tree indices; InstNoIn 0 means the component node itself,
    ''' which zooms to its first instance. Only "CO" nodes are handled, and objRevisions must exist.
    ''' </summary>
    Public Sub UpdateSWProperties(ByVal NodeIn As String, ByVal CptNoIn As Integer, _
                                  ByVal InstNoIn As Integer, ByVal RefreshCWTree As Boolean)

        Dim RefDes As String, ID As String
        Dim PartNumber As String, CADFeat As String
        Dim OnTop As Boolean
        Dim Index As String
        Dim Result As Boolean

        Try
    
            If NodeIn = "CO" Then
                'We only do this for CO's...
                'Set mouse pointer to hour glass...
                Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

                'Rename BODY2 in solidoworks component to the REFDES from the property pane...
                Index = objRevisions.objECAD.Boards(0).Components(CptNoIn - 1).Name

                If InstNoIn > 0 Then
                    'Change the CAD body name if a CO instance...before we potentially change pass the name to the body name since they must be the same
                    RefDes = objRevisions.objECAD.Boards(0).Components(CptNoIn - 1).Instances(InstNoIn - 1).RefDes
                    ' Arithmetic binds before &, so CptNoIn 4 and InstNoIn 1 store "CO,3,0", the
                    ' zero-based form that ShowSelItemProperties reads back.
                    ID = "CO" & "," & CptNoIn - 1 & "," & InstNoIn - 1

                    Result = swCADFunc.clsSWFunc.Instance.SetSelectedItemProperties("", "", RefDes, ID)
                Else
                    Index = objRevisions.objECAD.Boards(0).Components(CptNoIn - 1).Name
                    PartNumber = objRevisions.objECAD.Boards(0).Components(CptNoIn - 1).PartNumber
                    CADFeat = objRevisions.objECAD.Boards(0).Components(CptNoIn - 1).Instances(0).AssociatedCADFeature
                    OnTop = objRevisions.objECAD.Boards(0).Components(CptNoIn - 1).Instances(0).OnTop

                    'Need to zoom into view of CAD component before showing properites...
                    SuspendNotifications = True
                    Try
                        Result = swCADFunc.clsSWFunc.Instance.ZoomByName(CADFeat, OnTop, True)

                        Result = swCADFunc.clsSWFunc.Instance.SetSelectedItemProperties(Index, PartNumber, "", "")
                    Finally
                        SuspendNotifications = False
                    End Try

                End If

                If Result Then
                    'Update cw tree in addition...
                    If RefreshCWTree Then
                        objCWTree.RefreshTree("CO", True, True)
                    End If

                    'Reset mouse pointer...
                    Cursor.Current = System.Windows.Forms.Cursors.Default
                Else
                    Cursor.Current = System.Windows.Forms.Cursors.Default
                    DevComponents.DotNetBar.MessageBoxEx.Show(cwLanguage.clsLanguage.langStr(502, "CircuitWorks"), "CircuitWorks", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If

            End If

        Catch ex As Exception
            'Muted message...occurs periodically withotu resons/explanation'

        End Try

    End Sub

    Public Sub ZoomSelected(ByVal Node As String, ByVal Cpt As Integer, ByVal Inst As Integer, ByVal Zoom As Boolean)

        Dim itemName As String
        Dim OnTSide As Boolean, Result As Boolean

        Try
            ' Only component instance nodes zoom; component-level nodes (Inst 0) and other node
            ' types do nothing.
            Select Case Node
                Case ("CO")
                    'Deal with regular devices...
                    If Cpt > 0 And Inst > 0 Then
                        'Tree indices are one-based, component and instance arrays zero-based...
                        itemName = objRevisions.objECAD.Boards(0).Components(Cpt - 1).Instances(Inst - 1).AssociatedCADFeature
                        OnTSide = objRevisions.objECAD.Boards(0).Components(Cpt - 1).Instances(Inst - 1).OnTop

                        ' The third argument is the inverse of Zoom, so a click passes True and an
                        ' explicit zoom request passes False.
                        Result = swCADFunc.clsSWFunc.Instance.ZoomByName(itemName, OnTSide, Not Zoom)

                        'If result = false, object is hidden.
                        If Not Result Then DevComponents.DotNetBar.MessageBoxEx.Show(cwLanguage.clsLanguage.langStr(506, itemName), "CircuitWorks", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
            End Select

        Catch ex As Exception
            'Muted message...occurs periodically withotu clear explanation'

        End Try

    End Sub

    ''' <summary>
    ''' Event handlers are detached before the properties form is closed, so no event reaches this
    ''' handler after the document is gone.
    ''' </summary>
    Public Function AssemblyDoc_DestroyNotify() As Integer
        'Closing...

        DetachEventHandlers()

        'Close the list view control
        userAddin.ClosePropertiesForm()


    End Function

    Public Function AssemblyDoc_NewSelectionNotify() As Integer
        If Not SuspendNotifications Then
            ShowSelItemProperties(False)
        End If
    End Function

    Private Function AssemblyDoc_AddItemNotify(ByVal EntityType As Integer, ByVal itemName As String) As Integer
        'Rebuild the CW Feature Manager only if the system is not already busy...
        'Mark the tree as dirty, and it will rebuild next time it is activated... if not oerwise active...
        If Not TreeBusy Then
            ' The tree rebuilds now only if the tab is visible; otherwise it stays dirty until
            ' ActivateNotify.
            TreeDirty = True
            RebuildCWFMTree(False)
        End If
    End Function

    Private Function AssemblyDoc_RegenPostNotify() As Integer
        If Not TreeBusy Then
            TreeDirty = True
            RebuildCWFMTree(False)
        End If
    End Function

    Private Function AssemblyDoc_FileSaveAsNotify(ByVal FileName As String) As Integer

        Dim CWSourceFile As String
        Dim ecadFileName As String
        Dim exist As Boolean
        Dim cProps As SolidWorks.Interop.sldworks.CustomPropertyManager

        ecadFileName = ""

        'Check to see if an EDMD directory structure has been created.
        If Not iDocument Is Nothing Then
            cProps = iDocument.Extension.CustomPropertyManager("")
            ' The raw value of CW_SourceFile, not the resolved one, is passed on. When the
            ' property is absent, the save changes nothing here.
            exist = cProps.Get3("CW_SourceFile", True, CWSourceFile, ecadFileName)

            If exist Then
                'Update the EDMD directory...
                EDMD.EDMDMain.SetExternalLocation(CWSourceFile, FileName, True, cwOPTDEF.clsOptions.Instance.GetEDMDDecimalDelimiter())
            End If
        End If

    End Function

End Class
