' Turns an array of base components into CAD sketch geometry, either inside a newly inserted
' sketch or in an existing one. ModelBaseComponent models each unfiltered component through
' objCADInterface and then extrudes and colours the result. CreateSplitLines runs a similar loop
' but only sketches shapes and does no extrusion. After each component, both routines pump the
' message loop and read objRevisions.BuildStage, so an error or clean-up stage stops the build at
' once. Each returns 0 on success, 1 when a new sketch received no geometry, or the stage value
' when stopped.
Imports cwDPIHelper
Imports cwUDTDEF
Imports cwUDTDEF.clsECADRevisions
Imports swCADFunc
Imports cwOptions

Partial Public Class frmCWMain
    Inherits DevComponents.DotNetBar.Office2007RibbonForm



    ''' <summary>
    ''' An InsertNewSketch of 1 opens a sketch, models with mode 0 and extrudes afterwards. Any
    ''' other value models with mode 2 and returns 0 without extruding. When useOffsetInfo is off,
    ''' every component is placed at offset zero.
    ''' </summary>
    Private Function ModelBaseComponent(ByRef BaseComponentsIn() As clsBaseComponent, ByVal InsertNewSketch As Byte, ByVal OrientationIn As Byte, ByVal NameIn As String, ByVal Rval As Byte, ByVal Gval As Byte, ByVal Bval As Byte, ByVal Tval As Byte, ByVal useOffsetInfo As Boolean, ByVal ForceNegative As Boolean, ByVal onlyCuts As Boolean) As Byte

        Dim DoEvents1 As Boolean
        Dim PrevzOff As Double


        Dim bBaseSketchAdded As Boolean = False


        Dim nBaseCompCount As Integer
        Dim ibc As Integer


        Dim BuildStateOut As Byte

        Dim xOff As Double
        Dim yOff As Double
        Dim SketchId As String = ""
        Dim SketchIdStr As String = ""


        If (InsertNewSketch = 1) Then
            objCADInterface.InsertSketch(OrientationIn, True)
        End If


        ' UBound returns the last index, so a three-element array gives nBaseCompCount 2 and a
        ' progress bar of 3 steps.
        nBaseCompCount = UBound(BaseComponentsIn)
        objCADInterface.StartSWProgressBar(nBaseCompCount + 1)
        For ibc = 0 To nBaseCompCount
            Dim BaseCompIn As clsBaseComponent = BaseComponentsIn(ibc)

            If (useOffsetInfo = True) Then

                xOff = BaseCompIn.Xpos
                yOff = BaseCompIn.Ypos

                Try


                    ' If the component has no instances, the exception is swallowed. PrevzOff then
                    ' keeps the previous component's value, which starts at 0.
                    PrevzOff = BaseCompIn.Instances(0).ZAbs


                Catch ex As Exception

                End Try

            Else
                xOff = 0
                yOff = 0
                PrevzOff = 0


            End If


            If Not (BaseCompIn.IsFilteredOut) Then


                If (InsertNewSketch = 1) Then
                    Try
                        ' Only the new IDX3 project with the CADENCE partner uses ModelGeometry2.
                        ' Its xOff and yOff are copied back into the component afterwards, so any
                        ' position it settles on is stored there.
                        If (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project = True And cwOPTDEF.clsOptions.Instance.NewIDX3ECADPARTNER = "CADENCE") Then
                            DoEvents1 = objCADInterface.ModelGeometry2(BaseCompIn, 0, OrientationIn, BaseComponentsIn(ibc).Name, Rval, Gval, Bval, Tval, xOff, yOff, PrevzOff, ForceNegative, onlyCuts, SketchId, SketchIdStr)
                            BaseCompIn.Xpos = xOff
                            BaseCompIn.Ypos = yOff
                        Else


                            DoEvents1 = objCADInterface.ModelGeometry(BaseCompIn, 0, OrientationIn, BaseComponentsIn(ibc).Name, Rval, Gval, Bval, Tval, xOff, yOff, PrevzOff, ForceNegative, onlyCuts, SketchId, SketchIdStr, False)
                        End If
                    Catch eMain As Exception
                        MsgBox(eMain.ToString)
                    End Try
                Else
                    DoEvents1 = objCADInterface.ModelGeometry(BaseCompIn, 2, OrientationIn, BaseComponentsIn(ibc).Name, Rval, Gval, Bval, Tval, xOff, yOff, PrevzOff, ForceNegative, onlyCuts, SketchId, SketchIdStr, False)


                End If

                If (DoEvents1 = True) Then
                    bBaseSketchAdded = True


                End If


                ' Pending UI messages are processed before the build stage is read, so a stage
                ' change made while handling them is seen for this component.
                System.Windows.Forms.Application.DoEvents()


                BuildStateOut = objRevisions.BuildStage
                Select Case BuildStateOut
                    Case eBuildStage.BuildError, eBuildStage.CleanUp
                        ' Returns at once, so the remaining components and the extrusion are
                        ' skipped; the progress bar is ended first.
                        objCADInterface.EndSWProgressBar()
                        Return BuildStateOut
                End Select


            End If
            ' Filtered-out components still advance the progress, so the bar always reaches its
            ' full count.
            ProgressBarValue(ibc + 1, nBaseCompCount + 1)

            objCADInterface.UpdateSWProgressBar(ibc + 1)
        Next
        objCADInterface.EndSWProgressBar()


        If ((InsertNewSketch = 1)) Then


            If (bBaseSketchAdded = True) Then


                ' Only the first VoidCut extrusion found is extruded, and both loops stop at that
                ' match. Its depth position always comes from the first component's shape,
                ' whichever component held the cut.
                If (onlyCuts) Then

                    Dim bVoids As Boolean = False
                    For ibc = 0 To BaseComponentsIn.Length - 1
                        For iExtr As Integer = 0 To BaseComponentsIn(ibc).Shape.nExtrusions - 1
                            If (BaseComponentsIn(ibc).Shape.Extrusions(iExtr).ExtrudeType = cwUDTDEF.clsExtrusion.enmExtrudeType.VoidCut) Then
                                objCADInterface.ExtrudeAndColour(NameIn, BaseComponentsIn(ibc).Shape.Extrusions(iExtr), Rval, Gval, Bval, Tval, CType(BaseComponentsIn(0).Shape, clsLocation).Zpos, False)
                                bVoids = True
                                Exit For

                            End If

                        Next
                        If (bVoids) Then
                            Exit For

                        End If
                    Next

                Else
                    ' In the normal case, the first extrusion of the first component defines the
                    ' extrusion for the whole sketch.
                    objCADInterface.ExtrudeAndColour(NameIn, BaseComponentsIn(0).Shape.Extrusions(0), Rval, Gval, Bval, Tval, CType(BaseComponentsIn(0).Shape, clsLocation).Zpos, False)


                End If

                ' Attaches the SketchId and SketchIdStr values that were passed through the
                ' modelling calls to the new feature.
                objCADInterface.AddSketchAttributeIdStrings(SketchId, SketchIdStr)

                ModelBaseComponent = 0


            Else
                ' No component added geometry, so the empty sketch is closed and 1 tells the
                ' caller that nothing was built.
                objCADInterface.ExitSketch()


                ModelBaseComponent = 1

            End If


        Else
            ModelBaseComponent = 0


        End If


    End Function

    ''' <summary>
    ''' Uses the same offsets for every shape and drives no CAD progress bar. On success it leaves
    ''' the new sketch open and does not extrude it.
    ''' </summary>
    Private Function CreateSplitLines(ByRef ShapesIn() As clsBaseComponent, ByVal InsertNewSketch As Byte, ByVal OrientationIn As Byte, ByVal NameIn As String, ByVal Rval As Byte, ByVal Gval As Byte, ByVal Bval As Byte, ByVal Tval As Byte, ByVal xOffset As Double, ByVal yOffset As Double, ByVal zOffset As Double, ByVal ForceNegative As Boolean) As Byte


        Dim cTestShape As clsBaseGeometry


        Dim DoEvents1 As Boolean


        Dim bBaseSketchAdded As Boolean = False


        Dim nBaseCompCount As Integer
        Dim ibc As Integer


        Dim BuildStateOut As Byte


        If (InsertNewSketch = 1) Then
            objCADInterface.InsertSketch(OrientationIn, True)
        End If


        nBaseCompCount = UBound(ShapesIn)
        For ibc = 0 To nBaseCompCount
            cTestShape = ShapesIn(ibc).Shape

            ' The filter flag is read from the shape itself, not from the component as in
            ' ModelBaseComponent.
            If Not (cTestShape.IsFilteredOut) Then


                If (InsertNewSketch = 1) Then

                    DoEvents1 = objCADInterface.SketchShape(cTestShape, 0, OrientationIn, ShapesIn(ibc).Name, Rval, Gval, Bval, Tval, xOffset, yOffset, zOffset, ForceNegative)

                Else
                    DoEvents1 = objCADInterface.SketchShape(cTestShape, 2, OrientationIn, ShapesIn(ibc).Name, Rval, Gval, Bval, Tval, xOffset, yOffset, zOffset, ForceNegative)


                End If

                If (DoEvents1 = True) Then
                    bBaseSketchAdded = True


                End If


                System.Windows.Forms.Application.DoEvents()


                BuildStateOut = objRevisions.BuildStage
                Select Case BuildStateOut
                    Case eBuildStage.BuildError, eBuildStage.CleanUp
                        ' Stops without visiting the remaining shapes and without closing the
                        ' sketch.
                        Return BuildStateOut
                End Select


            End If
            ProgressBarValue(ibc + 1, nBaseCompCount + 1)
        Next

        If ((InsertNewSketch = 1)) Then


            If (bBaseSketchAdded = True) Then


                cTestShape = ShapesIn(0).Shape


                CreateSplitLines = 0


            Else
                objCADInterface.ExitSketch()

                CreateSplitLines = 1

            End If


        Else
            CreateSplitLines = 0


        End If


    End Function


End Class
