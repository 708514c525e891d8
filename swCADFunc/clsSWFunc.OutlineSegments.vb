Partial Public Class clsSWFunc


    Private Function GetLineSegmentsFromOutlines(outLines As clsSWFunc.OutlineHashtable, _
                                                 isBoard As Boolean, _
                                                 Orientation As Byte, _
                                                 objComponent As SolidWorks.Interop.sldworks.Component2, _
                                                 Optional ByRef objHoles() As cwUDTDEF.clsLineSegment = Nothing _
                                                 ) As cwUDTDEF.clsLineSegment()

        ' Any exception is passed on to the caller, and objHoles may already hold the holes
        ' collected before it.
        Try
            '---SWDeclarations
            Dim SWOutline As clsSWFunc.clsOutline = Nothing
            Dim SWCurve As SolidWorks.Interop.sldworks.Curve
            Dim outLine() As cwUDTDEF.clsLineSegment = Nothing
            Dim holeCount As Integer
            Dim lineCount As Integer

            ' This stays Nothing unless isBoard is set, and then every circular outline counts as
            ' a hole.
            Dim outerOutline As clsSWFunc.clsOutline = Nothing


            '---Get the outer Outline
            If isBoard Then
                outLines.SetOuter()
                outerOutline = outLines.OuterOutline
            End If

            '---Sort Outlines 
            For Each SWOutline In outLines.Values
                For Each outlineCurve As Object In SWOutline.Curves.Values

                    '---Everything that is not the outer Outline and is a Circle is a hole
                    If Not SWOutline Is outerOutline And SWOutline.IsCircle Then
                        ' holeCount starts at 0, so the caller's objHoles array is resized from
                        ' its first slot.
                        ReDim Preserve objHoles(holeCount)
                        SWCurve = CType(outlineCurve, clsSWFunc.clsOutlineCurve).swCurve
                        objHoles(holeCount) = LineSegmentFromSwCurve(SWCurve, Orientation)
                        holeCount += 1
                    Else
                        SWCurve = CType(outlineCurve, clsSWFunc.clsOutlineCurve).swCurve
                        Dim LS As cwUDTDEF.clsLineSegment = LineSegmentFromSwCurve(SWCurve, Orientation)
                        ' Curves that give no segment are dropped, so outLine only holds real
                        ' segments.
                        If Not LS Is Nothing Then
                            ReDim Preserve outLine(lineCount)
                            outLine(lineCount) = LS
                            lineCount += 1
                        End If
                    End If
                Next outlineCurve
            Next SWOutline

            ' If no curve produced a segment, this returns Nothing.
            GetLineSegmentsFromOutlines = outLine

        Catch ex As Exception
            Throw
        End Try

    End Function

    Private Function IsProjectedArcALine(ByVal PointsIn As Object, _
                                         ByVal Orientation As Byte) As Boolean

        'Define the outputs
        Dim Y1 As Double
        Dim Y2 As Double
        Dim Y3 As Double

        Dim X1 As Double
        Dim X2 As Double
        Dim X3 As Double
        Dim Slope1 As Double
        Dim Slope2 As Double

        Dim PointCount As Integer

        ' PointsIn is a flat list of x,y,z triples, so 12 values make 4 points.
        PointCount = UBound(PointsIn) + 1

        'Default to a line
        IsProjectedArcALine = True

        'Round to six places because this procedure works on 2D parallel or Top views
        Dim RoundTo As Integer
        RoundTo = 6

        'Look at three consecutive points at a time
        'If they are all on a line then the projected arc is a projected line
        For i = 0 To PointCount - 9 Step 3

            ' Each view keeps two of the three axes: Right uses y,z, Top uses x,z and Front uses
            ' x,y.
            Select Case Orientation
                Case SwCadOrientation.Right
                    X1 = Math.Round(PointsIn(i + 1), RoundTo)
                    Y1 = Math.Round(PointsIn(i + 2), RoundTo)
                    X2 = Math.Round(PointsIn(i + 4), RoundTo)

                    Y2 = Math.Round(PointsIn(i + 5), RoundTo)
                    X3 = Math.Round(PointsIn(i + 7), RoundTo)
                    Y3 = Math.Round(PointsIn(i + 8), RoundTo)
                Case SwCadOrientation.Top
                    X1 = Math.Round(PointsIn(i + 0), RoundTo)
                    Y1 = Math.Round(PointsIn(i + 2), RoundTo)
                    X2 = Math.Round(PointsIn(i + 3), RoundTo)

                    Y2 = Math.Round(PointsIn(i + 5), RoundTo)
                    X3 = Math.Round(PointsIn(i + 6), RoundTo)
                    Y3 = Math.Round(PointsIn(i + 8), RoundTo)
                Case SwCadOrientation.Front
                    X1 = Math.Round(PointsIn(i + 0), RoundTo)
                    Y1 = Math.Round(PointsIn(i + 1), RoundTo)
                    X2 = Math.Round(PointsIn(i + 3), RoundTo)

                    Y2 = Math.Round(PointsIn(i + 4), RoundTo)
                    X3 = Math.Round(PointsIn(i + 6), RoundTo)
                    Y3 = Math.Round(PointsIn(i + 7), RoundTo)
            End Select

            ' A vertical step gives an infinite slope, and two vertical steps count as one line.
            ' Two coincident points give NaN, and such points count as lying on the line.
            Slope1 = Math.Round(((Y2 - Y1) / (X2 - X1)), RoundTo)
            Slope2 = Math.Round(((Y3 - Y2) / (X3 - X2)), RoundTo)

            If Not Slope1 = Slope2 _
               AndAlso Not (Double.IsInfinity(Slope1) AndAlso Double.IsInfinity(Slope2)) _
               AndAlso Not Double.IsNaN(Slope1) AndAlso Not Double.IsNaN(Slope2) Then
                IsProjectedArcALine = False
                Exit For
            End If

        Next

    End Function

End Class
