''' <summary>
''' Writes the board model as one IDF 4.0 file (.idf), in the entity form that
''' cwIDF4UDT.clsIDF4UDT reads: the IDF_Header, the board (Board_Part or Panel_Part), one
''' Electrical_Part or Mechanical_Part per component, one Component_Instance per placement, the
''' holes, keep-outs, keep-ins, placement groups, other outlines and notes. Filtered-out entities
''' are left out, as in the IDF 2.0/3.0 export.
''' </summary>
Public Class clsUDTIDF4

    Private objBoardFileWriter As IO.StreamWriter
    ''' <summary>Factor from millimetres to the units the file is written in.</summary>
    Private UnitFactor As Double = 1

    ''' <summary>
    ''' Writes Boards(0) of the model with everything on it; the file is overwritten if it exists.
    ''' The units follow the export units option: millimetres, thou for both mil options, and for
    ''' "same as CAD" the units of the file the model came from. Writer exceptions are not caught
    ''' here and reach the caller. The function returns True when it finishes.
    ''' </summary>
    Public Function UDTtoIDF4file(ByRef objRevisions As cwUDTDEF.clsECADRevisions, ByVal FileName As String) As Boolean

        Dim i As Integer
        Dim j As Integer
        Dim Units As String
        Dim objBoard As cwUDTDEF.clsBoard = objRevisions.objECAD.Boards(0)

        Select Case cwOPTDEF.clsOptions.Instance.ExportUnits
            Case cwOPTDEF.options.EnumExportUnits.idf_Metric
                Units = "MM"
            Case cwOPTDEF.options.EnumExportUnits.idf_MilsTenthMil, cwOPTDEF.options.EnumExportUnits.idf_MilsHundredthMil
                Units = "THOU"
            Case Else
                Select Case objRevisions.Units
                    Case cwUDTDEF.clsECADRevisions.IDFUnits.thou
                        Units = "THOU"
                    Case cwUDTDEF.clsECADRevisions.IDFUnits.Inch
                        Units = "INCH"
                    Case Else
                        Units = "MM"
                End Select
        End Select
        Select Case Units
            Case "THOU"
                UnitFactor = 1 / 0.0254
            Case "INCH"
                UnitFactor = 1 / 25.4
            Case Else
                UnitFactor = 1
        End Select

        objBoardFileWriter = New IO.StreamWriter(FileName, False)
        Try

        objBoardFileWriter.WriteLine("IDF_Header (")
        objBoardFileWriter.WriteLine("  Version 4.0")
        objBoardFileWriter.WriteLine("  Creation_Date_Time " & GetTime())
        objBoardFileWriter.WriteLine("  Source_App_Type " & Quote(objRevisions.SourceAppName))
        objBoardFileWriter.WriteLine("  Source_App_Version " & Quote(objRevisions.SourceAppVersion))
        objBoardFileWriter.WriteLine("  Source_App_Vendor " & Quote(objRevisions.SourceAppVendor))
        objBoardFileWriter.WriteLine("  Source_File_Name " & Quote(IO.Path.GetFileName(FileName)))
        objBoardFileWriter.WriteLine("  Board_File_Version " & CStr(objRevisions.BoardFileVersion))
        objBoardFileWriter.WriteLine("  Units " & Units)
        objBoardFileWriter.WriteLine(")")

        ' Export the Board...
        ' The thickness is the board's height, or when that is not set, the board layer's height
        ' that the IDF 2.0/3.0 import fills.
        Dim Thickness As Double = objBoard.Height
        If Thickness = 0 AndAlso objRevisions.objECAD.nLayers > 0 AndAlso objRevisions.objECAD.Layers(0).type = cwUDTDEF.clsLayer.layerType.Board Then
            Thickness = objRevisions.objECAD.Layers(0).height
        End If
        If objBoard.IsPanel Or UCase(objRevisions.FileType) = "PANEL_FILE" Then
            objBoardFileWriter.WriteLine("Panel_Part (")
        Else
            objBoardFileWriter.WriteLine("Board_Part (")
        End If
        objBoardFileWriter.WriteLine("  Entity_ID ""BOARD""")
        objBoardFileWriter.WriteLine("  Part_Name " & Quote(If(objBoard.Name = "", objRevisions.BoardName, objBoard.Name)))
        If objBoard.nInstances > 0 Then objBoardFileWriter.WriteLine("  Owner " & OwnerString(objBoard.Instances(0).Owner))
        objBoardFileWriter.WriteLine("  Thickness " & RoundValue(Thickness, True))
        Call WriteShape(objBoard.Shape)
        objBoardFileWriter.WriteLine(")")

        ' Export the Parts, then their placements. Part i is named P(i+1) so the placements can
        ' refer to it.
        For i = 0 To objBoard.nComponents - 1
            Dim objComponent As cwUDTDEF.clsComponent = objBoard.Components(i)
            If objComponent.IsFilteredOut = True Then Continue For
            If objComponent.Type = cwUDTDEF.clsBaseComponent.ComponentType.MechanicalComponent Then
                objBoardFileWriter.WriteLine("Mechanical_Part (")
            Else
                objBoardFileWriter.WriteLine("Electrical_Part (")
            End If
            objBoardFileWriter.WriteLine("  Entity_ID ""P" & CStr(i + 1) & """")
            objBoardFileWriter.WriteLine("  Part_Name " & Quote(objComponent.Name))
            objBoardFileWriter.WriteLine("  Part_Number " & Quote(objComponent.PartNumber))
            ' The height is the component's, or when that is not set, its shape's.
            objBoardFileWriter.WriteLine("  Height " & RoundValue(If(objComponent.Height <> 0, objComponent.Height, objComponent.Shape.Height), True))
            Call WriteShape(objComponent.Shape)
            For j = 0 To objComponent.nProperties - 1
                objBoardFileWriter.WriteLine("  Property (" & Quote(objComponent.Properties(j).Name) & ", " & Quote(objComponent.Properties(j).Value) & ")")
            Next
            objBoardFileWriter.WriteLine(")")
        Next

        For i = 0 To objBoard.nComponents - 1
            If objBoard.Components(i).IsFilteredOut = True Then Continue For
            For j = 0 To objBoard.Components(i).nInstances - 1
                Dim objInstance As cwUDTDEF.clsInstance = objBoard.Components(i).Instances(j)
                If objInstance.IsFilteredOut() = True Then Continue For
                objBoardFileWriter.WriteLine("Component_Instance (")
                objBoardFileWriter.WriteLine("  Part ""P" & CStr(i + 1) & """")
                ' An empty reference designator is written as NOREFDES, as in the IDF 2.0/3.0
                ' export.
                objBoardFileWriter.WriteLine("  Ref_Des " & Quote(If(objInstance.RefDes = "", "NOREFDES", objInstance.RefDes)))
                objBoardFileWriter.WriteLine("  Location (" & RoundValue(objInstance.Xpos, True) & ", " & RoundValue(objInstance.Ypos, True) & ", " & RoundValue(objInstance.Zpos, True) & ")")
                objBoardFileWriter.WriteLine("  Rotation " & RoundValue(objInstance.Rotation, False))
                objBoardFileWriter.WriteLine("  Side " & If(objInstance.OnTop, "TOP", "BOTTOM"))
                Select Case objInstance.Placement
                    Case cwUDTDEF.clsInstance.InstancePlacement.Placed
                        objBoardFileWriter.WriteLine("  Status PLACED")
                    Case cwUDTDEF.clsInstance.InstancePlacement.Fixed
                        objBoardFileWriter.WriteLine("  Status FIXED")
                    Case cwUDTDEF.clsInstance.InstancePlacement.Free
                        objBoardFileWriter.WriteLine("  Status FREE")
                    Case Else
                        objBoardFileWriter.WriteLine("  Status UNPLACED")
                End Select
                objBoardFileWriter.WriteLine("  Owner " & OwnerString(objInstance.Owner))
                objBoardFileWriter.WriteLine(")")
            Next
        Next

        ' Export the Drilled Holes (Plated and Non-Plated)...
        For Each Holes As cwUDTDEF.clsHole() In New cwUDTDEF.clsHole()() {objBoard.PlatedHoles, objBoard.NonPlatedHoles}
            For Each Hole As cwUDTDEF.clsHole In Holes
                ' As in the IDF 2.0/3.0 export, only a hole whose first extrusion is one full
                ' circle is written.
                If Hole.IsFilteredOut Or Hole.Shape.nExtrusions = 0 Then Continue For
                If Hole.Shape.Extrusions(0).nLineSegments <> 1 OrElse Not Hole.Shape.Extrusions(0).LineSegments(0).IsCircle Then Continue For
                Dim Ring As cwUDTDEF.clsLineSegment = Hole.Shape.Extrusions(0).LineSegments(0)
                objBoardFileWriter.WriteLine("Hole (")
                objBoardFileWriter.WriteLine("  Plated " & If(Hole.Plated, "TRUE", "FALSE"))
                objBoardFileWriter.WriteLine("  Diameter " & RoundValue(Ring.Diameter, True))
                objBoardFileWriter.WriteLine("  Location (" & RoundValue(Hole.Xpos + Ring.x1, True) & ", " & RoundValue(Hole.Ypos + Ring.y1, True) & ")")
                Select Case Hole.HoleType
                    Case cwUDTDEF.clsHole.enmHoleType.Mounting, cwUDTDEF.clsHole.enmHoleType.HOLE
                        objBoardFileWriter.WriteLine("  Hole_Type MOUNTING")
                    Case cwUDTDEF.clsHole.enmHoleType.ElectricalPin
                        objBoardFileWriter.WriteLine("  Hole_Type PIN")
                    Case cwUDTDEF.clsHole.enmHoleType.Via
                        objBoardFileWriter.WriteLine("  Hole_Type VIA")
                    Case cwUDTDEF.clsHole.enmHoleType.Tooling
                        objBoardFileWriter.WriteLine("  Hole_Type TOOL")
                    Case Else
                        objBoardFileWriter.WriteLine("  Hole_Type OTHER")
                End Select
                Select Case Hole.HoleOwner
                    Case cwUDTDEF.clsHole.enmHoleOwner.MCAD
                        objBoardFileWriter.WriteLine("  Owner MCAD")
                    Case cwUDTDEF.clsHole.enmHoleOwner.ECAD
                        objBoardFileWriter.WriteLine("  Owner ECAD")
                    Case Else
                        objBoardFileWriter.WriteLine("  Owner UNOWNED")
                End Select
                ' A hole with no associated part is attributed to BOARD.
                objBoardFileWriter.WriteLine("  Associated_Part " & Quote(If(Hole.AssociatedPart = "", "BOARD", Hole.AssociatedPart)))
                objBoardFileWriter.WriteLine(")")
            Next
        Next

        ' Export the Keepouts, Keepins, Placement Groups and Other Outlines...
        Call WriteKeepouts(objBoard.CompKeepOuts, "Keepout", "PLACEMENT")
        Call WriteKeepouts(objBoard.RouteKeepOuts, "Keepout", "ROUTE")
        Call WriteKeepouts(objBoard.ViaKeepOuts, "Keepout", "VIA")
        Call WriteKeepouts(objBoard.TraceKeepOuts, "Keepout", "TRACE")
        Call WriteKeepouts(objBoard.TestPKeepOuts, "Keepout", "TESTPOINT")
        Call WriteKeepouts(objBoard.SilkKeepOuts, "Keepout", "SILKSCREEN")
        Call WriteKeepouts(objBoard.HoleKeepOuts, "Keepout", "HOLE")
        Call WriteKeepouts(objBoard.SoldermaskKeepOuts, "Keepout", "SOLDERMASK")
        Call WriteKeepouts(objBoard.CompKeepIns, "Keepin", "PLACEMENT")
        Call WriteKeepouts(objBoard.RouteKeepIns, "Keepin", "ROUTE")
        Call WriteKeepouts(objBoard.CompGroups, "Placement_Group", "")
        Call WriteKeepouts(objBoard.OtherOutlines, "Other_Outline", "")

        ' Export Notes...
        For i = 0 To objBoard.nNotes - 1
            If objBoard.Notes(i).IsFilteredOut = True Then Continue For
            objBoardFileWriter.WriteLine("Note (")
            objBoardFileWriter.WriteLine("  Location (" & RoundValue(objBoard.Notes(i).Xpos, True) & ", " & RoundValue(objBoard.Notes(i).Ypos, True) & ")")
            objBoardFileWriter.WriteLine("  Text_Height " & RoundValue(objBoard.Notes(i).Height, True))
            objBoardFileWriter.WriteLine("  Text_Length " & RoundValue(objBoard.Notes(i).Length, True))
            objBoardFileWriter.WriteLine("  Rotation " & RoundValue(objBoard.Notes(i).Rotation, False))
            objBoardFileWriter.WriteLine("  Text " & Quote(objBoard.Notes(i).Text))
            objBoardFileWriter.WriteLine(")")
        Next

        Finally
            objBoardFileWriter.Close()
        End Try
        objBoardFileWriter = Nothing

        Return True

    End Function

    ''' <summary>
    ''' Writes one entity per keep-out of a list, with all its unfiltered extrusions as outlines.
    ''' Other outlines give their side from the first instance, the others their routing layers.
    ''' The height is the keep-out's, or when that is not set, the first extrusion's offset from
    ''' the board face.
    ''' </summary>
    Private Sub WriteKeepouts(ByVal KeepoutsIn As cwUDTDEF.clsKeepout(), ByVal EntityName As String, ByVal Purpose As String)

        For Each objKeepout As cwUDTDEF.clsKeepout In KeepoutsIn
            If objKeepout.IsFilteredOut = True Then Continue For
            objBoardFileWriter.WriteLine(EntityName & " (")
            If Purpose <> "" Then objBoardFileWriter.WriteLine("  Purpose " & Purpose)
            objBoardFileWriter.WriteLine("  Name " & Quote(objKeepout.Name))
            If objKeepout.Type = cwUDTDEF.clsBaseComponent.ComponentType.OtherOutline AndAlso objKeepout.nInstances > 0 Then
                objBoardFileWriter.WriteLine("  Layers " & If(objKeepout.Instances(0).OnTop, "TOP", "BOTTOM"))
            ElseIf objKeepout.RoutingLayerType = cwUDTDEF.clsKeepout.RoutingLayers.NONE Then
                objBoardFileWriter.WriteLine("  Layers ALL")
            Else
                objBoardFileWriter.WriteLine("  Layers " & objKeepout.RoutingLayersAsString())
            End If
            Dim Height As Double = objKeepout.Height
            If Height = 0 AndAlso objKeepout.Shape.nExtrusions > 0 Then Height = Math.Abs(objKeepout.Shape.Extrusions(0).zMaxOffset)
            objBoardFileWriter.WriteLine("  Height " & RoundValue(Height, True))
            Select Case objKeepout.Owner
                Case cwUDTDEF.clsKeepout.KeepoutOwner.MCAD
                    objBoardFileWriter.WriteLine("  Owner MCAD")
                Case cwUDTDEF.clsKeepout.KeepoutOwner.ECAD
                    objBoardFileWriter.WriteLine("  Owner ECAD")
                Case Else
                    If objKeepout.nInstances > 0 Then
                        objBoardFileWriter.WriteLine("  Owner " & OwnerString(objKeepout.Instances(0).Owner))
                    Else
                        objBoardFileWriter.WriteLine("  Owner UNOWNED")
                    End If
            End Select
            Call WriteShape(objKeepout.Shape)
            objBoardFileWriter.WriteLine(")")
        Next

    End Sub

    ''' <summary>
    ''' Writes each unfiltered extrusion of a shape as an Outline, or a Cutout for cut extrusions.
    ''' Every point is offset by the shape's Xpos and Ypos. An extrusion of one full circle is
    ''' written as Circle (x, y, diameter); any other as Vertices, the first segment's start point
    ''' and then each segment's end point with its include angle when it is an arc. The segments
    ''' must run head to tail, as for the IDF 2.0/3.0 export.
    ''' </summary>
    Private Sub WriteShape(ByRef ShapeIn As cwUDTDEF.clsBaseGeometry)

        Dim s As String
        For i = 0 To ShapeIn.nExtrusions - 1
            Dim objExtrusion As cwUDTDEF.clsExtrusion = ShapeIn.Extrusions(i)
            If objExtrusion Is Nothing OrElse objExtrusion.IsFilteredOut OrElse objExtrusion.nLineSegments = 0 Then Continue For
            Select Case objExtrusion.ExtrudeType
                Case cwUDTDEF.clsExtrusion.enmExtrudeType.Cut, cwUDTDEF.clsExtrusion.enmExtrudeType.Cutout, cwUDTDEF.clsExtrusion.enmExtrudeType.Hole
                    s = "  Cutout ("
                Case Else
                    s = "  Outline ("
            End Select
            If objExtrusion.nLineSegments = 1 AndAlso objExtrusion.LineSegments(0).IsCircle Then
                With objExtrusion.LineSegments(0)
                    s = s & " Circle (" & RoundValue(.x1 + ShapeIn.Xpos, True) & ", " & RoundValue(.y1 + ShapeIn.Ypos, True) & ", " & RoundValue(.Diameter, True) & ") )"
                End With
            Else
                s = s & " Vertices ((" & RoundValue(objExtrusion.LineSegments(0).x1 + ShapeIn.Xpos, True) & ", " & RoundValue(objExtrusion.LineSegments(0).y1 + ShapeIn.Ypos, True) & ")"
                For j = 0 To objExtrusion.nLineSegments - 1
                    With objExtrusion.LineSegments(j)
                        s = s & ", (" & RoundValue(.x2 + ShapeIn.Xpos, True) & ", " & RoundValue(.y2 + ShapeIn.Ypos, True)
                        If .IncludeAngle <> 0 Then s = s & ", " & RoundValue(.IncludeAngle, False)
                        s = s & ")"
                    End With
                Next
                s = s & ") )"
            End If
            objBoardFileWriter.WriteLine(s)
        Next

    End Sub

    Private Function OwnerString(ByVal OwnerIn As cwUDTDEF.clsInstance.InstanceOwner) As String
        Select Case OwnerIn
            Case cwUDTDEF.clsInstance.InstanceOwner.MCAD
                Return "MCAD"
            Case cwUDTDEF.clsInstance.InstanceOwner.ECAD
                Return "ECAD"
            Case Else
                Return "UNOWNED"
        End Select
    End Function

    ''' <summary>
    ''' A quoted string. The format has no escape for a quote inside a string, so one is written
    ''' as an apostrophe.
    ''' </summary>
    Private Function Quote(ByVal StringIn As String) As String
        Return Chr(34) & If(StringIn, "").Replace(Chr(34), "'") & Chr(34)
    End Function

    ''' <summary>
    ''' Returns the local time as yyyy/MM/dd.HH:mm:ss, as the IDF 2.0/3.0 header does.
    ''' </summary>
    Private Function GetTime() As String
        Return DateTime.Now.ToString("yyyy\/MM\/dd\.HH\:mm\:ss", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Rounds a value to the linear precision option and writes it with a point, whatever the
    ''' culture and the delimiter option: the comma separates list items in this format. Lengths
    ''' (ConvertUnits) are converted from millimetres to the file's units; a whole number gets
    ''' ".0", e.g. 12 is written 12.0.
    ''' </summary>
    Private Function RoundValue(ByVal dVal As Double, ByVal ConvertUnits As Boolean) As String
        If ConvertUnits Then dVal = dVal * UnitFactor
        Dim rtnVal As Double = Math.Round(dVal, cwOPTDEF.clsOptions.Instance.LinearPrecision)
        Dim rtnStr As String = rtnVal.ToString("R", Globalization.CultureInfo.InvariantCulture)
        If rtnVal = Math.Truncate(rtnVal) AndAlso Not rtnStr.Contains("E") Then rtnStr = rtnStr & ".0"
        Return rtnStr
    End Function

End Class
