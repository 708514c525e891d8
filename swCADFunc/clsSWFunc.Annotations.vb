Imports System.Collections.Generic
Imports System.Math

Imports Microsoft.Win32

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.SWRoutingLib

Imports cwLanguage

Imports cwEDMDUDT
Imports cwUDTDEF
Imports cwUDTTreeCtl
Imports cwPropertiesCtl
Imports belbeLor
Imports cwOPTDEF


Partial Public Class clsSWFunc

    Private Function SetSketchPlaneName(ByVal Alignment As Byte) As Feature
        'set name of sketch plane to use
        'this will normaly be a bounding box

        If Alignment > 3 Then
            Alignment = Alignment - 3
        End If

        Dim iPlaneCounter As Byte 'count of plane feature to find
        Dim swCompFeature As Feature
        Dim sFeatureType As String

        Try

            swCompFeature = objSWModel.FirstFeature
            iPlaneCounter = 1

            Do While Not swCompFeature Is Nothing

                sFeatureType = swCompFeature.GetTypeName
                ' This is a case-insensitive test that the type name occurs inside "RefPlane".
                ' Reference planes are counted in feature-tree order, and the Nth one is taken.
                If InStr(1, "RefPlane", sFeatureType, CompareMethod.Text) > 0 Then 'Found reference plane
                    If iPlaneCounter = Alignment Then 'this is the plane we want to use
                        SketchPlaneName = swCompFeature.Name 'Record name
                        ' Select2 with False replaces the current selection with this plane.
                        swCompFeature.Select2(False, Nothing) 'select plane
                        Return swCompFeature
                    Else
                        iPlaneCounter = iPlaneCounter + 1 'try next
                    End If
                End If

                swCompFeature = swCompFeature.GetNextFeature
            Loop

            ' If no matching plane is found, SketchPlaneName keeps its previous value. Only an
            ' exception clears it.
            Return Nothing
        Catch
            SketchPlaneName = ""
            Return Nothing
        End Try
    End Function

    Private Function GetSketchPlaneNameForPart(ByVal Alignment As Byte, ByRef swComp As Component2) As String
        'set name of sketch plane to use for components
        'this will normaly be a bounding box

        Dim sSketchPlaneName As String = "" 'Name of bounding box sketch plane on the top, side and front of model

        If Alignment > 3 Then
            Alignment = Alignment - 3
        End If

        Dim iPlaneCounter As Byte 'count of plane feature to find
        Dim swCompFeature As Feature
        Dim sFeatureType As String

        Try

            swCompFeature = swComp.FirstFeature
            iPlaneCounter = 1

            Do While Not swCompFeature Is Nothing

                sFeatureType = swCompFeature.GetTypeName
                If InStr(1, "RefPlane", sFeatureType, CompareMethod.Text) > 0 Then 'Found reference plane
                    If iPlaneCounter = Alignment Then 'this is the plane we want to use
                        sSketchPlaneName = swCompFeature.Name 'Record name
                        swCompFeature.Select2(False, Nothing) 'select plane
                        Return sSketchPlaneName
                    Else
                        iPlaneCounter = iPlaneCounter + 1 'try next
                    End If
                End If

                swCompFeature = swCompFeature.GetNextFeature
            Loop

            ' An empty string means no plane at that position. An exception also returns an empty
            ' string.
            Return sSketchPlaneName
        Catch
            sSketchPlaneName = ""
            Return sSketchPlaneName 'Return default name.
        End Try

    End Function

    Private Function SelectPlaneByName(ByVal NameIn As String) As Boolean

        Try

            'Select
            objSWModel.ClearSelection() 'clear selection list
            Return objSWModel.SelectByID(NameIn, "PLANE", 0, 0, 0) 'select plane for zoom.

        Catch
            Return False
        End Try

    End Function

    Public Function ZoomToFront() As Boolean

        'sets view to front
        Try

            'get current doc
            objSWModel = objSWApp.ActiveDoc

            ' AssyAlignment is the cached value from the last ZoomByName or AddAssyAnnotations
            ' call. For other values the view is left as it is and only zoomed to fit.
            Select Case AssyAlignment
                Case 1 'Left
                    objSWModel.ShowNamedView2("*Front", swStandardViews_e.swFrontView)
                Case 2 'top
                    objSWModel.ShowNamedView2("*Top", swStandardViews_e.swTopView)
                Case 3 'Right
                    objSWModel.ShowNamedView2("*Right", swStandardViews_e.swRightView)
            End Select

            'Redraw
            objSWModel.ViewZoomtofit2()
            Return True
        Catch
            Return False
        End Try

    End Function

    Public Function ZoomToBack() As Boolean

        'sets view to back
        Try

            'get current doc
            objSWModel = objSWApp.ActiveDoc

            ' Each case is the opposite of the one in ZoomToFront: Front/Back, Top/Bottom,
            ' Right/Left.
            Select Case AssyAlignment
                Case 1 'Left
                    objSWModel.ShowNamedView2("*Back", swStandardViews_e.swBackView)
                Case 2 'top
                    objSWModel.ShowNamedView2("*Bottom", swStandardViews_e.swBottomView)
                Case 3 'Right
                    objSWModel.ShowNamedView2("*Left", swStandardViews_e.swLeftView)
            End Select

            'Redraw
            objSWModel.ViewZoomtofit2()
            Return True
        Catch
            Return False
        End Try

    End Function

    Public Function ZoomIsometric() As Boolean


        'sets zoom to isometric view
        Try

            'get current doc
            objSWModel = objSWApp.ActiveDoc
            ' With no active document the Try block ends without a Return, so the Boolean default
            ' False is returned.
            If Not objSWModel Is Nothing Then

                objSWModel.ShowNamedView2("*Isometric", -1)
                objSWModel.ViewZoomtofit2()

                Return True
            End If

        Catch
            Return False
        End Try

    End Function

    Public Function ZoomToSelection() As Boolean

        'zoom to selected items
        Try

            'get current doc
            objSWModel = objSWApp.ActiveDoc

            objSWModel.ViewZoomToSelection()

            Return True
        Catch
            Return False
        End Try

    End Function

    Public Function ZoomExtents() As Boolean

        Try
            'zoom to extents.
            objSWModel = objSWApp.ActiveDoc

            objSWModel.ViewZoomtofit2()

            Return True
        Catch
            Return False
        End Try

    End Function

    Public Sub ClearComponentSelection()

        Try
            'clear selection
            Dim swModel As ModelDoc2 = objSWApp.ActiveDoc

            If Not swModel Is Nothing Then
                swModel.ClearSelection2(True)
            End If
        Catch
        End Try

    End Sub

    Public Function ZoomByName(ByVal NameIn As String, ByVal OnTop As Boolean, ByVal SelectOnly As Boolean) As Boolean

        'zoom to reference plane defined in nameIn.
        'then set zoom level to this and all children plus offset.

        Dim swModel As ModelDoc2
        Try
            swModel = objSWApp.ActiveDoc 'current doc should be assembly

            ' A component's selection ID is NameIn plus "@" plus the assembly title after
            ' StripSuffix.
            NameIn = NameIn & "@" & StripSuffix(swModel.GetTitle(), ".", "")
            If swModel.Extension.SelectByID2(NameIn, "COMPONENT", 0, 0, 0, False, 0, Nothing, 0) Then
                ' With SelectOnly the component is only selected. The view, LastZoom and
                ' LastZoomSelectOnly stay unchanged and True is returned.
                If SelectOnly = False Then
                    'selection OK
                    AssyAlignment = GetCurrentAssyAlignment()
                    If AssyAlignment > 0 Then 'ok. correct alignment

                        ' LastZoom drives which way the view turns. The view is set again only
                        ' when the side changes or the previous zoom was not select-only, and then
                        ' the selection is zoomed.
                        Select Case LastZoom
                            Case 1 'last was front

                                If OnTop Then 'front again

                                    'last zoom was front and we are keeping form on top
                                    If Not LastZoomSelectOnly Then 'last zoom was view and not select only
                                        ZoomToFront() 'need to reset as other view has been selected
                                    End If
                                    'otherwise just reselect on top
                                    LastZoom = 1 'last zoom was front

                                Else 'now need back (last was front)
                                    ZoomToBack()
                                    LastZoom = 2 'last zoom was back
                                End If
                            Case 2 ' last was back (so need front)
                                If OnTop Then 'front
                                    ZoomToFront()
                                    LastZoom = 1 'last zoom was front
                                Else 'back again
                                    If Not LastZoomSelectOnly Then
                                        ZoomToBack()
                                    End If
                                    LastZoom = 2 'last zoom was back
                                    'otherwise just reselect on top
                                End If
                            Case Else
                                If OnTop Then 'front
                                    ZoomToFront()
                                    LastZoom = 1 'last zoom was front
                                Else 'back
                                    ZoomToBack()
                                    LastZoom = 2 'last zoom was back
                                End If

                        End Select

                        swModel.ViewZoomToSelection() 'zoom to selected.

                        LastZoomSelectOnly = SelectOnly

                    Else
                        Return False 'did not find plane to zoom to.
                    End If


                End If
            End If

            Return True

        Catch
            Return False
        Finally
            ' This releases the document reference on every path.
            swModel = Nothing
        End Try

    End Function

    Public Function AddAssyAnnotations(ByVal Anno1 As Integer, ByVal Anno2 As Integer, ByVal Delimiter As Integer, _
        ByVal AddLeaders As Boolean, ByVal OnTop As Boolean, ByRef ErrorString As String) As Byte


        'add annotations to parts in the current assembly
        Dim sNote As String = ""
        Dim sName As String = ""
        Dim sChemical As String = ""
        Dim iPartCount As Integer = 0
        Dim sText As String = ""
        Dim swComp As Component2 = Nothing
        Dim swBox As Object
        Dim dXMin As Double
        Dim dYMin As Double
        Dim dZMin As Double

        Dim dXMax As Double
        Dim dYMax As Double
        Dim dZMax As Double

        Dim dXPos As Double
        Dim dYPos As Double
        Dim dZPos As Double
        Dim iPercent As Integer

        Dim swComps As Object
        Dim bFront As Boolean
        Dim progBar As UserProgressBar = Nothing

        Try

            objSWModel = objSWApp.ActiveDoc
            ' Type 2 is an assembly document.
            If objSWModel.GetType = 2 Then 'assembly
                'resolve all LW components.
                Call CType(objSWModel, Object).ResolveAllLightWeightComponents(False)

                objSWApp.GetUserProgressBar(progBar)
                progBar.Start(0, 100, clsLanguage.langStr(1096)) '******Getting list of components*********

                AssyAlignment = GetCurrentAssyAlignment()
                If AssyAlignment > 0 Then 'correct alignment is TOP

                    ' Only the root component's direct children are labelled. Subassembly contents
                    ' are not visited one by one.
                    swComps = CType(CType(objSWModel.GetActiveConfiguration, Configuration).GetRootComponent, Component2).GetChildren
                    iPartCount = UBound(swComps) + 1

                    For i = 1 To iPartCount

                        ' The flag is cleared as soon as it is seen, so the next scan starts
                        ' uncancelled. It is set through CancelledScan.
                        If lCancelledScan Then
                            lCancelledScan = False
                            Exit For
                        End If

                        swComp = swComps(i - 1)
                        swBox = swComp.GetBox(False, False)

                        If Not swBox Is Nothing AndAlso Not swBox Is DBNull.Value Then 'bounding box exists

                            ' GetBox gives metres, and the values are scaled to millimetres.
                            ' AddAnnotation divides by 1000 again, so a box from 0.1 to 0.3 m
                            ' gives a centre of 200 mm and a note at 0.2 m.
                            dXMin = swBox(0) * 1000
                            dXMax = swBox(3) * 1000

                            dYMin = swBox(1) * 1000
                            dYMax = swBox(4) * 1000

                            dZMin = swBox(2) * 1000
                            dZMax = swBox(5) * 1000

                            'Get position to set
                            dXPos = ((dXMax - dXMin) / 2) + dXMin
                            dYPos = ((dYMax - dYMin) / 2) + dYMin
                            dZPos = ((dZMax - dZMin) / 2) + dZMin

                            'Get attributes
                            Dim sBarcode As String = ""
                            GetComponentAttribute(swComp, sName, sChemical, sNote, sBarcode)

                            'Get text to use
                            'add anno1 to text input
                            Select Case Anno1
                                Case 0 'part no isnt
                                    sText = sNote
                                Case 1 'part name
                                    sText = sName
                                Case 2 'chemical
                                    sText = sChemical
                            End Select

                            If Anno2 > 0 Then 'second entry has entries
                                'add delimeter
                                Select Case Delimiter
                                    Case 0 'space
                                        sText = sText & " "
                                    Case 1 'hypen
                                        sText = sText & "-"
                                    Case 2 'underscore
                                        sText = sText & "_"
                                    Case 3 'Brackets,
                                        sText = sText & "("
                                    Case 4 'Square Brackets,
                                        sText = sText & "["
                                    Case 5 'command and space,
                                        sText = sText & ", "
                                    Case 6 'line feed
                                        sText = sText & Chr(10)
                                End Select

                                'add anno2
                                Select Case Anno2
                                    Case 1 'part no isnt
                                        sText = sText & sNote
                                    Case 2 'part name
                                        sText = sText & sName
                                    Case 3 'chemical
                                        sText = sText & sChemical
                                End Select

                                'closing brackets 
                                If Delimiter = 3 Then
                                    sText = sText & ")"
                                ElseIf Delimiter = 4 Then 'square
                                    sText = sText & "]"
                                End If

                            End If

                            'see if need to add leader
                            Select Case AssyAlignment
                                Case 2
                                    If dYPos > 0 Then 'top view
                                        bFront = True
                                    Else
                                        bFront = False
                                    End If
                                Case 3
                                    If dXPos > 0 Then 'top view
                                        bFront = True
                                    Else
                                        bFront = False
                                    End If
                                Case Else
                                    If dZPos > 0 Then 'top view
                                        bFront = True
                                    Else
                                        bFront = False
                                    End If
                            End Select



                            ' Text made only of a delimiter, such as "()" or "_" when both parts
                            ' are empty, gets no note. An empty Anno2 part still leaves text like
                            ' "Name-".
                            If Not (sText = "" Or sText = "-" Or sText = "_" Or sText = "()" Or sText = "[]" Or sText = " " Or sText = ", " Or sText = Chr(10)) Then 'text to enter
                                ' Each call labels only one side. Front-side components get notes
                                ' only when OnTop is set, the rest only when it is clear.
                                If bFront Then 'on top
                                    If OnTop Then
                                        'add annotation
                                        AddAnnotation(dXPos, dYPos, dZPos, sText, AddLeaders)
                                    End If
                                Else 'not on top
                                    'want error or OnTop forms.
                                    If Not OnTop Then
                                        'add annotation
                                        AddAnnotation(dXPos, dYPos, dZPos, sText, AddLeaders)
                                    End If
                                End If

                            End If

                        End If
                        ' i / iPartCount is a Double, and storing it in an Integer rounds half to
                        ' even. For example, 1 of 8 parts is 12.5, which becomes 12.
                        iPercent = (i / iPartCount) * 100
                        progBar.UpdateProgress(iPercent)
                    Next

                    progBar.End()
                    progBar = Nothing
                    objSWModel.EditRebuild3()

                    Return 0 'OK

                Else
                    Return 1 'not in correct alignment
                End If

            End If

            ' Nothing converts to 0 for a Byte, the same value as success, so a document that is
            ' not an assembly also returns 0.
            Return Nothing 'no action not an assy

        Catch ex As Exception
            ' ErrorString gets the name of the component being processed when the failure
            ' happened.
            If Not swComp Is Nothing Then
                ErrorString = swComp.Name
            End If
            Return 2 'Failed
        Finally
            ' The shared model reference is dropped. Other routines read ActiveDoc again before
            ' use.
            objSWModel = Nothing
            If Not progBar Is Nothing Then
                progBar.End()
            End If
        End Try

    End Function

    Public Function AddAnnotation(ByVal XPos As Double, ByVal YPos As Double, ByVal ZPos As Double, ByVal TextIn As String, ByVal AddLeader As Boolean) As Boolean

        'add annotation
        Dim swNote As Note
        Dim swAnno As Annotation

        Try

            objSWAssy = objSWApp.ActiveDoc
            ' Late-bound call on the active document.
            swNote = CType(objSWAssy, Object).InsertNote(TextIn)

            ' When InsertNote returns Nothing, nothing is placed but True is still returned.
            If Not swNote Is Nothing Then

                'align center
                swNote.SetTextJustification(swTextJustification_e.swTextJustificationCenter) 'center to top

                swAnno = swNote.GetAnnotation

                If AddLeader Then
                    Call swAnno.SetLeader3(swLeaderStyle_e.swBENT, swLeaderSide_e.swLS_SMART, True, False, False, False)
                Else
                    Call swAnno.SetLeader3(swLeaderStyle_e.swNO_LEADER, 0, True, False, False, False)
                End If

                'set position
                swAnno.SetPosition(XPos / 1000, YPos / 1000, ZPos / 1000)

                Call CType(objSWAssy, Object).GraphicsRedraw2()

            End If


            Return True
        Catch ex As Exception
            Return False
        Finally
            swAnno = Nothing
            swNote = Nothing
        End Try

    End Function

    Public Function AddAnnotation(ByRef NoteIn As clsNote, ByVal AddLeader As Boolean) As Boolean

        'add annotation
        Dim swModel As ModelDoc2
        Dim swNote As Note
        Dim swAnno As Annotation

        Try

            ' A filtered-out note is skipped but still returns True.
            If NoteIn.IsFilteredOut = False Then

                swModel = objSWApp.ActiveDoc
                swNote = swModel.InsertNote(NoteIn.Text)

                If Not swNote Is Nothing Then

                    'align center
                    swNote.SetTextJustification(swTextJustification_e.swTextJustificationCenter) 'center to top

                    swAnno = swNote.GetAnnotation

                    If AddLeader Then
                        Call swAnno.SetLeader3(swLeaderStyle_e.swBENT, swLeaderSide_e.swLS_SMART, True, False, False, False)
                    Else
                        Call swAnno.SetLeader3(swLeaderStyle_e.swNO_LEADER, 0, True, False, False, False)
                    End If

                    'set position
                    Select Case clsOptions.Instance.Orientation
                        Case swOptDataOrientation.ftTop, swOptDataOrientation.fbTop 'top down
                            swAnno.SetPosition(NoteIn.Xpos / 1000, 0, (-NoteIn.Ypos) / 1000)
                        Case swOptDataOrientation.ftRight, swOptDataOrientation.fbRight
                            swAnno.SetPosition(0, NoteIn.Ypos / 1000, (-NoteIn.Xpos) / 1000)
                        Case Else
                            swAnno.SetPosition(NoteIn.Xpos / 1000, NoteIn.Ypos / 1000, 0)
                    End Select

                    'set char height
                    CType(swAnno.GetTextFormat(0), TextFormat).CharHeight = NoteIn.Height / 1000

                    swModel.GraphicsRedraw2()

                End If

            End If


            Return True
        Catch ex As Exception
            Return False
        Finally
            swAnno = Nothing
            swNote = Nothing
            swModel = Nothing
        End Try

    End Function

    Public Property CancelledScan() As Boolean
        Set(ByVal value As Boolean)
            lCancelledScan = value
        End Set
        Get
            Return lCancelledScan
        End Get
    End Property

    Public Function DeleteAnnotations() As Boolean

        Dim swAnno As Annotation
        Dim AnnoType As Long
        Dim bFound As Boolean
        bFound = False

        Try

            objSWModel = objSWApp.ActiveDoc
            ' Clearing first keeps items selected earlier out of EditDelete.
            Call objSWModel.ClearSelection()
            swAnno = objSWModel.GetFirstAnnotation2

            Do While Not swAnno Is Nothing

                ' Any annotation marks bFound, but only notes are added to the selection.
                ' Select(True) appends to the selection.
                AnnoType = swAnno.GetType

                bFound = True 'found annotation

                If AnnoType = swAnnotationType_e.swNote Then 'is a note
                    swAnno.Select(True)
                End If

                swAnno = swAnno.GetNext

            Loop

            If bFound Then
                objSWModel.EditDelete()

                DeleteAnnotations = True
            End If

            objSWModel.EditRebuild3()

            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function


End Class
