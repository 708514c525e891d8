Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Runtime.InteropServices.Marshal
Imports System.Reflection
Imports System.ComponentModel

Partial Public Class clsSWFunc

    Public Function AttachModelDocEventHandler(ByVal modDoc As ModelDoc2) As Boolean
        Try
            If modDoc Is Nothing Then
                Return False
            End If

            ' The type values follow swDocumentTypes_e: 1 is a part and 2 is an assembly. Any
            ' other document type is not tracked.
            If modDoc.GetType = 2 Then
                'ModDoc is an assembly
                If Not openAssyDocs.Contains(modDoc) Then
                    AssyEventHandler = New AssemblyEventHandler
                    AssyEventHandler.Init(objSWApp, Me, modDoc)
                    AssyEventHandler.AttachEventHandlers()
                    openAssyDocs.Add(modDoc, AssyEventHandler)
                    ' This is raised only when an assembly is tracked for the first time, never
                    ' for parts.
                    RaiseEvent ShowCollaborationUIInTaskPane()
                End If
            ElseIf modDoc.GetType = 1 Then
                'ModDoc is a part
                If Not openPartDocs.Contains(modDoc) Then
                    PartDocEventHandler = New PartEventHandler
                    PartDocEventHandler.Init(objSWApp, Me, modDoc)
                    PartDocEventHandler.AttachEventHandlers()
                    openPartDocs.Add(modDoc, PartDocEventHandler)
                End If
            End If

            ' True is also returned for untracked types and for documents already tracked. An
            ' exception falls through and returns False by default.
            Return True
        Catch ex As Exception
        End Try
    End Function

    Public Sub DetachAssyEventHandler(ByVal modDoc As ModelDoc2)
        ' Hashtable returns Nothing for an unknown key, and Remove ignores a missing one, so
        ' detaching an untracked document does nothing. Afterwards AssyEventHandler is that of
        ' the active assembly, or Nothing when no tracked assembly is active.
        AssyEventHandler = openAssyDocs.Item(modDoc)
        openAssyDocs.Remove(modDoc)
        modDoc = Nothing
        AssyEventHandler = If(objSWApp.ActiveDoc Is Nothing, Nothing, openAssyDocs.Item(objSWApp.ActiveDoc))
    End Sub

    Public Sub DetachPartEventHandler(ByVal modDoc As ModelDoc2)
        PartDocEventHandler = openPartDocs.Item(modDoc)
        openPartDocs.Remove(modDoc)
        modDoc = Nothing
        PartDocEventHandler = Nothing
    End Sub

    ''' <summary>
    ''' The document is taken from ActiveDoc, not from docTitle or docPath. No Return is reached, so
    ''' 0 is returned.
    ''' </summary>
    Private Function objSWApp_DocumentLoadNotify2(ByVal docTitle As System.String, ByVal docPath As System.String) As System.Int32
        ' Add the event handlers for the current document
        objSWModel = objSWApp.ActiveDoc
        If Not objSWModel Is Nothing Then
            If objSWModel.GetType = 2 Then
                If Not openAssyDocs.Contains(objSWModel) Then
                    AttachModelDocEventHandler(objSWModel)
                End If
            ElseIf objSWModel.GetType = 1 Then
                If Not openPartDocs.Contains(objSWModel) Then
                    AttachModelDocEventHandler(objSWModel)
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' FileName is not used. Every open document is rescanned, and ones already tracked are
    ''' skipped.
    ''' </summary>
    Private Function objSWApp_FileOpenPostNotify(FileName As String) As Integer
        AttachEventsToAllDocuments()
    End Function

    Private Sub AttachEventsToAllDocuments()
        'Attach events at the document level
        Dim modDoc As ModelDoc2
        modDoc = objSWApp.GetFirstDocument
        While Not modDoc Is Nothing
            'Only add the events if it hasn't already been added
            If modDoc.GetType = 2 Then
                If Not openAssyDocs.Contains(modDoc) Then
                    AttachModelDocEventHandler(modDoc)
                End If
            ElseIf modDoc.GetType = 1 Then
                'ModDoc is a part
                If Not openPartDocs.Contains(modDoc) Then
                    AttachModelDocEventHandler(modDoc)
                End If
            End If

            ' The walk ends when GetNext returns Nothing.
            modDoc = modDoc.GetNext
        End While
    End Sub

    Private Function objSWApp_ActiveDocChangeNotify() As Integer
        ' The properties form is closed on every change of active document. ShowProperties builds
        ' a new one when it is next asked.
        ClosePropertiesForm()

        If Not objExpWizard Is Nothing Then
            ' The warning is shown only once the task pane is flagged as added.
            If TaskPaneAdded = True Then
                objExpWizard.ShowWarningIfInterupted()
            End If
        End If
        ' When no document is active, objSWModel keeps the previous document. Component info
        ' follows the active assembly.
        If Not objSWApp.ActiveDoc Is Nothing Then
            objSWModel = objSWApp.ActiveDoc
            If openAssyDocs.Contains(objSWModel) Then AssyEventHandler = openAssyDocs.Item(objSWModel)
        End If
    End Function

    Private Function objSWApp_DestroyNotify() As Integer
        'Called when Solidworks is Closed
        'Uninstall WindowsHook callback function for Rt Mouse
        If Not IsNothing(objHook) Then
            ' The hook is removed before the references are cleared, while objHook still points to
            ' it.
            objHook.Uninstall()
        End If

        objSWAssy = Nothing
        objSWModel = Nothing
        objSWApp = Nothing
        objHook = Nothing
    End Function


    ''' <summary>
    ''' The form's component and instance numbers are raised by one before zooming, but UpdatedForm
    ''' passes them on unchanged.
    ''' </summary>
    Private Sub objSWProperties_SelectComponent(ObjectType As String, ComponentNo As Integer, InstanceNo As Integer) Handles objSWProperties.SelectComponent
        'Select ComponentNo on Navigator Tree
        AssyEventHandler.ZoomSelected("CO", ComponentNo + 1, InstanceNo + 1, False)
    End Sub

    Private Sub objSWProperties_UpdatedForm(NodeIn As String, CptNoIn As Integer, InstNoIn As Integer) Handles objSWProperties.UpdatedForm
        AssyEventHandler.UpdateSWProperties(NodeIn, CptNoIn, InstNoIn, True)
    End Sub
    Public Sub ShowProperties()
        Try
            'If Form shows then display object properties
            If Not AssyEventHandler Is Nothing Then
                If AssyEventHandler.objRevisions Is Nothing Then
                    AssyEventHandler.ShowSelItemProperties(True)
                Else
                    ShowProperties(AssyEventHandler.objRevisions, True)
                End If
            End If
        Catch
        End Try

    End Sub


    ''' <summary>
    ''' When ShowForm is False, only an already open form is refreshed. A form is never created
    ''' then.
    ''' </summary>
    Public Sub ShowProperties(ByRef objRevisions As cwUDTDEF.clsECADRevisions, ByVal ShowForm As Boolean)
        If ShowForm = True Then
            'Create the Properties Form If First time or form has been set to nothing
            If Not IsNothing(objSWProperties) Then
                ' A closed form has been disposed and cannot be shown again, so a new one is
                ' built.
                If objSWProperties.IsDisposed = False Then
                    ' This restores a minimised form before bringing it forward.
                    objSWProperties.WindowState = FormWindowState.Normal : objSWProperties.BringToFront()
                Else
                    objSWProperties = New frmSWProperties
                    objSWProperties.Show()
                End If
            Else
                objSWProperties = New frmSWProperties
                objSWProperties.Show()
            End If

        End If

        If Not IsNothing(objSWProperties) Then
            If objSWProperties.IsDisposed = False Then
                objSWProperties.ShowProperties(objRevisions)
            End If
        End If

    End Sub

    Public Sub ClosePropertiesForm()
        If Not IsNothing(objSWProperties) Then
            If objSWProperties.IsDisposed = False Then
                objSWProperties.Close()

            End If
        End If
    End Sub

    ''-------------------------------------------------------
    ' File/Folder Selection dialog
    ''-------------------------------------------------------
    '
    '  Function: OpenFolderBrowserDialog
    ' 
    '  Parameters:
    '	 1) strInitPath: Initial folder to open dialog and browse. If an empty string
    '	    is provided, then the dialog will open with the system's default folder
    ' 	    location for File Open/Save
    '	 2) strSelPath: String buffer passed from caller to receive the selected folder
    ' 
    '  Return Value:
    '	 1: Successful - strSelPath will contain the selected folder path
    ' 	-1: Error
    ' 
    ''-------------------------------------------------------
    Public Function OpenFolderBrowserDialog(ByVal strInitPath As String, ByRef strSelPath As String) As Integer
        Dim init As String 'Initial folder to open dialog, empty string opens default
        Dim caption As String
        Dim addExt As Boolean

        Dim dialogResult As String
        Dim retVal As Integer = -1

        Dim fileArgs As Object = Nothing
        ' The array holds four arguments, indexes 0 to 3, and the first is left as Nothing.
        Dim swFileArgs(3) As Object

        ' Initialize strSelPath to empty string
        strSelPath = ""

        Try

            'Set dialog options
            init = strInitPath 'Initial folder to open dialog, empty string opens default
            caption = "" '//Empty string uses default caption
            addExt = False '//False: Don't add the file extension to the selected file name automatically

            swFileArgs(0) = fileArgs
            swFileArgs(1) = init
            swFileArgs(2) = caption
            swFileArgs(3) = addExt

            ' If Command returns Nothing, ToString throws and the Catch returns -1. Several
            ' selected paths stay in one string, separated by vbNullChar.
            dialogResult = objSWApp.Command(60043, swFileArgs).ToString()

            'If a folder path is selected, then dialogResult will be complete with one or more full paths separated by vbNullChar 
            If dialogResult.Length <> 0 Then
                strSelPath = dialogResult '//Return the selected file(s)
                retVal = 1 '//Successful
            End If

        Catch
            retVal = -1
        End Try

        Return retVal
    End Function

    'The opening of the File (Part Doc) to convert edit etc is handled here. 
    'Only one file is open. when its closed another 1 is opened until all done.
    Public Function BuildModelAsPart(ByVal filePathIn As String) As Integer 'swFileNew
        Dim retVal As Integer = -1
        Try
            'Command to Open up file
            Dim swFileArgs(0) As Object
            swFileArgs(0) = filePathIn

            ' The command's result is passed back unchanged. -1 is set here only when an exception
            ' is thrown.
            retVal = objSWApp.Command(70121, swFileArgs)
        Catch
            retVal = -1
        End Try

        Return retVal 'Return Value
    End Function

    ''' <summary>
    ''' This appends one trimmed curve per segment, starting after any curves already in curveArray.
    ''' An open profile returns curveArray unchanged. The result may be Nothing.
    ''' </summary>
    Private Function GetTrimCurves(ByVal shape As cwUDTDEF.clsExtrusion, ByVal xPos As Double, ByVal yPos As Double, ByVal isBase As Boolean, ByVal ontop As Boolean, ByVal offset As Double, ByVal curveArray() As Curve, ByRef swSurface As Surface, ByRef height As Double, ByRef ZOffset As Double, ByRef swModeler As Modeler, ByRef swMath As MathUtility) As Curve()
        Dim startPt(2) As Double, ctrPt(2) As Double, endPt(2) As Double, z_axis(2) As Double, x_axis(2) As Double
        Dim swMathpt As MathPoint
        Dim swMathVector As MathVector
        Dim i As Integer
        Const TOL As Double = 0.001

        If Not curveArray Is Nothing Then
            i = curveArray.Length
        End If


        Dim topLayer As Integer = shape.zMaxLayer
        Dim bottomLayer As Integer = shape.zMinLayer
        Dim CtrX As Double
        Dim CtrY As Double

        If shape.ClosedProfile = True Then
            'Thichken Surface
            If ZOffset = 0 And height = 0 Then
                If ontop Then
                    ' When on top, the base is raised by offset and the height is cut by the same
                    ' amount at 307, so the top stays at zMax. Example: zMin 0, zMax 5, offset 1.6
                    ' gives ZOffset 1.6 and height 3.4. The height is also cut when zMinLayer
                    ' equals zMaxLayer, but ZOffset is not raised then.
                    ZOffset = shape.zMin + offset
                Else
                    ZOffset = shape.zMin
                End If

                If isBase Then
                    ' A base body takes its thickness from conductiveBaseHeight, in mm, while
                    ' ZOffset still comes from zMin.
                    height = conductiveBaseHeight
                Else
                    If ontop Or shape.zMinLayer = shape.zMaxLayer Then
                        height = shape.zMax - shape.zMin - offset
                    Else
                        height = shape.zMax - shape.zMin
                    End If

                    'If shape has flat = true, then draw a block 100mm x 100mm and cut through with it.
                    If shape.ExtrudeType = cwUDTDEF.clsExtrusion.enmExtrudeType.Flat And isBase = False Then
                        ' A flat non-base shape becomes a 100 mm block from -50 to +50 in Z,
                        ' whatever zMin and zMax hold.
                        ZOffset = -50
                        height = 100
                    End If
                End If
            End If

            For Each seg As cwUDTDEF.clsLineSegment In shape.LineSegments
                Dim ES As cwUDTDEF.clsLineSegment
                ' In this branch the segment is copied and the copy is changed. A negative
                ' IncludeAngle becomes its positive equivalent, e.g. -90 becomes 270, so the
                ' reverse trim at 375 never runs for arcs here.
                If cwOPTDEF.clsOptions.Instance.UseNewIDX3Project = True And cwOPTDEF.clsOptions.Instance.NewIDX3ECADPARTNER = "MENTOR" Then

                    'Copy so we can manipulate ES without changing Seg values (perhaps irresponsible)
                    ES = seg.Copy
                    If ES.segType = cwUDTDEF.clsLineSegment.enumsegType.Arc And ES.IncludeAngle < 0 Then
                        ES.IncludeAngle = 360 + ES.IncludeAngle
                    End If
                    'ignore zero length segments if not a circle (diameter=0)
                    If ES.segType = 0 And Math.Abs(ES.x1 - ES.x2) < TOL And Math.Abs(ES.y1 - ES.y2) < TOL Then Continue For

                    'Convert Segment data to StartPt, CentrePt, EndPt, zAxis Array, xAxis,
                    'Rotate the ZOffset Height and point values 
                    GetPointsFromLineSegment(ES, cwOPTDEF.clsOptions.Instance.Orientation, ZOffset, height, startPt, ctrPt, endPt, z_axis, x_axis, xPos, yPos)

                    ' Only the first segment whose z axis is non-zero creates the plane. Later
                    ' segments never move it. The z axis is the height scaled to metres, so a zero
                    ' height gives a zero normal and no surface, and GetProfileBody then returns
                    ' Nothing.
                    If swSurface Is Nothing Then
                        'Use Zaxis vector as the normal to the surface and the CentrePt to locate the surface. (XaxisVector tells surface X rotation.)
                        If z_axis(0) <> 0 Or z_axis(1) <> 0 Or z_axis(2) <> 0 Then
                            swSurface = swModeler.CreatePlanarSurface2(startPt, z_axis, x_axis)
                        End If
                    End If

                    'Create Scetch arc2D/Curve
                    'Redim existing curve array to store next segment
                    ReDim Preserve curveArray(i)

                    'Depending on Segment Type ....
                    Select Case ES.segType
                        Case Is = 0 'Line / straight segment (between two points)
                            'Create Sketch Line (1st point selected)

                            swMathpt = swMath.CreatePoint(startPt)
                            swMathVector = swMath.CreatePoint(endPt).Subtract(swMathpt)
                            ' CreateLine makes an unbounded line from the start point along end
                            ' minus start. The trim below cuts it back to the segment.
                            curveArray(i) = swModeler.CreateLine(startPt, swMathVector.ArrayData)

                            'TrimLines 
                            curveArray(i) = curveArray(i).CreateTrimmedCurve2(startPt(0), startPt(1), startPt(2), endPt(0), endPt(1), endPt(2))
                        Case Is = cwUDTDEF.clsLineSegment.enumsegType.Arc 'arc, circle
                            '//Define Arc2
                            ES.GetCentre(CtrX, CtrY)

                            'Find diameter of arc - only one point in seg so use that point 
                            'and centre to get the radius drawn in SW mm
                            Dim LineSeg As New Point(ES.x1, ES.y1)
                            Dim ctr As New Point(CtrX, CtrY)
                            ' The radius is the distance from the start point to the centre. Both
                            ' are in board mm without the component offset, so the offset cancels
                            ' out. Dividing by 1000 gives metres, e.g. 10 mm becomes 0.01.
                            Dim R As Double = LineSeg.GetDistance(ctr) / 1000
                            'define the centre as ctrPt

                            'createArc(Start Pt,End Pt,Arc Pt,Arc Direction,xaxis)
                            'If the start and endpt are the same then it renders a circle.
                            curveArray(i) = swModeler.CreateArc(ctrPt, z_axis, R, endPt, endPt)

                            ' CreateArc returns Nothing when it cannot build the arc. The segment
                            ' is then drawn as a straight line between its start and end points.
                            If Not curveArray(i) Is Nothing Then
                                If ES.IncludeAngle < 0 Then
                                    ' A negative included angle trims from end to start, which
                                    ' runs the arc the other way.
                                    curveArray(i) = curveArray(i).CreateTrimmedCurve2(endPt(0), endPt(1), endPt(2), startPt(0), startPt(1), startPt(2))
                                Else
                                    curveArray(i) = curveArray(i).CreateTrimmedCurve2(startPt(0), startPt(1), startPt(2), endPt(0), endPt(1), endPt(2))
                                End If
                            Else
                                'If the arc creation fails (3 collinear points) then make it a line
                                swMathpt = swMath.CreatePoint(startPt)
                                swMathVector = swMath.CreatePoint(endPt).Subtract(swMathpt)
                                curveArray(i) = swModeler.CreateLine(startPt, swMathVector.ArrayData)
                                'TrimLines 
                                curveArray(i) = curveArray(i).CreateTrimmedCurve2(startPt(0), startPt(1), startPt(2), endPt(0), endPt(1), endPt(2))
                            End If

                        Case Else
                            ' This covers every segType other than 0 and 2. Diameter/2000 turns a
                            ' diameter in mm into a radius in metres, e.g. 5 mm gives 0.0025.
                            ' Trimming from endPt to endPt keeps the full circle.
                            If ES.Diameter <> 0 Then
                                curveArray(i) = swModeler.CreateArc(ctrPt, z_axis, ES.Diameter / 2000, endPt, endPt)
                                curveArray(i) = curveArray(i).CreateTrimmedCurve2(endPt(0), endPt(1), endPt(2), endPt(0), endPt(1), endPt(2))
                            Else
                                If i = 0 Then
                                    curveArray = Nothing
                                    i = -1
                                Else
                                    ' This drops the slot added for this segment. i is lowered so
                                    ' that the increment at 475 leaves the same index for the next
                                    ' curve.
                                    ReDim Preserve curveArray(i - 1)
                                    i = i - 1
                                End If
                            End If
                    End Select
                Else
                    'ignore zero length segments if not a circle (diameter=0)
                    If seg.segType = 0 And Math.Abs(seg.x1 - seg.x2) < TOL And Math.Abs(seg.y1 - seg.y2) < TOL Then Continue For

                    'Convert Segment data to StartPt, CentrePt, EndPt, zAxis Array, xAxis,
                    'Rotate the ZOffset Height and point values 
                    GetPointsFromLineSegment(seg, cwOPTDEF.clsOptions.Instance.Orientation, ZOffset, height, startPt, ctrPt, endPt, z_axis, x_axis, xPos, yPos)

                    If swSurface Is Nothing Then
                        'Use Zaxis vector as the normal to the surface and the CentrePt to locate the surface. (XaxisVector tells surface X rotation.)
                        If z_axis(0) <> 0 Or z_axis(1) <> 0 Or z_axis(2) <> 0 Then
                            swSurface = swModeler.CreatePlanarSurface2(startPt, z_axis, x_axis)
                        End If
                    End If

                    'Create Scetch arc2D/Curve
                    'Redim existing curve array to store next segment
                    ReDim Preserve curveArray(i)

                    'Depending on Segment Type ....
                    Select Case seg.segType
                        Case Is = 0 'Line / straight segment (between two points)
                            'Create Sketch Line (1st point selected)

                            swMathpt = swMath.CreatePoint(startPt)
                            swMathVector = swMath.CreatePoint(endPt).Subtract(swMathpt)
                            curveArray(i) = swModeler.CreateLine(startPt, swMathVector.ArrayData)

                            'TrimLines 
                            curveArray(i) = curveArray(i).CreateTrimmedCurve2(startPt(0), startPt(1), startPt(2), endPt(0), endPt(1), endPt(2))
                        Case Is = cwUDTDEF.clsLineSegment.enumsegType.Arc 'arc, circle
                            '//Define Arc2
                            seg.GetCentre(CtrX, CtrY)

                            'Find diameter of arc - only one point in seg so use that point 
                            'and centre to get the radius drawn in SW mm
                            Dim LineSeg As New Point(seg.x1, seg.y1)
                            Dim ctr As New Point(CtrX, CtrY)
                            Dim R As Double = LineSeg.GetDistance(ctr) / 1000
                            'define the centre as ctrPt

                            'createArc(Start Pt,End Pt,Arc Pt,Arc Direction,xaxis)
                            'If the start and endpt are the same then it renders a circle.
                            curveArray(i) = swModeler.CreateArc(ctrPt, z_axis, R, endPt, endPt)

                            If Not curveArray(i) Is Nothing Then
                                If seg.IncludeAngle < 0 Then
                                    curveArray(i) = curveArray(i).CreateTrimmedCurve2(endPt(0), endPt(1), endPt(2), startPt(0), startPt(1), startPt(2))
                                Else
                                    curveArray(i) = curveArray(i).CreateTrimmedCurve2(startPt(0), startPt(1), startPt(2), endPt(0), endPt(1), endPt(2))
                                End If
                            Else
                                'If the arc creation fails (3 collinear points) then make it a line
                                swMathpt = swMath.CreatePoint(startPt)
                                swMathVector = swMath.CreatePoint(endPt).Subtract(swMathpt)
                                curveArray(i) = swModeler.CreateLine(startPt, swMathVector.ArrayData)
                                'TrimLines 
                                curveArray(i) = curveArray(i).CreateTrimmedCurve2(startPt(0), startPt(1), startPt(2), endPt(0), endPt(1), endPt(2))
                            End If

                        Case Else
                            If seg.Diameter <> 0 Then
                                curveArray(i) = swModeler.CreateArc(ctrPt, z_axis, seg.Diameter / 2000, endPt, endPt)
                                curveArray(i) = curveArray(i).CreateTrimmedCurve2(endPt(0), endPt(1), endPt(2), endPt(0), endPt(1), endPt(2))
                            Else
                                If i = 0 Then
                                    curveArray = Nothing
                                    i = -1
                                Else
                                    ReDim Preserve curveArray(i - 1)
                                    i = i - 1
                                End If
                            End If
                    End Select
                End If
                ' i always equals the number of curves stored so far.
                i += 1
            Next
        End If


        Return curveArray
    End Function

    ''' <summary>
    ''' Height is in mm and is converted to metres for ThickenSheet. Any exception, or a missing
    ''' surface, returns Nothing.
    ''' </summary>
    Private Function GetProfileBody(ByVal trimcurves() As Curve, ByVal swSurface As Surface, ByVal height As Double, ByRef swModeler As Modeler) As Body2
        Dim swSheet As Body = Nothing

        Try
            If Not swSurface Is Nothing Then
                swSheet = swSurface.CreateTrimmedSheet4(trimcurves, False)

                'Thicken Surface Upwords body
                GetProfileBody = swModeler.ThickenSheet(swSheet, height / 1000, 0)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    'Returns a solid Body of a curve based some return values and the available space between base and PCB.
    Private Function GetProfileBody(ByVal shape As cwUDTDEF.clsExtrusion, ByVal xPos As Double, ByVal yPos As Double, ByVal offset As Double, ByVal isBase As Boolean, ByVal ontop As Boolean, ByRef zHeight As Double, ByRef zOffset As Double, ByRef swModeler As Modeler, ByRef swMathUtility As MathUtility) As Body2

        Dim StartPt(2), CtrPt(2), EndPt(2), z_axis(2), x_axis(2) As Double
        Dim Curves() As Curve = Nothing
        Dim swSheet As Body = Nothing
        Dim swSurface As Surface = Nothing


        Try
            ' Curves starts as Nothing, so the list is built from scratch. zHeight and zOffset
            ' return the values worked out inside.
            Curves = GetTrimCurves(shape, xPos, yPos, isBase, ontop, offset, Curves, swSurface, zHeight, zOffset, swModeler, swMathUtility)
            ' A sheet needs both a plane and at least one curve, otherwise no body is made.
            If swSurface Is Nothing = False And Curves Is Nothing = False Then
                swSheet = swSurface.CreateTrimmedSheet4(Curves, False)

                'Thicken Surface Upwords body
                GetProfileBody = swModeler.ThickenSheet(swSheet, zHeight / 1000, 0)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    'Converts the LineSegment into Start, Center, End Points
    Private Sub GetPointsFromLineSegment(ByVal lineSegment As cwUDTDEF.clsLineSegment, ByVal orientation As Byte, ByVal zOffset As Double, ByVal height As Double, ByRef startPt() As Double, ByRef ctrPt() As Double, ByRef endPt() As Double, ByRef z_axis() As Double, ByRef x_axis() As Double, ByVal xPos As Double, ByVal ypos As Double)
        'This module converts the boardmodel line into sldworks point data
        'IDEAS to convert = mm to meters. (Divide all by (1000))
        'Then zOffset corresponds to the top or bottom surface of the board and 
        'Height is the thickness

        'Z_axis is the vector normal to the plane of the part (board) 
        'X_axis is aligned with the x_axis of the board.
        'Adjustments made starting at the Xpos and Ypos of the component
        Dim x1, x2, Y1, y2 As Double 'used to normalise the points allowing for the xpos & ypos of component
        ' The component position is added in mm before the points are scaled to metres. Example:
        ' x1 12.5 with xPos 100 gives 0.1125.
        x1 = lineSegment.x1 + xPos
        x2 = lineSegment.x2 + xPos
        Y1 = lineSegment.y1 + ypos
        y2 = lineSegment.y2 + ypos

        Select Case orientation

            ' Top puts the board on the plane Z = zOffset, with the normal along +Z scaled by
            ' height.
            Case cwUDTDEF.clsComponent.enmOrientation.Top
                startPt(0) = x1 / 1000
                startPt(1) = Y1 / 1000
                startPt(2) = zOffset / 1000

                'calculate endPt
                endPt(0) = x2 / 1000
                endPt(1) = y2 / 1000
                endPt(2) = zOffset / 1000

                'Establish plane Z-Vector 
                z_axis(0) = 0
                z_axis(1) = 0
                z_axis(2) = height / 1000

                'Establish plane X-Vector 1 0 0 
                x_axis(0) = 1
                x_axis(1) = 0
                x_axis(2) = 0

                If lineSegment.segType = cwUDTDEF.clsLineSegment.enumsegType.Arc Then 'ARC SEGMENTS HAVE THE CENTER DEFINED so calculate
                    lineSegment.GetCentre(ctrPt(0), ctrPt(1))
                    ctrPt(2) = zOffset / 1000

                    ctrPt(0) = (ctrPt(0) + xPos) / 1000
                    ctrPt(1) = (ctrPt(1) + ypos) / 1000
                ElseIf lineSegment.segType = cwUDTDEF.clsLineSegment.enumsegType.Circle Then 'Circle so endpt and ctr Pt = startPt
                    'findPt to right of startpt by diameter in x 
                    ctrPt = CType(startPt.Clone(), Double())
                    ' The circle's start and end point is one radius along +X from the centre.
                    ' Side uses +Y at 655, the same as GetEdgePt.
                    endPt(0) = ctrPt(0) + lineSegment.Diameter / 2000
                    endPt(1) = ctrPt(1)
                    endPt(2) = ctrPt(2)
                ElseIf lineSegment.segType = 0 Then
                    ' A line's centre is the midpoint of its two ends.
                    ctrPt(2) = (startPt(2) + endPt(2)) / 2
                    ctrPt(0) = (startPt(0) + endPt(0)) / 2
                    ctrPt(1) = (startPt(1) + endPt(1)) / 2
                End If

            ' Front lifts the board by zOffset along Y and turns board Y into -Z. The normal is
            ' along +Y.
            Case cwUDTDEF.clsComponent.enmOrientation.Front
                startPt(0) = x1 / 1000
                startPt(1) = zOffset / 1000
                startPt(2) = -Y1 / 1000

                'calculate endpt
                endPt(0) = x2 / 1000
                endPt(1) = zOffset / 1000
                endPt(2) = -y2 / 1000

                'Establish plane Z-Vector 
                z_axis(0) = 0
                z_axis(1) = height / 1000
                z_axis(2) = 0

                'Establish plane X-Vector 1 0 0 
                x_axis(0) = 1
                x_axis(1) = 0
                x_axis(2) = 0

                'ARC only has one point given in this lineSeg but with the direction of the arc so that needs to be 
                'figured out.
                If lineSegment.segType = cwUDTDEF.clsLineSegment.enumsegType.Arc Then 'ARC SEGMENTS HAVE THE CENTER DEFINED so calculate
                    lineSegment.GetCentre(ctrPt(0), ctrPt(2))
                    ctrPt(1) = zOffset / 1000

                    ctrPt(0) = (ctrPt(0) + xPos) / 1000
                    ctrPt(2) = (-ctrPt(2) - ypos) / 1000
                ElseIf lineSegment.segType = cwUDTDEF.clsLineSegment.enumsegType.Circle Then 'Circle so endpt and ctr Pt = startpt
                    'findPt to right of startpt by diameter in x 
                    ctrPt = CType(startPt.Clone(), Double())
                    endPt(0) = ctrPt(0) + lineSegment.Diameter / 2000
                    endPt(1) = ctrPt(1)
                    endPt(2) = ctrPt(2)
                ElseIf lineSegment.segType = 0 Then
                    ctrPt(2) = (startPt(2) + endPt(2)) / 2
                    ctrPt(0) = (startPt(0) + endPt(0)) / 2
                    ctrPt(1) = (startPt(1) + endPt(1)) / 2
                End If

            ' Side puts the plane at X = zOffset and turns board X into -Z. The normal is along
            ' +X.
            Case cwUDTDEF.clsComponent.enmOrientation.Side
                startPt(0) = zOffset / 1000 '20040510 changed from 0
                startPt(1) = Y1 / 1000
                startPt(2) = -x1 / 1000

                'calculate endpt
                endPt(0) = zOffset / 1000 '20040510 added y_axis value
                endPt(1) = y2 / 1000
                endPt(2) = -x2 / 1000

                'Establish plane Z-Vector 
                z_axis(0) = height / 1000
                z_axis(1) = 0
                z_axis(2) = 0

                'Establish plane X-Vector 0 0 1 
                x_axis(0) = 0
                x_axis(1) = 0
                x_axis(2) = 1

                'ARC only has one point given in this lineSeg but with the direction of the arc so that needs to be 
                'figured out.
                If lineSegment.segType = cwUDTDEF.clsLineSegment.enumsegType.Arc Then 'ARC SEGMENTS HAVE THE CENTER DEFINED so calculate
                    lineSegment.GetCentre(ctrPt(2), ctrPt(1))
                    ctrPt(0) = zOffset / 1000

                    ctrPt(1) = (ctrPt(1) + ypos) / 1000
                    ctrPt(2) = (-ctrPt(2) - xPos) / 1000

                ElseIf lineSegment.segType = cwUDTDEF.clsLineSegment.enumsegType.Circle Then
                    'Circle so endpt and ctr Pt = startpt
                    'findPt to right of startpt by diameter in x 
                    ctrPt = CType(startPt.Clone(), Double())
                    endPt(0) = ctrPt(0)
                    endPt(1) = ctrPt(1) + lineSegment.Diameter / 2000
                    endPt(2) = ctrPt(2)

                ElseIf lineSegment.segType = 0 Then
                    'LINE the centre point must be calculated as between the start and end points
                    ctrPt(2) = (startPt(2) + endPt(2)) / 2
                    ctrPt(0) = (startPt(0) + endPt(0)) / 2
                    ctrPt(1) = (startPt(1) + endPt(1)) / 2
                End If

        End Select
    End Sub

    ''' <summary>
    ''' This returns a copy of the centre moved one radius along X for Top and Front, and along Y
    ''' for Side. Any other orientation returns the unchanged copy.
    ''' </summary>
    Private Function GetEdgePt(ByVal centrePt() As Double, ByVal radius As Double, ByVal orientation As Byte) As Double()
        Dim retVal(2) As Double
        retVal(0) = centrePt(0)
        retVal(1) = centrePt(1)
        retVal(2) = centrePt(2)

        Select Case orientation
            Case cwUDTDEF.clsComponent.enmOrientation.Top
                retVal(0) += radius
            Case cwUDTDEF.clsComponent.enmOrientation.Front
                retVal(0) += radius
            Case cwUDTDEF.clsComponent.enmOrientation.Side
                retVal(1) += radius
        End Select

        Return retVal
    End Function

    'PRECISION ERROR BUG FIX
    'Round the elements in doubleArr() to default double elements.
    'Also change values from exponential format to whole numbers in mm e.g. 1.98E-03 > 0.00198
    Private Sub RoundDoubleArray(ByRef arr() As Double, ByVal decPlaces As Integer)
        ' Nothing is ignored. Math.Round rounds midpoints to even by default, and decPlaces
        ' outside 0 to 15 throws ArgumentOutOfRangeException.
        If Not arr Is Nothing Then
            'Round all elements of array top "Decplaces" number of decimal places.
            For i = 0 To arr.Length - 1
                arr(i) = Math.Round(arr(i), decPlaces)
            Next
        End If
    End Sub
End Class
