''' <summary>
''' Writes an in-memory board model to two IDF text files: a board (or panel) file and a library
''' file. UDTtoIDFfile opens the board file and writes the header. It then writes the sections in a
''' fixed order: board outlines, other outlines, route and place outlines, keepouts, place regions,
''' drilled holes, notes and placements. Next it closes that file and calls WriteLibraryFile, which
''' writes one ELECTRICAL or MECHANICAL block per component to the second file. Both steps share the
''' objBoardFileWriter and IDFVer fields, which WriteShape reads, so WriteShape only works after
''' UDTtoIDFfile has set them. Every number passes through RoundValue, which applies the units,
''' precision and decimal separator from the shared options instance.
''' </summary>
Public Class clsUDTIDF

    ''' <summary>
    ''' The one writer used by every method. UDTtoIDFfile points it at the board file, and
    ''' WriteLibraryFile later points it at the library file, so WriteShape writes to whichever file
    ''' is open at the time of the call.
    ''' </summary>
    Private objBoardFileWriter As IO.StreamWriter
    ''' <summary>
    ''' Copy of the version passed to UDTtoIDFfile. WriteShape has no version parameter and reads
    ''' this field to choose the circle layout, so it must be set before any shape is written.
    ''' </summary>
    Private IDFVer As Byte

    ''' <summary>
    ''' Returns True only after both files are written. Any exception from a section closes the
    ''' board file, propagates to the caller and skips the library file, so failure never shows up
    ''' as False. With version 3 the placement step also writes shifted Z values back into the
    ''' component model passed in. A version of 2 selects the 2.0 layout; any other value writes a
    ''' 3.0 header, but the version-3-only fields appear only when the value is exactly 3.
    ''' </summary>
    Public Function UDTtoIDFfile(ByRef objRevisions As cwUDTDEF.clsECADRevisions, ByVal IDFVersion As Byte, ByVal FileName As String, ByVal LibraryFile As String) As Boolean

        Dim s As String
        Dim i As Integer
        Dim j As Integer
        Dim Hole As cwUDTDEF.clsHole
        Dim HoleCount As Integer
        ' Lowest Z among a component's instances, reset to 0 before each version 3 placement line
        ' so that only negative Z values count.
        Dim LowestInstance As Double
        Dim tmpDbl As Double
        LowestInstance = 0

        ' Set before the first WriteShape call, which depends on it.
        IDFVer = IDFVersion

        ' The False argument overwrites an existing file instead of appending to it. The file is
        ' opened before the Try, so if opening fails there is no writer for the Finally block to
        ' close.
        objBoardFileWriter = New IO.StreamWriter(FileName, False)
        Try
        objBoardFileWriter.WriteLine(".HEADER")
        ' The file type is compared without regard to case, and any value other than PANEL_FILE
        ' produces a BOARD_FILE header.
        If UCase(objRevisions.FileType) = "PANEL_FILE" Then
            s = "PANEL_FILE"
        Else
            s = "BOARD_FILE"
        End If
        ' For example, a panel exported as version 2 starts its header line with PANEL_FILE 2.0.
        ' The quoted application name, the timestamp from GetTime and BoardFileVersion follow,
        ' separated by single spaces.
        If (IDFVersion = 2) Then
            s = s & " 2.0"
        Else
            s = s & " 3.0"
        End If
        s = s & " " & Chr(34) & objRevisions.SourceAppName & Chr(34)
        s = s & " " & GetTime()
        s = s & " " & objRevisions.BoardFileVersion
        objBoardFileWriter.WriteLine(s)
        s = ""

        ' Fields on a line are separated by spaces, so a board name that contains a space is
        ' changed. When the BlankFilename option is _False the name is wrapped in quotes;
        ' otherwise each space becomes an underscore, so My Board becomes My_Board. A name without
        ' spaces is written as it is.
        If InStr(objRevisions.BoardName, " ") > 0 Then
            If cwOPTDEF.clsOptions.Instance.BlankFilename = cwOPTDEF.options.EnumBlankFilename._False Then
                s = Chr(34) & objRevisions.BoardName & Chr(34)
            Else
                s = Replace(objRevisions.BoardName, " ", "_")
            End If
        Else
            s = objRevisions.BoardName
        End If
        ' Both mil options are declared as THOU and the other options as MM. This matches the mil
        ' conversion in RoundValue, which leaves the other options' millimetres as they are.
        If cwOPTDEF.clsOptions.Instance.ExportUnits = cwOPTDEF.options.EnumExportUnits.idf_MilsTenthMil Or cwOPTDEF.clsOptions.Instance.ExportUnits = cwOPTDEF.options.EnumExportUnits.idf_MilsHundredthMil Then s = s & " THOU" Else s = s & " MM"
        objBoardFileWriter.WriteLine(s)
        s = ""
        objBoardFileWriter.WriteLine(".END_HEADER")

        ' Export the Boards...
        For i = 0 To objRevisions.objECAD.nBoards - 1
            ' One BOARD_OUTLINE block is written per board. In version 3 the owner keyword comes
            ' from the board's first instance, so Instances(0) must exist; an owner value outside
            ' the three listed cases leaves the keyword with no owner.
            s = ".BOARD_OUTLINE"
            If IDFVersion = 3 Then
                Select Case objRevisions.objECAD.Boards(i).Instances(0).Owner
                    Case cwUDTDEF.clsInstance.InstanceOwner.MCAD
                        s = s & " MCAD"
                    Case cwUDTDEF.clsInstance.InstanceOwner.ECAD
                        s = s & " ECAD"
                    Case cwUDTDEF.clsInstance.InstanceOwner.Unowned
                        s = s & " UNOWNED"
                End Select
            End If
            objBoardFileWriter.WriteLine(s)
            s = ""

            ' The thickness line is converted to the export units. For example, 1.6 with precision
            ' 2 gives 1.6 in millimetre mode and 1.6 / 0.0254 = 62.992… rounded to 62.99 in mil
            ' mode.
            s = RoundValue(objRevisions.objECAD.Boards(i).Height, True, True)
            objBoardFileWriter.WriteLine(s)
            s = ""
            ' An ExtrudeNo of 0 writes every extrusion that is not filtered out. ZeroLoopLabel is
            ' False, so the loops are labelled 0, 1, 2 in the order they are written.
            Call WriteShape(objRevisions.objECAD.Boards(i).Shape, 0, False)
            objBoardFileWriter.WriteLine(".END_BOARD_OUTLINE")
        Next

        ' Export the Other Outlines...
        For i = 0 To objRevisions.objECAD.Boards(0).nOtherOutlines - 1
            ' This section and every later one reads only Boards(0), so at least one board must be
            ' present. Filtered outlines are skipped whole.
            If objRevisions.objECAD.Boards(0).OtherOutlines(i).IsFilteredOut = True Then
                Continue For
            End If
            s = ".OTHER_OUTLINE"
            If IDFVersion = 3 Then
                Select Case objRevisions.objECAD.Boards(0).OtherOutlines(i).Instances(0).Owner
                    Case cwUDTDEF.clsInstance.InstanceOwner.MCAD
                        s = s & " MCAD"
                    Case cwUDTDEF.clsInstance.InstanceOwner.ECAD
                        s = s & " ECAD"
                    Case cwUDTDEF.clsInstance.InstanceOwner.Unowned
                        s = s & " UNOWNED"
                End Select
            End If
            objBoardFileWriter.WriteLine(s)
            s = ""

            ' An unnamed outline gets a name from its 1-based position in the list, counting
            ' filtered entries too. The third outline, for example, becomes Other_Outline_3 even
            ' if the first was skipped.
            If objRevisions.objECAD.Boards(0).OtherOutlines(i).Name = "" Then
                s = "Other_Outline_" & (i + 1)
            Else
                s = objRevisions.objECAD.Boards(0).OtherOutlines(i).Name
                s = Replace(s, " ", "_")
            End If
            s = s & " " & RoundValue(objRevisions.objECAD.Boards(0).OtherOutlines(i).Height, True, True)
            ' The TOP or BOTTOM side field is written only for version 3, taken from the outline's
            ' first instance.
            If IDFVersion = 3 Then
                If objRevisions.objECAD.Boards(0).OtherOutlines(i).Instances(0).OnTop = True Then
                    s = s & " TOP"
                Else
                    s = s & " BOTTOM"
                End If
            End If
            objBoardFileWriter.WriteLine(s)
            s = ""
            Call WriteShape(objRevisions.objECAD.Boards(0).OtherOutlines(i).Shape, 0, False)
            objBoardFileWriter.WriteLine(".END_OTHER_OUTLINE")
        Next

        ' Export the Route Keepins...
        For i = 0 To objRevisions.objECAD.Boards(0).nRouteKeepIns - 1
            ' Each extrusion of a route keepin becomes its own ROUTE_OUTLINE block. The filter
            ' test checks the whole keepin, so a filtered keepin skips every one of its
            ' extrusions.
            For j = 0 To objRevisions.objECAD.Boards(0).RouteKeepIns(i).Shape.nExtrusions - 1
                If objRevisions.objECAD.Boards(0).RouteKeepIns(i).IsFilteredOut = True Then
                    Continue For
                End If
                s = ".ROUTE_OUTLINE"
                If IDFVersion = 3 Then
                    Select Case objRevisions.objECAD.Boards(0).RouteKeepIns(i).Owner
                        Case cwUDTDEF.clsKeepout.KeepoutOwner.MCAD
                            s = s & " MCAD"
                        Case cwUDTDEF.clsKeepout.KeepoutOwner.ECAD
                            s = s & " ECAD"
                        Case Else
                            s = s & " UNOWNED"
                    End Select
                End If
                objBoardFileWriter.WriteLine(s)
                s = ""
                ' The routing layer line is written only for version 3. Any layer value other than
                ' the four named ones is written as ALL.
                If IDFVersion = 3 Then
                    Select Case objRevisions.objECAD.Boards(0).RouteKeepIns(i).RoutingLayerType
                        Case cwUDTDEF.clsKeepout.RoutingLayers.top
                            s = "TOP"
                        Case cwUDTDEF.clsKeepout.RoutingLayers.Bottom
                            s = "BOTTOM"
                        Case cwUDTDEF.clsKeepout.RoutingLayers.both
                            s = "BOTH"
                        Case cwUDTDEF.clsKeepout.RoutingLayers.inner
                            s = "INNER"
                        Case Else
                            s = "ALL"
                    End Select
                    objBoardFileWriter.WriteLine(s)
                End If
                Call WriteShape(objRevisions.objECAD.Boards(0).RouteKeepIns(i).Shape, j + 1, True)
                objBoardFileWriter.WriteLine(".END_ROUTE_OUTLINE")
            Next
        Next

        ' Export the Component Keepins...
        For i = 0 To objRevisions.objECAD.Boards(0).nCompKeepIns - 1
            ' Component keepins follow the same one-block-per-extrusion pattern as route keepins,
            ' written as PLACE_OUTLINE blocks.
            For j = 0 To objRevisions.objECAD.Boards(0).CompKeepIns(i).Shape.nExtrusions - 1
                If objRevisions.objECAD.Boards(0).CompKeepIns(i).IsFilteredOut = True Then
                    Continue For
                End If
                s = ".PLACE_OUTLINE"
                If IDFVersion = 3 Then
                    Select Case objRevisions.objECAD.Boards(0).CompKeepIns(i).Owner
                        Case cwUDTDEF.clsKeepout.KeepoutOwner.MCAD
                            s = s & " MCAD"
                        Case cwUDTDEF.clsKeepout.KeepoutOwner.ECAD
                            s = s & " ECAD"
                        Case Else
                            s = s & " UNOWNED"
                    End Select
                End If
                objBoardFileWriter.WriteLine(s)
                s = ""
                ' The version 3 line holds the layer and the converted height, for example TOP
                ' 5.0; version 2 writes no line between the header and the shape.
                If IDFVersion = 3 Then
                    Select Case objRevisions.objECAD.Boards(0).CompKeepIns(i).RoutingLayerType
                        Case cwUDTDEF.clsKeepout.RoutingLayers.top
                            s = "TOP"
                        Case cwUDTDEF.clsKeepout.RoutingLayers.Bottom
                            s = "BOTTOM"
                        Case cwUDTDEF.clsKeepout.RoutingLayers.both
                            s = "BOTH"
                        Case cwUDTDEF.clsKeepout.RoutingLayers.inner
                            s = "INNER"
                        Case Else
                            s = "ALL"
                    End Select
                    Dim tmpstr As String
                    tmpstr = RoundValue(objRevisions.objECAD.Boards(0).CompKeepIns(i).Height, True, True)
                    s = s & " " & tmpstr
                    objBoardFileWriter.WriteLine(s)
                    s = ""
                End If
                Call WriteShape(objRevisions.objECAD.Boards(0).CompKeepIns(i).Shape, j + 1, True)
                objBoardFileWriter.WriteLine(".END_PLACE_OUTLINE")
            Next
        Next

        ' Export the Route Keepouts...
        For i = 0 To objRevisions.objECAD.Boards(0).nRouteKeepOuts - 1
            ' Route keepouts are written one block per extrusion, as the keepins are.
            For j = 0 To objRevisions.objECAD.Boards(0).RouteKeepOuts(i).Shape.nExtrusions - 1
                If objRevisions.objECAD.Boards(0).RouteKeepOuts(i).IsFilteredOut = True Then
                    Continue For
                End If
                s = ".ROUTE_KEEPOUT"
                If IDFVersion = 3 Then
                    Select Case objRevisions.objECAD.Boards(0).RouteKeepOuts(i).Owner
                        Case cwUDTDEF.clsKeepout.KeepoutOwner.MCAD
                            s = s & " MCAD"
                        Case cwUDTDEF.clsKeepout.KeepoutOwner.ECAD
                            s = s & " ECAD"
                        Case Else
                            s = s & " UNOWNED"
                    End Select
                End If
                objBoardFileWriter.WriteLine(s)
                s = ""
                ' Unlike the route outline, this layer line is written for both versions. INNER
                ' becomes ALL for version 2. There is no Case Else, so a value outside the five
                ' listed leaves s as the empty string set above, and an empty line is written.
                Select Case objRevisions.objECAD.Boards(0).RouteKeepOuts(i).RoutingLayerType
                    Case cwUDTDEF.clsKeepout.RoutingLayers.top
                        s = "TOP"
                    Case cwUDTDEF.clsKeepout.RoutingLayers.Bottom
                        s = "BOTTOM"
                    Case cwUDTDEF.clsKeepout.RoutingLayers.both
                        s = "BOTH"
                    Case cwUDTDEF.clsKeepout.RoutingLayers.inner
                        If IDFVersion = 2 Then
                            s = "ALL"
                        Else
                            s = "INNER"
                        End If
                    Case cwUDTDEF.clsKeepout.RoutingLayers.All
                        s = "ALL"
                End Select
                objBoardFileWriter.WriteLine(s)
                s = ""
                Call WriteShape(objRevisions.objECAD.Boards(0).RouteKeepOuts(i).Shape, j + 1, True)
                objBoardFileWriter.WriteLine(".END_ROUTE_KEEPOUT")
            Next
        Next

        ' Export the Via Keepouts...
        For i = 0 To objRevisions.objECAD.Boards(0).nViaKeepOuts - 1
            ' Via keepouts carry only the header line and the shape, with no layer or height line
            ' in either version.
            For j = 0 To objRevisions.objECAD.Boards(0).ViaKeepOuts(i).Shape.nExtrusions - 1
                If objRevisions.objECAD.Boards(0).ViaKeepOuts(i).IsFilteredOut = True Then
                    Continue For
                End If
                s = ".VIA_KEEPOUT"
                If IDFVersion = 3 Then
                    Select Case objRevisions.objECAD.Boards(0).ViaKeepOuts(i).Owner
                        Case cwUDTDEF.clsKeepout.KeepoutOwner.MCAD
                            s = s & " MCAD"
                        Case cwUDTDEF.clsKeepout.KeepoutOwner.ECAD
                            s = s & " ECAD"
                        Case Else
                            s = s & " UNOWNED"
                    End Select
                End If
                objBoardFileWriter.WriteLine(s)
                s = ""
                Call WriteShape(objRevisions.objECAD.Boards(0).ViaKeepOuts(i).Shape, j + 1, True)
                objBoardFileWriter.WriteLine(".END_VIA_KEEPOUT")
            Next
        Next

        ' Export the Component Keepouts...
        For i = 0 To objRevisions.objECAD.Boards(0).nCompKeepOuts - 1
            For j = 0 To objRevisions.objECAD.Boards(0).CompKeepOuts(i).Shape.nExtrusions - 1
                If objRevisions.objECAD.Boards(0).CompKeepOuts(i).IsFilteredOut = True Then
                    Continue For
                End If
                s = ".PLACE_KEEPOUT"
                If IDFVersion = 3 Then
                    Select Case objRevisions.objECAD.Boards(0).CompKeepOuts(i).Owner
                        Case cwUDTDEF.clsKeepout.KeepoutOwner.MCAD
                            s = s & " MCAD"
                        Case cwUDTDEF.clsKeepout.KeepoutOwner.ECAD
                            s = s & " ECAD"
                        Case Else
                            s = s & " UNOWNED"
                    End Select
                End If
                objBoardFileWriter.WriteLine(s)
                s = ""
                ' The place keepout layer line is written for both versions, and INNER is kept as
                ' INNER even for version 2, unlike route keepouts.
                Select Case objRevisions.objECAD.Boards(0).CompKeepOuts(i).RoutingLayerType
                    Case cwUDTDEF.clsKeepout.RoutingLayers.top
                        s = "TOP"
                    Case cwUDTDEF.clsKeepout.RoutingLayers.Bottom
                        s = "BOTTOM"
                    Case cwUDTDEF.clsKeepout.RoutingLayers.both
                        s = "BOTH"
                    Case cwUDTDEF.clsKeepout.RoutingLayers.inner
                        s = "INNER"
                    Case Else
                        s = "ALL"
                End Select
                Dim tmpstr As String
                tmpstr = RoundValue(objRevisions.objECAD.Boards(0).CompKeepOuts(i).Height, True, True)
                s = s & " " & tmpstr
                ' Version 2 adds a trailing 0 field after the height, so a top keepout 3 high
                ' gives TOP 3.0 0.
                If IDFVersion = 2 Then
                    s = s & " 0"
                End If
                objBoardFileWriter.WriteLine(s)
                s = ""
                Call WriteShape(objRevisions.objECAD.Boards(0).CompKeepOuts(i).Shape, j + 1, True)
                objBoardFileWriter.WriteLine(".END_PLACE_KEEPOUT")
            Next
        Next

        ' Export the Component Groups...
        For i = 0 To objRevisions.objECAD.Boards(0).nCompGroups - 1
            ' Component groups become PLACE_REGION blocks, one per extrusion. Version 2 writes
            ' only the header and the shape.
            For j = 0 To objRevisions.objECAD.Boards(0).CompGroups(i).Shape.nExtrusions - 1
                If objRevisions.objECAD.Boards(0).CompGroups(i).IsFilteredOut = True Then
                    Continue For
                End If
                s = ".PLACE_REGION"
                If IDFVersion = 3 Then
                    Select Case objRevisions.objECAD.Boards(0).CompGroups(i).Owner
                        Case cwUDTDEF.clsKeepout.KeepoutOwner.MCAD
                            s = s & " MCAD"
                        Case cwUDTDEF.clsKeepout.KeepoutOwner.ECAD
                            s = s & " ECAD"
                        Case Else
                            s = s & " UNOWNED"
                    End Select
                End If
                objBoardFileWriter.WriteLine(s)
                s = ""
                If IDFVersion = 3 Then
                    Select Case objRevisions.objECAD.Boards(0).CompGroups(i).RoutingLayerType
                        Case cwUDTDEF.clsKeepout.RoutingLayers.top
                            s = "TOP"
                        Case cwUDTDEF.clsKeepout.RoutingLayers.Bottom
                            s = "BOTTOM"
                        Case cwUDTDEF.clsKeepout.RoutingLayers.both
                            s = "BOTH"
                        Case cwUDTDEF.clsKeepout.RoutingLayers.inner
                            s = "INNER"
                        Case Else
                            s = "ALL"
                    End Select
                    ' The version 3 line adds the group name after the layer. An unnamed group
                    ' takes its 1-based list position, for example Placement_Group_Area_2, and
                    ' spaces in a given name become underscores.
                    If objRevisions.objECAD.Boards(0).CompGroups(i).Name = "" Then
                        s = s & " Placement_Group_Area_" & (i + 1)
                    Else
                        s = s & " " & Replace(objRevisions.objECAD.Boards(0).CompGroups(i).Name, " ", "_")
                    End If
                    objBoardFileWriter.WriteLine(s)
                    s = ""
                End If
                Call WriteShape(objRevisions.objECAD.Boards(0).CompGroups(i).Shape, j + 1, True)
                objBoardFileWriter.WriteLine(".END_PLACE_REGION")
            Next
        Next

        ' Export the Drilled Holes (Plated and Non-Plated)...
        If objRevisions.objECAD.nBoards > 0 Then
            ' The section is written only when the number of unfiltered holes is above zero. For
            ' example, 4 plated holes with 1 filtered and no non-plated holes gives 4 - 1 + 0 - 0
            ' = 3. Holes that fail the circle test below still count here, so the block can
            ' contain no hole lines between its tags.
            If objRevisions.objECAD.Boards(0).nPlatedHoles - objRevisions.objECAD.Boards(0).nFilteredPlatedHoles + objRevisions.objECAD.Boards(0).nNonPlatedHoles - objRevisions.objECAD.Boards(0).nFilteredNonPlatedHoles > 0 Then
                objBoardFileWriter.WriteLine(".DRILLED_HOLES")
                ' Pass 1 reads the plated holes and pass 2 the non-plated holes, so every PTH line
                ' comes before every NPTH line.
                For j = 1 To 2
                    If j = 1 Then
                        HoleCount = objRevisions.objECAD.Boards(0).nPlatedHoles
                    Else
                        HoleCount = objRevisions.objECAD.Boards(0).nNonPlatedHoles
                    End If
                    If HoleCount > 0 Then
                        For i = 0 To HoleCount - 1
                            If j = 1 Then
                                Hole = objRevisions.objECAD.Boards(0).PlatedHoles(i)
                            Else
                                Hole = objRevisions.objECAD.Boards(0).NonPlatedHoles(i)
                            End If
                            ' A hole is written only when its first extrusion is a single
                            ' segment that is a full circle. Other hole shapes are skipped
                            ' without notice. The position comes from the hole's Xpos and Ypos,
                            ' not from the circle's centre.
                            If Hole.Shape.Extrusions(0).nLineSegments = 1 And Hole.Shape.Extrusions(0).LineSegments(0).IsCircle And Not Hole.IsFilteredOut Then
                                ' The line layout is diameter, X, Y, plating, then the associated
                                ' part. For example, a plated board hole of diameter 1 at (10, 5),
                                ' in millimetres with a period delimiter, gives 1.0 10.0 5.0 PTH
                                ' BOARD, and version 3 appends the type and owner.
                                s = RoundValue(Hole.Shape.Extrusions(0).LineSegments(0).Diameter, True, True) & " "
                                s = s & RoundValue(Hole.Xpos, True, True) & " "
                                s = s & RoundValue(Hole.Ypos, True, True) & " "
                                If j = 1 Then
                                    s = s & "PTH"
                                Else
                                    s = s & "NPTH"
                                End If
                                ' An empty associated part is written as BOARD. Any other part
                                ' name is written as it is, without the quoting or underscore rule
                                ' applied to placement names.
                                If Hole.AssociatedPart = "" Then
                                    s = s & " BOARD"
                                Else
                                    s = s & " " & Hole.AssociatedPart
                                End If
                                ' The hole type and hole owner fields are written only for version
                                ' 3; any unlisted values become OTHER and UNOWNED.
                                If IDFVersion = 3 Then
                                    Select Case Hole.HoleType
                                        Case cwUDTDEF.clsHole.enmHoleType.ElectricalPin
                                            s = s & " PIN"
                                        Case cwUDTDEF.clsHole.enmHoleType.Via
                                            s = s & " VIA"
                                        Case cwUDTDEF.clsHole.enmHoleType.Mounting
                                            s = s & " MTG"
                                        Case cwUDTDEF.clsHole.enmHoleType.Tooling
                                            s = s & " TOOL"
                                        Case Else
                                            s = s & " OTHER"
                                    End Select
                                    Select Case Hole.HoleOwner
                                        Case cwUDTDEF.clsHole.enmHoleOwner.MCAD
                                            s = s & " MCAD"
                                        Case cwUDTDEF.clsHole.enmHoleOwner.ECAD
                                            s = s & " ECAD"
                                        Case Else
                                            s = s & " UNOWNED"
                                    End Select
                                End If
                                objBoardFileWriter.WriteLine(s)
                            End If
                        Next
                    End If
                Next
                objBoardFileWriter.WriteLine(".END_DRILLED_HOLES")
            End If
        End If

        ' Export Notes...
        If IDFVersion = 3 Then
            ' Notes exist only in version 3, and the block is written only when at least one note
            ' is not filtered out.
            If objRevisions.objECAD.Boards(0).nNotes - objRevisions.objECAD.Boards(0).nFilteredNotes > 0 Then
                objBoardFileWriter.WriteLine(".NOTES")
                For i = 0 To objRevisions.objECAD.Boards(0).nNotes - 1
                    If objRevisions.objECAD.Boards(0).Notes(i).IsFilteredOut = True Then Continue For
                    ' The layout is X, Y, text height and length, then the text in double quotes.
                    ' The text itself is not escaped or changed.
                    s = RoundValue(objRevisions.objECAD.Boards(0).Notes(i).Xpos, True, True) & " "
                    s = s & RoundValue(objRevisions.objECAD.Boards(0).Notes(i).Ypos, True, True) & " "
                    s = s & RoundValue(objRevisions.objECAD.Boards(0).Notes(i).Height, True, True) & " "
                    ' The note length is converted, rounded and formatted like the other lengths.
                    s = s & RoundValue(objRevisions.objECAD.Boards(0).Notes(i).Length, True, True) & " "
                    s = s & Chr(34) & objRevisions.objECAD.Boards(0).Notes(i).Text & Chr(34)
                    objBoardFileWriter.WriteLine(s)
                Next
                objBoardFileWriter.WriteLine(".END_NOTES")
            End If
        End If

        ' Export Placements
        If objRevisions.objECAD.Boards(0).nComponents - objRevisions.objECAD.Boards(0).nFilteredComponents > 0 Then
            objBoardFileWriter.WriteLine(".PLACEMENT")
            For i = 0 To objRevisions.objECAD.Boards(0).nComponents - 1
                For j = 0 To objRevisions.objECAD.Boards(0).Components(i).nInstances - 1
                    If objRevisions.objECAD.Boards(0).Components(i).Instances(j).IsFilteredOut() = True Then Continue For
                    ' The component name follows the same space rule as the board name in the
                    ' header.
                    If InStr(objRevisions.objECAD.Boards(0).Components(i).Name, " ") > 0 Then
                        If cwOPTDEF.clsOptions.Instance.BlankFilename = cwOPTDEF.options.EnumBlankFilename._False Then
                            s = Chr(34) & objRevisions.objECAD.Boards(0).Components(i).Name & Chr(34)
                        Else
                            s = Replace(objRevisions.objECAD.Boards(0).Components(i).Name, " ", "_")
                        End If
                    Else
                        s = objRevisions.objECAD.Boards(0).Components(i).Name
                    End If
                    ' The part number here comes from the instance, while the library file uses
                    ' the component's own PartNumber.
                    If InStr(objRevisions.objECAD.Boards(0).Components(i).Instances(j).PartNumber, " ") > 0 Then
                        If cwOPTDEF.clsOptions.Instance.BlankFilename = cwOPTDEF.options.EnumBlankFilename._False Then
                            s = s & " " & Chr(34) & objRevisions.objECAD.Boards(0).Components(i).Instances(j).PartNumber & Chr(34)
                        Else
                            s = s & " " & Replace(objRevisions.objECAD.Boards(0).Components(i).Instances(j).PartNumber, " ", "_")
                        End If
                    Else
                        s = s & " " & objRevisions.objECAD.Boards(0).Components(i).Instances(j).PartNumber
                    End If
                    ' An empty reference designator is written as NOREFDES.
                    If objRevisions.objECAD.Boards(0).Components(i).Instances(j).RefDes = "" Then
                        s = s & " NOREFDES"
                    Else
                        s = s & " " & objRevisions.objECAD.Boards(0).Components(i).Instances(j).RefDes
                    End If
                    objBoardFileWriter.WriteLine(s)
                    s = ""
                    ' The second line starts with the converted X and Y of the instance.
                    s = RoundValue(objRevisions.objECAD.Boards(0).Components(i).Instances(j).Xpos, True, True) & " "
                    s = s & RoundValue(objRevisions.objECAD.Boards(0).Components(i).Instances(j).Ypos, True, True) & " "

                    ' Version 3 also writes Z. Negative Z values are first shifted so that the
                    ' lowest instance sits at 0, and the outline's zMax is lowered by the same
                    ' amount. For example, instances at Z = -2 and 1 with zMax 5 become 0 and 3,
                    ' and zMax becomes 3. Once shifted, no Z is negative, so repeating this for
                    ' the component's later instances changes nothing more.
                    If IDFVersion = 3 Then
                        LowestInstance = 0
                        For k = 0 To objRevisions.objECAD.Boards(0).Components(i).nInstances - 1
                            tmpDbl = objRevisions.objECAD.Boards(0).Components(i).Instances(k).Zpos
                            If tmpDbl < LowestInstance Then LowestInstance = tmpDbl
                        Next
                        If LowestInstance < 0 Then
                            objRevisions.objECAD.Boards(0).Components(i).Shape.Extrusions(0).zMax = objRevisions.objECAD.Boards(0).Components(i).Shape.Extrusions(0).zMax + LowestInstance
                            For k = 0 To objRevisions.objECAD.Boards(0).Components(i).nInstances - 1
                                objRevisions.objECAD.Boards(0).Components(i).Instances(k).Zpos = objRevisions.objECAD.Boards(0).Components(i).Instances(k).Zpos - LowestInstance
                                If objRevisions.objECAD.Boards(0).Components(i).Instances(k).Zpos < 0 Then
                                    objRevisions.objECAD.Boards(0).Components(i).Instances(k).Zpos = 0
                                End If
                            Next
                        End If
                        s = s & RoundValue(objRevisions.objECAD.Boards(0).Components(i).Instances(j).Zpos, True, True) & " "
                    End If
                    ' The rotation is rounded to LinearPrecision but not converted, so 90 is
                    ' written as 90.0 in both unit modes.
                    s = s & RoundValue(objRevisions.objECAD.Boards(0).Components(i).Instances(j).Rotation, False, False) & " "
                    If objRevisions.objECAD.Boards(0).Components(i).Instances(j).OnTop = True Then
                        s = s & "TOP "
                    Else
                        s = s & "BOTTOM "
                    End If
                    ' Both Placed and Fixed are written as PLACED, and every other placement state
                    ' as UNPLACED.
                    Select Case objRevisions.objECAD.Boards(0).Components(i).Instances(j).Placement
                        Case cwUDTDEF.clsInstance.InstancePlacement.Placed, cwUDTDEF.clsInstance.InstancePlacement.Fixed
                            s = s & "PLACED"
                        Case Else
                            s = s & "UNPLACED"
                    End Select
                    objBoardFileWriter.WriteLine(s)
                    s = ""
                Next
            Next
            objBoardFileWriter.WriteLine(".END_PLACEMENT")
        End If

        Finally
            ' The board file is closed before the library is written, also when a section fails.
            ' WriteLibraryFile reassigns the same writer field, so closing it first keeps the
            ' board file from being left open.
            objBoardFileWriter.Close()
        End Try
        ' Reached only when every board section finished without an exception. The writer field is
        ' then reassigned inside WriteLibraryFile, and any exception from there propagates out of
        ' this method.
        Hole = Nothing

        ' Write out the Library File...
        Call WriteLibraryFile(objRevisions, IDFVersion, LibraryFile)

        objBoardFileWriter = Nothing
        ' Reaching this line means both files were written and closed.
        Return True

    End Function

    ''' <summary>
    ''' Writes the library file for the components of Boards(0) only, one block per unfiltered
    ''' component, no matter how many instances it has. The file is overwritten if it exists and is
    ''' closed in the Finally block even when a write fails. It returns True only when no exception
    ''' occurs.
    ''' </summary>
    Private Function WriteLibraryFile(ByRef objRevisions As cwUDTDEF.clsECADRevisions, ByVal IDFVersion As Byte, ByVal LibFileName As String) As Boolean

        Dim s As String
        Dim i As Integer
        objBoardFileWriter = New IO.StreamWriter(LibFileName, False)
        Try
        objBoardFileWriter.WriteLine(".HEADER")
        s = "LIBRARY_FILE "
        If (IDFVersion = 2) Then
            s = s & " 2.0"
        Else
            s = s & " 3.0"
        End If
        ' Unlike the board header, the library header puts the application name and its version
        ' together in a single quoted field.
        s = s & " " & Chr(34) & objRevisions.SourceAppName & " " & objRevisions.SourceAppVersion & Chr(34)
        s = s & " " & GetTime()
        s = s & " " & objRevisions.BoardFileVersion
        objBoardFileWriter.WriteLine(s)
        s = ""
        objBoardFileWriter.WriteLine(".END_HEADER")

        If objRevisions.objECAD.Boards(0).nComponents > 0 Then
            For i = 0 To objRevisions.objECAD.Boards(0).nComponents - 1
                If objRevisions.objECAD.Boards(0).Components(i).IsFilteredOut = True Then Continue For
                ' Electrical components go to ELECTRICAL blocks and everything else to MECHANICAL. The
                ' closing tag below must use the same test.
                If objRevisions.objECAD.Boards(0).Components(i).Type = cwUDTDEF.clsBaseComponent.ComponentType.ElectricComponent Then
                    objBoardFileWriter.WriteLine(".ELECTRICAL")
                Else
                    objBoardFileWriter.WriteLine(".MECHANICAL")
                End If

                ' The name and the component-level part number follow the same space rule as in
                ' the placement section.
                If InStr(objRevisions.objECAD.Boards(0).Components(i).Name, " ") > 0 Then
                    If cwOPTDEF.clsOptions.Instance.BlankFilename = cwOPTDEF.options.EnumBlankFilename._False Then
                        s = Chr(34) & objRevisions.objECAD.Boards(0).Components(i).Name & Chr(34)
                    Else
                        s = Replace(objRevisions.objECAD.Boards(0).Components(i).Name, " ", "_")
                    End If
                Else
                    s = objRevisions.objECAD.Boards(0).Components(i).Name
                End If
                If InStr(objRevisions.objECAD.Boards(0).Components(i).PartNumber, " ") > 0 Then
                    If cwOPTDEF.clsOptions.Instance.BlankFilename = cwOPTDEF.options.EnumBlankFilename._False Then
                        s = s & " " & Chr(34) & objRevisions.objECAD.Boards(0).Components(i).PartNumber & Chr(34)
                    Else
                        s = s & " " & Replace(objRevisions.objECAD.Boards(0).Components(i).PartNumber, " ", "_")
                    End If
                Else
                    s = s & " " & objRevisions.objECAD.Boards(0).Components(i).PartNumber
                End If
                ' The unit keyword and the converted height share the line after the name and part
                ' number, for example NAME PN MM 2.5.
                If cwOPTDEF.clsOptions.Instance.ExportUnits = cwOPTDEF.options.EnumExportUnits.idf_MilsTenthMil Or cwOPTDEF.clsOptions.Instance.ExportUnits = cwOPTDEF.options.EnumExportUnits.idf_MilsHundredthMil Then s = s & " THOU " Else s = s & " MM "
                s = s & RoundValue(objRevisions.objECAD.Boards(0).Components(i).Height, True, True)
                objBoardFileWriter.WriteLine(s)
                s = ""

                ' Component outlines write every unfiltered extrusion, and each point line carries
                ' the label 0.
                Call WriteShape(objRevisions.objECAD.Boards(0).Components(i).Shape, 0, True)

                ' Add the IDF3 Properties...
                If IDFVersion = 3 And objRevisions.objECAD.Boards(0).Components(i).Type = cwUDTDEF.clsBaseComponent.ComponentType.ElectricComponent Then
                    For j = 0 To objRevisions.objECAD.Boards(0).Components(i).nProperties - 1
                        If objRevisions.objECAD.Boards(0).Components(i).Properties(j).Name.Contains(" ") Then
                            s = Chr(34) & objRevisions.objECAD.Boards(0).Components(i).Properties(j).Name & Chr(34)
                        Else
                            s = objRevisions.objECAD.Boards(0).Components(i).Properties(j).Name
                        End If
                        If objRevisions.objECAD.Boards(0).Components(i).Properties(j).Value.Contains(" ") Then
                            s = s & " " & Chr(34) & objRevisions.objECAD.Boards(0).Components(i).Properties(j).Value & Chr(34)
                        Else
                            s = s & " " & objRevisions.objECAD.Boards(0).Components(i).Properties(j).Value
                        End If
                        s = "PROP " & s
                        objBoardFileWriter.WriteLine(s)
                    Next
                End If
                If objRevisions.objECAD.Boards(0).Components(i).Type = cwUDTDEF.clsBaseComponent.ComponentType.ElectricComponent Then
                    objBoardFileWriter.WriteLine(".END_ELECTRICAL")
                Else
                    objBoardFileWriter.WriteLine(".END_MECHANICAL")
                End If
                s = ""
            Next
        End If

        Finally
            ' Closing here flushes the library file even when a component block throws.
            objBoardFileWriter.Close()
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Writes the point lines (label, X, Y, angle) for one extrusion when ExtrudeNo is above zero,
    ''' or for every unfiltered extrusion when it is 0. Each point is moved by the shape's Xpos and
    ''' Ypos. The label is 0 when ZeroLoopLabel is True; otherwise it is the running count of
    ''' extrusions already written.
    ''' </summary>
    Private Sub WriteShape(ByRef ShapeIn As cwUDTDEF.clsBaseGeometry, ByVal ExtrudeNo As Integer, ByVal ZeroLoopLabel As Boolean)

        Dim tmpStr As String
        Dim HoleCount As Integer
        HoleCount = 0
        For i = 0 To ShapeIn.nExtrusions - 1
            ' With ExtrudeNo = 2, only index 1 matches, even if that extrusion is filtered out.
            ' With ExtrudeNo = 0, the second test selects each extrusion whose own filter flag is
            ' clear.
            If i = ExtrudeNo - 1 Or (ExtrudeNo = 0 And Not ShapeIn.Extrusions(i).IsFilteredOut) Then
                ' A single circle segment uses x1, y1 as its centre. Version 3 writes the centre
                ' with angle 0 and then the point one radius to the right with angle 360. Version
                ' 2 writes three points: the right edge with 0, the left edge with 180, and the
                ' right edge again with 180. For example, centre (10, 5) with diameter 4 gives
                ' 10.0 5.0 0.0 and 12.0 5.0 360.0 in version 3.
                If ShapeIn.Extrusions(i).nLineSegments = 1 And ShapeIn.Extrusions(i).LineSegments(0).IsCircle Then
                    ' 360 degree circle...
                    If ZeroLoopLabel Then
                        tmpStr = "0"
                    Else
                        ' The integer count is turned into its decimal text when it is assigned to
                        ' the string.
                        tmpStr = HoleCount
                    End If
                    If IDFVer = 3 Then
                        tmpStr = tmpStr & " " & RoundValue(ShapeIn.Extrusions(i).LineSegments(0).x1 + ShapeIn.Xpos, True, True)
                        tmpStr = tmpStr & " " & RoundValue(ShapeIn.Extrusions(i).LineSegments(0).y1 + ShapeIn.Ypos, True, True)
                        tmpStr = tmpStr & " " & RoundValue(0, False, False)
                        objBoardFileWriter.WriteLine(tmpStr)
                        tmpStr = ""
                        If ZeroLoopLabel Then
                            tmpStr = "0"
                        Else
                            tmpStr = HoleCount
                        End If
                        tmpStr = tmpStr & " " & RoundValue(ShapeIn.Extrusions(i).LineSegments(0).x1 + ShapeIn.Xpos + (ShapeIn.Extrusions(i).LineSegments(0).Diameter / 2), True, True)
                        tmpStr = tmpStr & " " & RoundValue(ShapeIn.Extrusions(i).LineSegments(0).y1 + ShapeIn.Ypos, True, True)
                        tmpStr = tmpStr & " " & RoundValue(360, False, False)
                        objBoardFileWriter.WriteLine(tmpStr)
                        tmpStr = ""
                    Else
                        If ZeroLoopLabel Then
                            tmpStr = "0"
                        Else
                            tmpStr = HoleCount
                        End If
                        tmpStr = tmpStr & " " & RoundValue(ShapeIn.Extrusions(i).LineSegments(0).x1 + ShapeIn.Xpos + (ShapeIn.Extrusions(i).LineSegments(0).Diameter / 2), True, True)
                        tmpStr = tmpStr & " " & RoundValue(ShapeIn.Extrusions(i).LineSegments(0).y1 + ShapeIn.Ypos, True, True)
                        tmpStr = tmpStr & " " & RoundValue(0, False, False)
                        objBoardFileWriter.WriteLine(tmpStr)
                        tmpStr = ""
                        If ZeroLoopLabel Then
                            tmpStr = "0"
                        Else
                            tmpStr = HoleCount
                        End If
                        tmpStr = tmpStr & " " & RoundValue(ShapeIn.Extrusions(i).LineSegments(0).x1 + ShapeIn.Xpos - (ShapeIn.Extrusions(i).LineSegments(0).Diameter / 2), True, True)
                        tmpStr = tmpStr & " " & RoundValue(ShapeIn.Extrusions(i).LineSegments(0).y1 + ShapeIn.Ypos, True, True)
                        tmpStr = tmpStr & " " & RoundValue(180, False, False)
                        objBoardFileWriter.WriteLine(tmpStr)
                        tmpStr = ""
                        If ZeroLoopLabel Then
                            tmpStr = "0"
                        Else
                            tmpStr = HoleCount
                        End If
                        tmpStr = tmpStr & " " & RoundValue(ShapeIn.Extrusions(i).LineSegments(0).x1 + ShapeIn.Xpos + (ShapeIn.Extrusions(i).LineSegments(0).Diameter / 2), True, True)
                        tmpStr = tmpStr & " " & RoundValue(ShapeIn.Extrusions(i).LineSegments(0).y1 + ShapeIn.Ypos, True, True)
                        tmpStr = tmpStr & " " & RoundValue(180, False, False)
                        objBoardFileWriter.WriteLine(tmpStr)
                        tmpStr = ""
                    End If
                Else
                    ' For a chain of segments, the first segment writes its start point with angle
                    ' 0 and then its end point with its IncludeAngle. Each later segment writes
                    ' only its end point, so each segment is taken to start where the previous one
                    ' ended. Three segments therefore produce four point lines.
                    For j = 0 To ShapeIn.Extrusions(i).nLineSegments - 1
                        If j = 0 Then
                            If ZeroLoopLabel Then
                                tmpStr = "0"
                            Else
                                tmpStr = HoleCount
                            End If
                            tmpStr = tmpStr & " " & RoundValue(ShapeIn.Extrusions(i).LineSegments(j).x1 + ShapeIn.Xpos, True, True)
                            tmpStr = tmpStr & " " & RoundValue(ShapeIn.Extrusions(i).LineSegments(j).y1 + ShapeIn.Ypos, True, True)
                            tmpStr = tmpStr & " " & RoundValue(0, False, False)
                            objBoardFileWriter.WriteLine(tmpStr)
                            tmpStr = ""
                            If ZeroLoopLabel Then
                                tmpStr = "0"
                            Else
                                tmpStr = HoleCount
                            End If
                            tmpStr = tmpStr & " " & RoundValue(ShapeIn.Extrusions(i).LineSegments(j).x2 + ShapeIn.Xpos, True, True)
                            tmpStr = tmpStr & " " & RoundValue(ShapeIn.Extrusions(i).LineSegments(j).y2 + ShapeIn.Ypos, True, True)
                            tmpStr = tmpStr & " " & RoundValue(ShapeIn.Extrusions(i).LineSegments(j).IncludeAngle, False, False)
                            objBoardFileWriter.WriteLine(tmpStr)
                            tmpStr = ""
                        Else
                            If ZeroLoopLabel Then
                                tmpStr = "0"
                            Else
                                tmpStr = HoleCount
                            End If
                            tmpStr = tmpStr & " " & RoundValue(ShapeIn.Extrusions(i).LineSegments(j).x2 + ShapeIn.Xpos, True, True)
                            tmpStr = tmpStr & " " & RoundValue(ShapeIn.Extrusions(i).LineSegments(j).y2 + ShapeIn.Ypos, True, True)
                            tmpStr = tmpStr & " " & RoundValue(ShapeIn.Extrusions(i).LineSegments(j).IncludeAngle, False, False)
                            objBoardFileWriter.WriteLine(tmpStr)
                            tmpStr = ""
                        End If
                    Next
                End If
                ' Only extrusions that were written increase the count, so skipped extrusions
                ' leave no gaps in the loop labels.
                HoleCount = HoleCount + 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the local time as year/month/day.hour:minute:second. Each part except the year is
    ''' padded to two digits, and the hour runs from 0 to 23. For example, the 7th of March at
    ''' 9:05:03 gives month 03, day 07 and time 09:05:03.
    ''' </summary>
    Private Function GetTime() As String

        Dim myDate As DateTime
        myDate = System.DateTime.Now
        Dim tmpMonth, tmpDay, tmpHour, tmpMin, tmpSecond As String
        tmpMonth = myDate.Month.ToString
        tmpDay = myDate.Day.ToString
        tmpHour = myDate.Hour.ToString
        tmpMin = myDate.Minute.ToString
        tmpSecond = myDate.Second.ToString
        If tmpMonth.Length = 1 Then tmpMonth = "0" & tmpMonth
        If tmpDay.Length = 1 Then tmpDay = "0" & tmpDay
        If tmpHour.Length = 1 Then tmpHour = "0" & tmpHour
        If tmpMin.Length = 1 Then tmpMin = "0" & tmpMin
        If tmpSecond.Length = 1 Then tmpSecond = "0" & tmpSecond
        Return myDate.Year.ToString & "/" & tmpMonth & "/" & tmpDay & "." & tmpHour & ":" & tmpMin & ":" & tmpSecond

    End Function

    ''' <summary>
    ''' Turns a number into an export field. With ConvertUnits, both mil modes divide by 0.0254,
    ''' which treats the input as millimetres, and every other mode leaves the value as it is.
    ''' Without it, both LinearMode branches round to the same LinearPrecision. For example, 25.4 in
    ''' mil mode gives 1000.0.
    ''' </summary>
    Private Function RoundValue(ByVal dVal As Double, ByVal LinearMode As Boolean, ByVal ConvertUnits As Boolean) As String

        Try
            Dim rtnStr As String
            Dim rtnVal As Double
            If ConvertUnits = True Then
                Select Case cwOPTDEF.clsOptions.Instance.ExportUnits
                    Case cwOPTDEF.options.EnumExportUnits.idf_MilsTenthMil
                        rtnVal = Math.Round(dVal / 0.0254, cwOPTDEF.clsOptions.Instance.LinearPrecision)
                    Case cwOPTDEF.options.EnumExportUnits.idf_MilsHundredthMil
                        rtnVal = Math.Round(dVal / 0.0254, cwOPTDEF.clsOptions.Instance.LinearPrecision)
                    Case Else
                        rtnVal = Math.Round(dVal, cwOPTDEF.clsOptions.Instance.LinearPrecision)
                End Select
            Else
                If LinearMode = True Then
                    rtnVal = Math.Round(dVal, cwOPTDEF.clsOptions.Instance.LinearPrecision)
                Else
                    rtnVal = Math.Round(dVal, cwOPTDEF.clsOptions.Instance.LinearPrecision)
                End If
            End If
            ' A whole value gets a .0 or ,0 suffix, so every field has a decimal part; for
            ' example, 12 becomes 12.0. Other values are turned into text with the current
            ' culture's separator, so the final Replace forces the delimiter chosen in the
            ' options, turning 2,5 into 2.5 when Period is set.
            If IsWholeNumber(rtnVal) = True Then
                If cwOPTDEF.clsOptions.Instance.ExportDelimiter = cwOPTDEF.options.EnumExportDelimiter.Period Then
                    rtnStr = rtnVal & ".0"
                Else
                    rtnStr = rtnVal & ",0"
                End If
            Else
                rtnStr = rtnVal
            End If
            If cwOPTDEF.clsOptions.Instance.ExportDelimiter = cwOPTDEF.options.EnumExportDelimiter.Period Then
                Return Replace(rtnStr, ",", ".")
            Else
                Return Replace(rtnStr, ".", ",")
            End If
        Catch ex As Exception
            MsgBox("Error in RoundValue function: " & ex.ToString)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' CInt rounds to the nearest integer, so 2.5 gives 2 and the test returns False. A value
    ''' outside the Integer range makes CInt throw, and RoundValue's handler catches that.
    ''' </summary>
    Private Function IsWholeNumber(ByVal d As Double) As Boolean
        Return d = CInt(d)
    End Function

    ''' <summary>
    ''' Returns the decimal separator of the current culture, which is the character the implicit
    ''' number-to-text conversions in RoundValue produce.
    ''' </summary>
    Private ReadOnly Property DecimalSymbol() As String
        Get
            Return System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        End Get
    End Property

End Class
