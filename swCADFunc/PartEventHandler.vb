' Connects one open part document to the CircuitWorks add-in, like the assembly handler but
' without a tree. Each selected object is passed to the task pane. When a face (selection type 2)
' is accepted, the name TopFace is first removed from any face holding it and then given to the
' newly selected face. Added items of entity type 3 are looked up by name as features and also
' sent to the task pane. Closing removes the export wizard and detaches handlers, and ClearObjects
' drops the stored add-in, part, document and application references.
Public Partial Class PartEventHandler
    Inherits DocumentEventHandler

    Private WithEvents iPart As SolidWorks.Interop.sldworks.PartDoc

    Public Overrides Function Init(ByVal sw As SolidWorks.Interop.sldworks.SldWorks, ByVal addin As clsSWFunc, ByVal model As SolidWorks.Interop.sldworks.ModelDoc2) As Boolean

        userAddin = addin
        iPart = model
        iDocument = iPart
        iSwApp = sw


    End Function

    Function PartDoc_DestroyNotify() As Integer
        'This would be good when closing CircuitWorks.  Called twice?
        userAddin.RemoveExportWizard()

        DetachEventHandlers()

        Return 0

    End Function


    Function PartDoc_NewSelectionNotify() As Integer
        NewSelectionMadeOrAdded()

        Return 0
    End Function
    Private Sub NewSelectionMadeOrAdded()
        '19990410  Fixed a problem with the end face

        Dim swSelMgr As SolidWorks.Interop.sldworks.SelectionMgr = iPart.SelectionManager

        Dim numObjects As Long
        numObjects = swSelMgr.GetSelectedObjectCount()

        Dim ii As Long

        For ii = 1 To numObjects
            Dim nSelType As Long
            nSelType = swSelMgr.GetSelectedObjectType2(ii)

            Dim swSelObject As Object
            swSelObject = swSelMgr.GetSelectedObject5(ii)
            Dim res As Boolean
            res = userAddin.AddSelectionToTaskPane(swSelObject, nSelType)

            'usually modify the selection as you wish.
            If (2 = nSelType And res) Then
                Dim face As SolidWorks.Interop.sldworks.Face2
                face = iPart.GetEntityByName("TopFace", 2)

                If Not IsNothing(face) Then
                    Dim retval As Boolean
                    retval = iPart.DeleteEntityName(face)
                End If
                Dim retval2 As Boolean
                retval2 = iPart.SetEntityName(swSelObject, "TopFace")


            End If

        Next ii

    End Sub
    Function PartDoc_AddItemNotify(ByVal EntityType As Integer, ByVal itemName As String) As Integer

        '9.93 code citation
        If EntityType = 3 Then
            Dim swFeat As SolidWorks.Interop.sldworks.Feature
            swFeat = iPart.FeatureByName(itemName)

            If Not swFeat Is Nothing Then
                userAddin.AddSelectionToTaskPane(swFeat, swFeat.GetTypeName)
            End If
        End If

        Return 0
    End Function
    Public Sub ClearObjects()
        userAddin = Nothing
        iPart = Nothing
        iDocument = Nothing
        iSwApp = Nothing
    End Sub

End Class
