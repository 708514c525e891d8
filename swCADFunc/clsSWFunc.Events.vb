Imports SolidWorks.Interop.sldworks

Partial Public Class clsSWFunc

#Region " Host Event Handlers "

    ''' <summary>
    ''' Follows the host application's events and every document already open. Without a
    ''' connected application nothing is followed.
    ''' </summary>
    Public Sub AttachEventHandlers()
        openAssyDocs = New Hashtable
        openPartDocs = New Hashtable
        If objSWApp Is Nothing Then Exit Sub

        AddHandler objSWApp.DocumentLoadNotify2, AddressOf objSWApp_DocumentLoadNotify2
        AddHandler objSWApp.FileOpenPostNotify, AddressOf objSWApp_FileOpenPostNotify
        AddHandler objSWApp.ActiveDocChangeNotify, AddressOf objSWApp_ActiveDocChangeNotify
        AddHandler objSWApp.DestroyNotify, AddressOf objSWApp_DestroyNotify

        AttachEventsToAllDocuments()
    End Sub

    ''' <summary>
    ''' Stops following the application and each followed document.
    ''' </summary>
    Public Sub DetachEventHandlers()
        If Not objSWApp Is Nothing Then
            RemoveHandler objSWApp.DocumentLoadNotify2, AddressOf objSWApp_DocumentLoadNotify2
            RemoveHandler objSWApp.FileOpenPostNotify, AddressOf objSWApp_FileOpenPostNotify
            RemoveHandler objSWApp.ActiveDocChangeNotify, AddressOf objSWApp_ActiveDocChangeNotify
            RemoveHandler objSWApp.DestroyNotify, AddressOf objSWApp_DestroyNotify
        End If

        If Not openAssyDocs Is Nothing Then
            For Each docHandler As DocumentEventHandler In New ArrayList(openAssyDocs.Values)
                docHandler.DetachEventHandlers()
            Next
        End If
        If Not openPartDocs Is Nothing Then
            For Each docHandler As DocumentEventHandler In New ArrayList(openPartDocs.Values)
                docHandler.DetachEventHandlers()
            Next
        End If
    End Sub

    Private Sub AttachTaskPaneEventHandlers()
        AddHandler swTaskPane.TaskPaneActivateNotify, AddressOf swTaskPane_TaskPaneActivateNotify
        AddHandler swTaskPane.TaskPaneDestroyNotify, AddressOf swTaskPane_TaskPaneDestroyNotify
    End Sub

    Private Sub DetachTaskPaneEventHandlers()
        If swTaskPane Is Nothing Then Exit Sub
        RemoveHandler swTaskPane.TaskPaneActivateNotify, AddressOf swTaskPane_TaskPaneActivateNotify
        RemoveHandler swTaskPane.TaskPaneDestroyNotify, AddressOf swTaskPane_TaskPaneDestroyNotify
    End Sub

#End Region

    ''' <summary>
    ''' The platform connection states that GetSW3DExperienceState returns.
    ''' </summary>
    Public Enum State As Integer
        LoggedIn = 1
    End Enum

#Region " Component Positions "

    ''' <summary>
    ''' Moves the placed component of an instance, found by its reference designator, to the
    ''' instance's position and rotation. A top-side instance without a height of its own sits on
    ''' the board, BoardHeight mm up. With UseCWX the part's ECAD origin coordinate system is
    ''' placed there, as AddComponentsToAssembly places it. False when the instance is not in the
    ''' assembly.
    ''' </summary>
    Public Function UpdateComponentPosition(ByRef ComponentIn As cwUDTDEF.clsComponent, ByVal InstanceNo As Integer, ByVal BoardHeight As Double, ByVal UseCWX As Boolean, ByVal IsIDXFile As Boolean) As Boolean
        Dim objInstance As cwUDTDEF.clsInstance = ComponentIn.Instances(InstanceNo)
        If objInstance.OnTop And objInstance.Zpos = 0 Then objInstance.Zpos = BoardHeight
        Return PlaceInstance(ComponentIn, InstanceNo, UseCWX, "", IsIDXFile)
    End Function

    ''' <summary>
    ''' As UpdateComponentPosition, for an instance whose height the model already holds; the
    ''' sense of underside rotations is that of the ECAD system SystemName.
    ''' </summary>
    Public Function UpdateComponentPosition2(ByRef ComponentIn As cwUDTDEF.clsComponent, ByVal InstanceNo As Integer, ByVal UseCWX As Boolean, ByVal SystemName As String) As Boolean
        Return PlaceInstance(ComponentIn, InstanceNo, UseCWX, SystemName, False)
    End Function

    Private Function PlaceInstance(ByVal ComponentIn As cwUDTDEF.clsComponent, ByVal InstanceNo As Integer, ByVal UseCWX As Boolean, ByVal SystemName As String, ByVal IsIDXFile As Boolean) As Boolean
        Try
            Dim bFound As Boolean = False
            Dim swComp As Component2 = GetComponentByRefDes(ComponentIn.Instances(InstanceNo).RefDes, bFound)
            If Not bFound Then Return False

            Dim Alignment As Byte = GetCurrentAssyAlignment()
            If Alignment = 0 Then Alignment = cwOPTDEF.clsOptions.Instance.Orientation
            Dim swMathUtil As MathUtility = objSWApp.GetMathUtility
            Dim swTransform As MathTransform = swMathUtil.CreateTransform(ComponentIn.Instances(InstanceNo).GetTransform(Alignment, cwOPTDEF.clsOptions.Instance.IsUndersideRotationClockwise(SystemName), IsIDXFile))

            If UseCWX Then
                Dim swModel As ModelDoc2 = swComp.GetModelDoc2
                Dim swUCS As Feature = swComp.FeatureByName(cwOPTDEF.clsOptions.Instance.UCSName)
                If swModel IsNot Nothing And swUCS IsNot Nothing Then
                    If Not swUCS.IsSuppressed Then
                        swTransform = CType(swMathUtil.CreateTransform(swModel.GetCoordinateSystemXformByName(swUCS.Name)), MathTransform).Multiply(swTransform)
                    End If
                End If
            End If

            swComp.Transform2 = swTransform
            objSWModel = objSWApp.ActiveDoc
            objSWModel.EditRebuild3()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region


    ''' <summary>
    ''' The handle of the CAD host's main window: that of the running host process, else that of
    ''' this process when the host has loaded the program. 0 when no window is found.
    ''' </summary>
    Public Function GetWindowHandle() As Integer
        Try
            Dim exeName As String = IO.Path.GetFileNameWithoutExtension(GetCADExePath())
            If exeName <> "" Then
                For Each objProcess As Process In Process.GetProcessesByName(exeName)
                    If objProcess.MainWindowHandle <> IntPtr.Zero Then Return objProcess.MainWindowHandle.ToInt32
                Next
            End If
            Return Process.GetCurrentProcess.MainWindowHandle.ToInt32
        Catch
            Return 0
        End Try
    End Function

End Class
