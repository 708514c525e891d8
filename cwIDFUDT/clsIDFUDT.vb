' Reads an IDF board file and its companion library file into a clsECADRevisions model, converting
' every length to millimetres. IDFFiletoUDT first calls GetComponents, which makes sure Boards(0)
' exists and fills it with the library components. It then scans the board file section by
' section, building the board outline, cutouts, keepouts, placed instances, drilled holes and
' notes, and finally links holes to instances through their reference designators. Every line is
' split by GetRecords and numbers pass through StrToDbl, which depends on the DecDel field that
' IDFFiletoUDT sets before any parsing. Problems from both readers go through AddError into one
' shared error array, which IDFFiletoUDT hands back through ByRef arguments.
Option Strict On
Option Explicit On
Imports System.Globalization
Imports cwUDTDEF
Imports System.IO
Imports System.Text
Imports cwOPTDEF
Imports cwLanguage


''' <summary>
''' One instance holds the error list across both readers; objErrors and ErrorCount are filled only
''' by AddError and read out in the Finally block of IDFFiletoUDT.
''' </summary>
Public Class clsIDFUDT

    ''' <summary>
    ''' Error records, grown by one slot per AddError call; the array stays Nothing until the first
    ''' error.
    ''' </summary>
    Dim objErrors() As clsImportError
    ''' <summary>
    ''' Number of filled slots in objErrors, which is also the index the next error is written to.
    ''' </summary>
    Dim ErrorCount As Integer = 0
    ''' <summary>
    ''' Raised by AddError and cleared at the start of IDFFiletoUDT; it is copied to the caller's
    ''' ErrorEncountered flag when the import ends.
    ''' </summary>
    Dim lErrorEncountered As Boolean = False

    ''' <summary>
    ''' Decimal separator of the current culture, cached at the start of IDFFiletoUDT; StrToDbl uses
    ''' it to decide which separator to swap in, so it must be set before any number is parsed.
    ''' </summary>
    Dim DecDel As String
    ''' <summary>
    ''' Millimetres per thousandth of an inch: a value of 100 thou becomes 100 × 0.0254 = 2.54 mm.
    ''' </summary>
    Const UnitsThou As Double = 0.0254
    ''' <summary>
    ''' Millimetres are the target unit, so millimetre values are multiplied by 1 and stay as read.
    ''' </summary>
    Const UnitsMM As Double = 1.0
    ''' <summary>
    ''' Millimetres per inch: a value of 0.5 inch becomes 0.5 × 25.4 = 12.7 mm.
    ''' </summary>
    Const UnitsInch As Double = 25.4

    ''' <summary>
    ''' Returns the model built from the board file BrdNameIn and the library LibNameIn.
    ''' ErrorEncountered and ErrorInfo receive this instance's error flag and error array in the
    ''' Finally block, so they are filled even when parsing stops early or throws.
    ''' </summary>
    Public Function IDFFiletoUDT(ByVal BrdNameIn As String, ByVal LibNameIn As String, ByRef ErrorEncountered As Boolean, ByRef ErrorInfo() As clsImportError) As clsECADRevisions

        Dim i As Integer, j As Integer
        Dim NewVar As New clsECADRevisions
        Dim objBoard As clsBoard = Nothing
        Dim objBoardExtrusion As clsExtrusion = Nothing
        Dim objBoardComp As clsComponent = Nothing
        Dim objBoardInst As clsInstance = Nothing
        Dim objKeepout As clsKeepout = Nothing
        Dim objKeepoutInst As clsInstance = Nothing
        Dim objKeepoutExtrusion As clsExtrusion = Nothing
        Dim objHole As clsHole = Nothing
        Dim objLineSegment As clsLineSegment = Nothing

        Dim objFile As StreamReader

        Dim strLine As String = ""

        Dim ArrStrings() As String = Nothing
        ' Holds the current section keyword, or an empty string between sections, where data lines
        ' are ignored.
        Dim strRecord As String = ""
        ' Numbers the data lines of the current section starting at 1; each section keyword resets
        ' it to 0, and the handlers switch on it.
        Dim PropLine As Integer = 0
        ' Number reported with warnings about a record.
        Dim LineNum As Integer = 0

        Dim OutlineSweepAngle As Double
        ' Last point of the outline loop being read; each new point line becomes the end of a
        ' segment that starts here.
        Dim XInitial As Double, YInitial As Double
        Dim InSweepAngle As Double
        Dim InitialZ As Double
        Dim PartFound As Boolean

        ' Z setup and side of a keepout's first extrusion, saved on its first point line and
        ' copied into every extra extrusion created by later loops of the same keepout.
        Dim KozMinDef As clsExtrusion.enmZdefinition
        Dim KoZMaxDef As clsExtrusion.enmZdefinition
        Dim KozMinLayer As Integer
        Dim KoZMaxLayer As Integer
        Dim KoBoardSide As Boolean
        Dim KoZOffset As Double


        ' Set only when a .HEADER keyword is seen; the check after the keyword switch rejects a
        ' file whose first record is anything else.
        Dim BoardAndLibOnly As Boolean
        ' Loop label of the current outline loop; a change in the first field of a point line
        ' starts a new extrusion.
        Dim NoOfRecords As Integer = 0
        ' Factor from file units to millimetres, chosen on the second header line and applied to
        ' every later length in the board file; it stays 1 until then.
        Dim Scale As Double = 1

        Try

            ' LineNum counts records handed to the switch, not raw file lines: comment and blank
            ' lines skipped by the read loop are not counted.
            LineNum = 1

            NoOfRecords = 0
            BoardAndLibOnly = False
            lErrorEncountered = False

            ' Must happen before any StrToDbl call, because the cached separator decides how "2.5"
            ' or "2,5" is converted.
            DecDel = DecimalSymbol

            ' Dir returns an empty string when no file matches the path, so a missing board file
            ' goes straight to the FileNotFound error and the library is never read.
            If Dir(BrdNameIn) <> "" Then

                ' The library is read first so that its components already sit on Boards(0) when
                ' .PLACEMENT lines look them up by name.
                If GetComponents(NewVar, LibNameIn) Then
                    ' Only the file names, without their folders, are kept on the result.
                    NewVar.ECADFilePath = NameOnly(BrdNameIn)
                    NewVar.ECADLibraryFilePath = NameOnly(LibNameIn)

                    Dim lEndFound As Byte
                    Dim strCompShape As String
                    Dim strComponent As String
                    Dim NamesDict As Hashtable
                    Dim NamesIndex As String
                    Dim NamesIndexParts() As String
                    Dim NewInstance As clsInstance

                    ' IDFEncoding 1 or 2 opens the file with a fixed code page, without byte order
                    ' mark detection and with a one-byte buffer; any other value uses the
                    ' StreamReader default, UTF-8 with byte order mark detection.
                    Select Case clsOptions.Instance.IDFEncoding
                        Case 1
                            objFile = New StreamReader(BrdNameIn, System.Text.Encoding.GetEncoding(932), False, 1)
                        Case 2
                            objFile = New StreamReader(BrdNameIn, System.Text.Encoding.GetEncoding(1252), False, 1)
                        Case Else
                            objFile = New StreamReader(BrdNameIn)
                    End Select

                    ' The Using block disposes the reader even when Exit Function or an exception
                    ' leaves the loop early.
                    Using fr As StreamReader = objFile


                        ' Each pass of the outer loop handles one record; the loop ends after the
                        ' pass in which ReadLine returned Nothing.
                        Do
                            ' Starting at a non-zero code forces at least one read in the inner
                            ' loop.
                            lEndFound = 1
                            ' Lines are read until GetRecords returns code 0: lines whose first
                            ' field starts with "#" (code 1) and lines it cannot split, such as
                            ' blank lines (code 2), are skipped here.
                            Do While lEndFound <> 0
                                strLine = objFile.ReadLine

                                If strLine Is Nothing Then Exit Do
                                ArrStrings = GetRecords(strLine, lEndFound)

                            Loop

                            ' Keywords are matched case-insensitively. Opening keywords and the
                            ' end keywords of the board, panel, place keepout, place outline and
                            ' place region sections set strRecord and reset PropLine and the loop
                            ' label; the other end keywords clear strRecord.
                            Select Case ArrStrings(0).ToUpper
                                Case ".HEADER"
                                    strRecord = ArrStrings(0).ToUpper
                                    PropLine = 0
                                    NoOfRecords = 0
                                    BoardAndLibOnly = True

                                Case ".BOARD_OUTLINE"
                                    strRecord = ArrStrings(0).ToUpper
                                    PropLine = 0
                                    NoOfRecords = 0
                                Case ".PANEL_OUTLINE"
                                    strRecord = ArrStrings(0).ToUpper
                                    PropLine = 0
                                    NoOfRecords = 0
                                Case ".END_BOARD_OUTLINE"
                                    strRecord = ArrStrings(0).ToUpper
                                    PropLine = 0
                                    NoOfRecords = 0
                                Case ".END_PANEL_OUTLINE"
                                    strRecord = ArrStrings(0).ToUpper
                                    PropLine = 0
                                    NoOfRecords = 0
                                Case ".ROUTE_OUTLINE"
                                    strRecord = ArrStrings(0).ToUpper
                                    PropLine = 0
                                    NoOfRecords = 0
                                Case ".PLACE_KEEPOUT"
                                    strRecord = ArrStrings(0).ToUpper
                                    PropLine = 0
                                    NoOfRecords = 0
                                Case ".VIA_KEEPOUT"
                                    strRecord = ArrStrings(0).ToUpper
                                    PropLine = 0
                                    NoOfRecords = 0
                                Case ".ROUTE_KEEPOUT"
                                    strRecord = ArrStrings(0).ToUpper
                                    PropLine = 0
                                    NoOfRecords = 0
                                Case ".PLACE_REGION"
                                    strRecord = ArrStrings(0).ToUpper
                                    PropLine = 0
                                    NoOfRecords = 0
                                Case ".OTHER_OUTLINE"
                                    strRecord = ArrStrings(0).ToUpper
                                    PropLine = 0
                                    NoOfRecords = 0
                                Case ".PLACE_OUTLINE"
                                    strRecord = ArrStrings(0).ToUpper
                                    PropLine = 0
                                    NoOfRecords = 0
                                Case ".DRILLED_HOLES"
                                    strRecord = ArrStrings(0).ToUpper
                                    PropLine = 0
                                    NoOfRecords = 0
                                Case ".PLACEMENT"
                                    strRecord = ArrStrings(0).ToUpper
                                    PropLine = 0
                                    NoOfRecords = 0
                                Case ".NOTES"
                                    strRecord = ArrStrings(0).ToUpper
                                    PropLine = 0
                                    NoOfRecords = 0

                                Case ".END_PLACE_KEEPOUT"
                                    strRecord = ArrStrings(0).ToUpper
                                    PropLine = 0
                                    NoOfRecords = 0
                                Case ".END_PLACE_OUTLINE"
                                    strRecord = ArrStrings(0).ToUpper
                                    PropLine = 0
                                    NoOfRecords = 0
                                Case ".END_PLACE_REGION"
                                    strRecord = ArrStrings(0).ToUpper
                                    PropLine = 0
                                    NoOfRecords = 0
                                ' Clearing strRecord makes the second switch ignore every
                                ' following line until a new section keyword arrives.
                                Case ".END_HEADER"
                                    strRecord = ""
                                    PropLine = 0

                                Case ".END_ROUTE_OUTLINE"
                                    strRecord = ""
                                    PropLine = 0
                                Case ".END_VIA_KEEPOUT"
                                    strRecord = ""
                                    PropLine = 0
                                Case ".END_ROUTE_KEEPOUT"
                                    strRecord = ""
                                    PropLine = 0
                                Case ".END_OTHER_OUTLINE"
                                    strRecord = ""
                                    PropLine = 0
                                Case ".END_DRILLED_HOLES"
                                    strRecord = ""
                                    PropLine = 0
                                Case ".END_PLACEMENT"
                                    strRecord = ""
                                    PropLine = 0
                                Case ".END_NOTES"
                                    strRecord = ""
                                    PropLine = 0

                                ' Any line that is not a keyword is a data line of the current
                                ' section.
                                Case Else
                                    PropLine = PropLine + 1

                                    ' Some sections have no side line, so their first data line is
                                    ' already the first outline point; jumping PropLine to 2 sends
                                    ' it to the point handler. In format 2 this applies to via
                                    ' keepouts, route outlines, place outlines and place regions,
                                    ' otherwise only to via keepouts.
                                    If PropLine = 1 Then
                                        If NewVar.SourceFormat = clsECADRevisions.eSourceFormat.Version2 Then
                                            If strRecord = ".VIA_KEEPOUT" Or strRecord = ".ROUTE_OUTLINE" Or
                                            strRecord = ".PLACE_OUTLINE" Or strRecord = ".PLACE_REGION" Then
                                                PropLine = 2
                                            End If
                                        Else
                                            If strRecord = ".VIA_KEEPOUT" Then
                                                PropLine = 2
                                            End If

                                        End If
                                    End If

                            End Select

                            ' The first record must be .HEADER; otherwise the import stops with
                            ' InvalidBoardFileFormat, and the Finally block still returns the
                            ' model as filled so far.
                            If BoardAndLibOnly = False Then
                                AddError(clsImportError.enumCodes.InvalidBoardFileFormat, clsImportError.enumSeverity.Error, 0)
                                Exit Function
                            End If

                            ' Acts on the data line according to the current section and its
                            ' PropLine.
                            Select Case strRecord
                                Case ".HEADER"
                                    ' First header line: file type, format version, source
                                    ' application, date and board file version; the number of
                                    ' fields decides where the version is read from.
                                    If PropLine = 1 Then
                                        ' Five fields: the last one, field 4, is the board file
                                        ' version, converted with CInt.
                                        If UBound(ArrStrings) = 4 Then
                                            NewVar.FileType = UCase(ArrStrings(0))
                                            ' Both decimal separators are accepted, so "2.0" and
                                            ' "2,0" mean format 2, and any other text, such as
                                            ' "3.0", means format 3.
                                            If ArrStrings(1) = "2.0" Or ArrStrings(1) = "2,0" Then
                                                NewVar.SourceFormat = clsECADRevisions.eSourceFormat.Version2
                                            Else
                                                NewVar.SourceFormat = clsECADRevisions.eSourceFormat.Version3
                                            End If
                                            NewVar.SourceAppName = ArrStrings(2)
                                            NewVar.objECAD.CreationDate = ArrStrings(3)
                                            NewVar.BoardFileVersion = CInt(ArrStrings(4))
                                        ElseIf UBound(ArrStrings) = 5 Then
                                            NewVar.FileType = UCase(ArrStrings(0))
                                            If ArrStrings(1) = "2.0" Or ArrStrings(1) = "2,0" Then
                                                NewVar.SourceFormat = clsECADRevisions.eSourceFormat.Version2
                                            Else
                                                NewVar.SourceFormat = clsECADRevisions.eSourceFormat.Version3
                                            End If
                                            NewVar.SourceAppName = ArrStrings(2)
                                            NewVar.objECAD.CreationDate = ArrStrings(3)
                                            NewVar.BoardFileVersion = CInt(ArrStrings(5))
                                        ElseIf UBound(ArrStrings) = 3 Then
                                            NewVar.FileType = UCase(ArrStrings(0))
                                            If ArrStrings(1) = "2.0" Or ArrStrings(1) = "2,0" Then
                                                NewVar.SourceFormat = clsECADRevisions.eSourceFormat.Version2
                                            Else
                                                NewVar.SourceFormat = clsECADRevisions.eSourceFormat.Version3
                                            End If
                                            NewVar.SourceAppName = ArrStrings(2)
                                            NewVar.objECAD.CreationDate = ArrStrings(3)
                                            NewVar.BoardFileVersion = 1
                                        Else
                                            NewVar.FileType = UCase(ArrStrings(0))
                                            If ArrStrings(1) = "2.0" Or ArrStrings(1) = "2,0" Then
                                                NewVar.SourceFormat = clsECADRevisions.eSourceFormat.Version2
                                            Else
                                                NewVar.SourceFormat = clsECADRevisions.eSourceFormat.Version3
                                            End If
                                            NewVar.SourceAppName = clsLanguage.langStr(949)
                                            NewVar.objECAD.CreationDate = ArrStrings(2)
                                            NewVar.BoardFileVersion = CInt(ArrStrings(3))
                                        End If

                                    End If

                                    ' Second header line: its last field names the units and sets
                                    ' Scale for the rest of the board file; "THOU" gives 0.0254,
                                    ' "INCH" or "INCHES" gives 25.4, and anything else, "MM"
                                    ' included, gives 1.
                                    If PropLine = 2 Then
                                        ' The board name is the board file name without folder and
                                        ' extension, so "main.emn" becomes "main".
                                        NewVar.BoardName = RemoveSuffix(NameOnly(BrdNameIn))
                                        Select Case ArrStrings(UBound(ArrStrings)).ToUpper
                                            Case "THOU"
                                                NewVar.Units = clsECADRevisions.IDFUnits.THOU
                                                Scale = UnitsThou
                                            Case "INCH", "INCHES"
                                                NewVar.Units = clsECADRevisions.IDFUnits.INCH
                                                Scale = UnitsInch
                                            Case Else
                                                NewVar.Units = clsECADRevisions.IDFUnits.MILLIMETER
                                                Scale = UnitsMM
                                        End Select
                                    End If

                                ' Board and panel outlines build the board component: PropLine 0
                                ' is the keyword line, 1 the thickness line, 2 the first point,
                                ' and higher values further points.
                                Case ".BOARD_OUTLINE", ".PANEL_OUTLINE"
                                    Select Case PropLine
                                        Case 0
                                            ' Boards(0) exists because GetComponents adds a board
                                            ' when the model has none.
                                            objBoard = NewVar.objECAD.Boards(0)
                                            objBoard.AddInstance.OnTop = True
                                            objBoard.Name = NewVar.BoardName
                                            objBoard.Type = clsComponent.ComponentType.Board

                                            ' Overrides the name just set, using the stored board
                                            ' file name without its extension.
                                            objBoard.Name = NameOnly(RemoveSuffix(NewVar.ECADFilePath))

                                            ' Board and panel outlines differ only in the IsPanel
                                            ' flag and the localized extrusion name.
                                            If strRecord = ".BOARD_OUTLINE" Then
                                                objBoardExtrusion = objBoard.Shape.AddExtrusion
                                                objBoardExtrusion.ExtrudeType = clsExtrusion.enmExtrudeType.cwBaseExtrusion
                                                objBoardExtrusion.Name = clsLanguage.langStr(939)
                                            Else
                                                objBoard.IsPanel = True
                                                objBoardExtrusion = objBoard.Shape.AddExtrusion
                                                objBoardExtrusion.ExtrudeType = clsExtrusion.enmExtrudeType.cwBaseExtrusion
                                                objBoardExtrusion.Name = clsLanguage.langStr(941)
                                            End If

                                        Case 1
                                            ' Thickness line: adds a layer and makes Layers(0) the
                                            ' board layer with that height, and the board takes
                                            ' the same height.
                                            NewVar.objECAD.AddLayer()
                                            NewVar.objECAD.Layers(0).type = clsLayer.layerType.letBoard
                                            NewVar.objECAD.Layers(0).name = clsLanguage.langStr(1501) & " 1"
                                            ' Example: with INCH units a thickness of "0.062"
                                            ' gives 0.062 × 25.4 = 1.5748 mm.
                                            NewVar.objECAD.Layers(0).height = StrToDbl(ArrStrings(0)) * Scale
                                            objBoard.Height = NewVar.objECAD.Layers(0).height

                                            ' The base extrusion runs from the back face to the
                                            ' top face of layer 0 and ends at the board thickness.
                                            objBoardExtrusion.zMinDef = clsExtrusion.enmZdefinition.cwBack
                                            objBoardExtrusion.zMaxDef = clsExtrusion.enmZdefinition.cwTop
                                            objBoardExtrusion.zMinLayer = 0
                                            objBoardExtrusion.zMaxLayer = 0
                                            objBoardExtrusion.zMax = objBoard.Height
                                            objBoardExtrusion.Name = "Board_Outline"

                                        ' First point line: its coordinates start the first loop,
                                        ' but its loop label is not stored, so NoOfRecords keeps
                                        ' the 0 set by the section keyword.
                                        Case 2
                                            XInitial = StrToDbl(ArrStrings(1)) * Scale
                                            YInitial = StrToDbl(ArrStrings(2)) * Scale
                                            OutlineSweepAngle = 0.0#

                                        ' Each later point line adds a segment from the previous
                                        ' point, unless its loop label differs from the last one
                                        ' seen.
                                        Case Is > 2

                                            ' A new loop label starts a cutout extrusion named
                                            ' with that label, and the line's point only becomes
                                            ' the start of the cutout's first segment. Example:
                                            ' labels 0, 0, 0, then 1; the line with 1 opens a
                                            ' cutout and adds no segment.
                                            j = NoOfRecords
                                            NoOfRecords = CInt(ArrStrings(0))

                                            If j <> NoOfRecords Then
                                                objBoardExtrusion = objBoard.Shape.AddExtrusion

                                                objBoardExtrusion.Name = clsLanguage.langStr(940) & " " & CStr(NoOfRecords)

                                                objBoardExtrusion.ExtrudeType = clsExtrusion.enmExtrudeType.cwCutout
                                                XInitial = StrToDbl(ArrStrings(1)) * Scale
                                                YInitial = StrToDbl(ArrStrings(2)) * Scale
                                                GoTo NextLine
                                            End If

                                            ' The segment runs from the previous point to this
                                            ' line's point; the fourth field is the sweep angle in
                                            ' degrees and is not scaled.
                                            objLineSegment = objBoardExtrusion.AddLineSegment
                                            objLineSegment.x1 = XInitial
                                            objLineSegment.y1 = YInitial

                                            objLineSegment.x2 = StrToDbl(ArrStrings(1)) * Scale
                                            objLineSegment.y2 = StrToDbl(ArrStrings(2)) * Scale
                                            InSweepAngle = StrToDbl(ArrStrings(3))

                                            ' An angle of 0 gives a straight segment (segType
                                            ' cwCurve), 360 a full circle, and any other value an
                                            ' arc with that included angle.
                                            If InSweepAngle = 0.0# Then
                                                objLineSegment.segType = clsLineSegment.enumsegType.cwCurve
                                            ElseIf InSweepAngle = 360.0# Then
                                                ' For a full circle the previous point is the centre
                                                ' and this point lies on the circle: CalcDiameter
                                                ' doubles their distance, so (0,0) and (3,4) give a
                                                ' diameter of 10; the stored end point is then reset
                                                ' to 0,0.
                                                objLineSegment.Diameter = CalcDiameter(objLineSegment.x1, objLineSegment.y1, objLineSegment.x2, objLineSegment.y2)
                                                objLineSegment.segType = clsLineSegment.enumsegType.cwCurveRing
                                                objLineSegment.x2 = 0
                                                objLineSegment.y2 = 0
                                            Else
                                                objLineSegment.segType = clsLineSegment.enumsegType.cwCurveArc
                                            End If

                                            objLineSegment.IncludeAngle = InSweepAngle

                                            ' The end of this segment is the start of the next one
                                            ' in the same loop.
                                            XInitial = objLineSegment.x2
                                            YInitial = objLineSegment.y2

                                    End Select


                                ' At the end keyword the last extrusion created for the outline
                                ' must have at least one segment; otherwise ExtrusionHeightMissing
                                ' is reported and reading goes on.
                                Case ".END_BOARD_OUTLINE"
                                    If PropLine = 0 Then
                                        If objBoardExtrusion.nLineSegments < 1 Then
                                            AddError(clsImportError.enumCodes.ExtrusionHeightMissing, clsImportError.enumSeverity.Error, 0)
                                        End If
                                    End If

                                ' Route outlines, keepouts, other outlines, place outlines and
                                ' place regions each become a keepout on the board, read with the
                                ' same line structure as the board outline: keyword, side line,
                                ' then points.
                                Case ".ROUTE_OUTLINE", ".VIA_KEEPOUT", ".PLACE_KEEPOUT", ".ROUTE_KEEPOUT", ".OTHER_OUTLINE", ".PLACE_OUTLINE", ".PLACE_REGION"
                                    Select Case PropLine
                                        Case 0
                                            ' The section keyword picks the keepout kind; the Case
                                            ' Else branch is reached by .OTHER_OUTLINE.
                                            Select Case strRecord
                                                Case ".ROUTE_OUTLINE"
                                                    objKeepout = NewVar.objECAD.Boards(0).AddKeepout(clsComponent.ComponentType.RoutingVoid)
                                                Case ".PLACE_KEEPOUT"
                                                    objKeepout = NewVar.objECAD.Boards(0).AddKeepout(clsComponent.ComponentType.IDFCompLocationKeepOut)
                                                Case ".ROUTE_KEEPOUT"
                                                    objKeepout = NewVar.objECAD.Boards(0).AddKeepout(clsComponent.ComponentType.IDFUndefined)
                                                Case ".VIA_KEEPOUT"
                                                    objKeepout = NewVar.objECAD.Boards(0).AddKeepout(clsComponent.ComponentType.IDFViaPermitted)
                                                Case ".PLACE_OUTLINE"
                                                    objKeepout = NewVar.objECAD.Boards(0).AddKeepout(clsComponent.ComponentType.IDFPlacementOutlinenPerm)
                                                Case ".PLACE_REGION"
                                                    objKeepout = NewVar.objECAD.Boards(0).AddKeepout(clsComponent.ComponentType.IDFPlacementRegion)
                                                Case Else
                                                    objKeepout = NewVar.objECAD.Boards(0).AddKeepout(clsComponent.ComponentType.Available)
                                            End Select

                                            ' Each keepout gets one instance and one base
                                            ' extrusion here; later loops of the same section add
                                            ' more extrusions to this keepout.
                                            objKeepoutInst = objKeepout.AddInstance
                                            objKeepoutExtrusion = objKeepout.Shape.AddExtrusion()
                                            objKeepoutExtrusion.ExtrudeType = clsExtrusion.enmExtrudeType.cwBaseExtrusion

                                            ' In format 3 the keyword line carries an owner field:
                                            ' "MCAD" or "ECAD" set that owner, and any other text
                                            ' sets NOOWNER. In format 2 the owner is left as it
                                            ' was.
                                            If UBound(ArrStrings) > 0 And NewVar.SourceFormat = clsECADRevisions.eSourceFormat.Version3 Then
                                                Select Case ArrStrings(1).ToUpper

                                                    Case "MCAD"
                                                        objKeepout.Owner = clsKeepout.KeepoutOwner.MCAD
                                                    Case "ECAD"
                                                        objKeepout.Owner = clsKeepout.KeepoutOwner.ECAD
                                                    Case Else
                                                        objKeepout.Owner = clsKeepout.KeepoutOwner.NOOWNER

                                                End Select
                                            End If

                                            ' Keepout and instance names append the board's
                                            ' running count of that keepout kind, read just after
                                            ' AddKeepout; other outlines get their keepout name
                                            ' from the side line instead.
                                            Select Case strRecord
                                                Case ".ROUTE_OUTLINE"
                                                    objKeepout.Name = clsLanguage.langStr(509) & " " & CStr(NewVar.objECAD.Boards(0).nRouteKeepIns)
                                                    objKeepoutExtrusion.Name = clsLanguage.langStr(942)
                                                    objKeepout.RoutingLayerType = clsKeepout.RoutingLayers.allLayersRoutingRestriction

                                                    ' The instance ID is the configured feature name for
                                                    ' the keepout type plus the count; the side line
                                                    ' later appends the layer text.
                                                    objKeepoutInst.ID = clsOptions.Instance.GetCADFeatureName(objKeepout.Type) & " " & CStr(NewVar.objECAD.Boards(0).nRouteKeepIns)

                                                Case ".PLACE_KEEPOUT"
                                                    objKeepout.Name = clsLanguage.langStr(512) & " " & CStr(NewVar.objECAD.Boards(0).nCompKeepOuts)
                                                    objKeepoutExtrusion.Name = clsLanguage.langStr(943)
                                                    objKeepoutInst.ID = clsOptions.Instance.GetCADFeatureName(objKeepout.Type) & " " & CStr(NewVar.objECAD.Boards(0).nCompKeepOuts)

                                                Case ".ROUTE_KEEPOUT"
                                                    objKeepout.Name = clsLanguage.langStr(511) & " " & CStr(NewVar.objECAD.Boards(0).nRouteKeepOuts)
                                                    objKeepoutExtrusion.Name = clsLanguage.langStr(944)
                                                    objKeepoutInst.ID = clsOptions.Instance.GetCADFeatureName(objKeepout.Type) & " " & CStr(NewVar.objECAD.Boards(0).nRouteKeepOuts)

                                                Case ".VIA_KEEPOUT"
                                                    objKeepout.Name = clsLanguage.langStr(513) & " " & CStr(NewVar.objECAD.Boards(0).nViaKeepOuts)
                                                    objKeepoutExtrusion.Name = clsLanguage.langStr(945)
                                                    objKeepoutInst.ID = clsOptions.Instance.GetCADFeatureName(objKeepout.Type) & " " & CStr(NewVar.objECAD.Boards(0).nViaKeepOuts)

                                                Case ".PLACE_OUTLINE"
                                                    objKeepout.Name = clsLanguage.langStr(510) & " " & CStr(NewVar.objECAD.Boards(0).nCompKeepIns)
                                                    objKeepoutExtrusion.Name = clsLanguage.langStr(946)
                                                    objKeepoutInst.ID = clsOptions.Instance.GetCADFeatureName(objKeepout.Type) & " " & CStr(NewVar.objECAD.Boards(0).nCompKeepIns)

                                                Case ".PLACE_REGION"
                                                    objKeepout.Name = clsLanguage.langStr(1141) & " " & CStr(NewVar.objECAD.Boards(0).nCompGroups)
                                                    objKeepoutExtrusion.Name = clsLanguage.langStr(1143)
                                                    objKeepoutInst.ID = clsOptions.Instance.GetCADFeatureName(objKeepout.Type) & " " & CStr(NewVar.objECAD.Boards(0).nCompGroups)

                                                Case ".OTHER_OUTLINE"
                                                    objKeepoutExtrusion.Name = clsLanguage.langStr(947)
                                                    objKeepoutInst.ID = clsOptions.Instance.GetCADFeatureName(objKeepout.Type) & " " & CStr(NewVar.objECAD.Boards(0).nOtherOutlines)

                                            End Select

                                        ' Side line. For route and placement sections the first
                                        ' field names the side and an optional second field gives
                                        ' the height.
                                        Case 1
                                            Select Case strRecord
                                                Case ".ROUTE_OUTLINE", ".ROUTE_KEEPOUT", ".PLACE_KEEPOUT", ".PLACE_OUTLINE", ".PLACE_REGION"
                                                    Select Case ArrStrings(0).ToUpper
                                                        ' TOP puts the extrusion on the top face with a
                                                        ' positive height offset; BOTTOM puts it on the back
                                                        ' face with a negative one, so "BOTTOM 2" in
                                                        ' millimetres gives a zMaxOffset of -2.
                                                        Case "TOP"
                                                            objKeepout.RoutingLayerType = clsKeepout.RoutingLayers.oneSideTopLayer
                                                            objKeepoutInst.OnTop = True
                                                            objKeepoutInst.ID = objKeepoutInst.ID & "-" & objKeepout.RoutingLayersAsString()
                                                            objKeepoutExtrusion.zMinDef = clsExtrusion.enmZdefinition.cwTop
                                                            objKeepoutExtrusion.zMaxDef = clsExtrusion.enmZdefinition.cwTop
                                                            objKeepoutExtrusion.zMinLayer = 0
                                                            objKeepoutExtrusion.zMaxLayer = 0

                                                            If UBound(ArrStrings) > 0 Then
                                                                objKeepoutExtrusion.zMaxOffset = StrToDbl(ArrStrings(1)) * Scale
                                                            End If

                                                        Case "BOTTOM"
                                                            objKeepout.RoutingLayerType = clsKeepout.RoutingLayers.oneSideBackLayer
                                                            objKeepoutInst.OnTop = False
                                                            objKeepoutInst.ID = objKeepoutInst.ID & "-" & objKeepout.RoutingLayersAsString()
                                                            objKeepoutExtrusion.zMinDef = clsExtrusion.enmZdefinition.cwBack
                                                            objKeepoutExtrusion.zMaxDef = clsExtrusion.enmZdefinition.cwBack
                                                            objKeepoutExtrusion.zMinLayer = 0
                                                            objKeepoutExtrusion.zMaxLayer = 0

                                                            If UBound(ArrStrings) > 0 Then
                                                                objKeepoutExtrusion.zMaxOffset = -(StrToDbl(ArrStrings(1)) * Scale)
                                                            End If

                                                        ' BOTH, INNER and unknown sides change only the
                                                        ' layer type, side and ID; the extrusion keeps its
                                                        ' default z setup.
                                                        Case "BOTH"
                                                            objKeepout.RoutingLayerType = clsKeepout.RoutingLayers.doubleSidedRoutingRestriction
                                                            objKeepoutInst.OnTop = True
                                                            objKeepoutInst.ID = objKeepoutInst.ID & "-" & objKeepout.RoutingLayersAsString()

                                                        Case "INNER"
                                                            objKeepout.RoutingLayerType = clsKeepout.RoutingLayers.innerSidedRoutingRestrictionOnly
                                                            objKeepoutInst.OnTop = True
                                                            objKeepoutInst.ID = objKeepoutInst.ID & "-" & objKeepout.RoutingLayersAsString()
                                                        Case Else
                                                            objKeepout.RoutingLayerType = clsKeepout.RoutingLayers.allLayersRoutingRestriction
                                                            objKeepoutInst.OnTop = True
                                                            objKeepoutInst.ID = objKeepoutInst.ID & "-" & objKeepout.RoutingLayersAsString()

                                                    End Select

                                                ' Side line of an other outline: name, thickness and
                                                ' side. An empty quoted name is replaced by a
                                                ' localized name with the count.
                                                Case ".OTHER_OUTLINE"
                                                    If ArrStrings(0) = "" Then
                                                        objKeepout.Name = clsLanguage.langStr(518) & " " & CStr(NewVar.objECAD.Boards(0).nOtherOutlines)
                                                    Else
                                                        objKeepout.Name = ArrStrings(0)
                                                    End If

                                                    ' With a side field, BOTTOM places the extrusion on
                                                    ' the back face with a negative offset, and anything
                                                    ' else on the top face with a positive one; without
                                                    ' it the outline goes on top, using field 1 as
                                                    ' thickness.
                                                    If UBound(ArrStrings) > 1 Then
                                                        objKeepoutExtrusion.zMinDef = clsExtrusion.enmZdefinition.cwBack
                                                        objKeepoutExtrusion.zMaxDef = clsExtrusion.enmZdefinition.cwBack
                                                        objKeepoutExtrusion.zMinLayer = 0
                                                        objKeepoutExtrusion.zMaxLayer = 0

                                                        Select Case ArrStrings(2).ToUpper
                                                            Case "BOTTOM"
                                                                objKeepoutInst.OnTop = False
                                                                objKeepoutExtrusion.zMaxOffset = -(StrToDbl(ArrStrings(1)) * Scale)
                                                            Case Else
                                                                objKeepoutInst.OnTop = True
                                                                objKeepoutExtrusion.zMaxOffset = StrToDbl(ArrStrings(1)) * Scale
                                                                objKeepoutExtrusion.zMinDef = clsExtrusion.enmZdefinition.cwTop
                                                                objKeepoutExtrusion.zMaxDef = clsExtrusion.enmZdefinition.cwTop
                                                        End Select
                                                    Else
                                                        objKeepoutInst.OnTop = True
                                                        objKeepoutExtrusion.zMinDef = clsExtrusion.enmZdefinition.cwTop
                                                        objKeepoutExtrusion.zMaxDef = clsExtrusion.enmZdefinition.cwTop
                                                        objKeepoutExtrusion.zMinLayer = 0
                                                        objKeepoutExtrusion.zMaxLayer = 0
                                                        objKeepoutExtrusion.zMaxOffset = StrToDbl(ArrStrings(1)) * Scale
                                                    End If

                                            End Select
                                            ' The keepout height is the size of the offset, so a
                                            ' bottom offset of -2 gives a height of 2.
                                            objKeepout.Height = Math.Abs(objKeepoutExtrusion.zMaxOffset)

                                        ' First point of a keepout: unlike the board outline, its
                                        ' loop label is stored, so the next line with the same
                                        ' label adds a segment.
                                        Case 2

                                            NoOfRecords = CInt(ArrStrings(0))
                                            XInitial = StrToDbl(ArrStrings(1)) * Scale
                                            YInitial = StrToDbl(ArrStrings(2)) * Scale
                                            OutlineSweepAngle = 0.0#
                                            ' These values are stored so that later loops of this
                                            ' section, which create new extrusions, get the same z
                                            ' setup and side.
                                            KozMinDef = objKeepoutExtrusion.zMinDef
                                            KoZMaxDef = objKeepoutExtrusion.zMaxDef
                                            KozMinLayer = objKeepoutExtrusion.zMinLayer
                                            KoZMaxLayer = objKeepoutExtrusion.zMaxLayer
                                            KoBoardSide = objKeepoutInst.OnTop
                                            KoZOffset = objKeepoutExtrusion.zMaxOffset

                                        ' Later point lines work as for the board outline, except
                                        ' that a new loop adds a base extrusion copying the z
                                        ' setup saved on the first point line.
                                        Case Is > 2

                                            j = NoOfRecords
                                            NoOfRecords = CInt(ArrStrings(0))

                                            If j <> NoOfRecords Then
                                                objKeepoutExtrusion = objKeepout.Shape.AddExtrusion
                                                ' Loop label L gives the name suffix L+1, so loop 1
                                                ' is named with 2.
                                                objKeepoutExtrusion.Name = clsLanguage.langStr(947) & " " & CStr(NoOfRecords + 1)
                                                objKeepoutExtrusion.ExtrudeType = clsExtrusion.enmExtrudeType.cwBaseExtrusion

                                                objKeepoutExtrusion.zMinDef = KozMinDef
                                                objKeepoutExtrusion.zMaxDef = KoZMaxDef
                                                objKeepoutExtrusion.zMinLayer = KozMinLayer
                                                objKeepoutExtrusion.zMaxLayer = KoZMaxLayer
                                                objKeepoutInst.OnTop = KoBoardSide
                                                objKeepoutExtrusion.zMaxOffset = KoZOffset

                                                XInitial = StrToDbl(ArrStrings(1)) * Scale
                                                YInitial = StrToDbl(ArrStrings(2)) * Scale
                                                GoTo NextLine
                                            End If

                                            objLineSegment = objKeepoutExtrusion.AddLineSegment
                                            objLineSegment.x1 = XInitial
                                            objLineSegment.y1 = YInitial

                                            objLineSegment.x2 = StrToDbl(ArrStrings(1)) * Scale
                                            objLineSegment.y2 = StrToDbl(ArrStrings(2)) * Scale
                                            InSweepAngle = StrToDbl(ArrStrings(3))

                                            If InSweepAngle = 0.0# Then
                                                objLineSegment.segType = clsLineSegment.enumsegType.cwCurve
                                            ElseIf InSweepAngle = 360.0# Then
                                                objLineSegment.Diameter = CalcDiameter(objLineSegment.x1, objLineSegment.y1, objLineSegment.x2, objLineSegment.y2)
                                                objLineSegment.segType = clsLineSegment.enumsegType.cwCurveRing
                                                objLineSegment.x2 = 0
                                                objLineSegment.y2 = 0
                                            Else
                                                objLineSegment.segType = clsLineSegment.enumsegType.cwCurveArc
                                            End If

                                            objLineSegment.IncludeAngle = InSweepAngle
                                            XInitial = objLineSegment.x2
                                            YInitial = objLineSegment.y2
                                    End Select


                                ' Placement lines come in pairs. Odd PropLine values are name
                                ' lines (package name, part number, optional reference
                                ' designator), and even values are position lines, which are used
                                ' only when the name line found a library part.
                                Case ".PLACEMENT"
                                    If PropLine > 0 Then

                                        If ArrStrings(0) = "#" Then
                                            AddError(clsImportError.enumCodes.PlaceNameIDMissing, clsImportError.enumSeverity.Warning, LineNum, "")
                                            PropLine = 0    ' This is to simulate a block of data
                                            GoTo NextLine
                                        End If

                                        ' The number of fields decides whether a reference
                                        ' designator is present.
                                        If isOdd(PropLine) Then     ' Either ArrStrings(0) or ArrStrings(1) should be the part number
                                            Select Case UBound(ArrStrings)
                                                Case 0        ' there is no part number contained in database
                                                    AddError(clsImportError.enumCodes.MissingPartNumber, clsImportError.enumSeverity.Error, LineNum, ArrStrings(0))
                                                    objFile.Close()
                                                    Exit Function
                                                Case 1
                                                    ' The SwapName option swaps which of the first two
                                                    ' fields is taken as the component name and which as
                                                    ' the shape or part number used in the lookup.
                                                    If clsOptions.Instance.SwapName = False Then
                                                        strComponent = ArrStrings(0)
                                                        strCompShape = ArrStrings(1)
                                                    Else
                                                        strComponent = ArrStrings(1)
                                                        strCompShape = ArrStrings(0)
                                                    End If
                                                    ' The third lookup argument is False when
                                                    ' LinkIDFFilesByNameOnly is set, True otherwise.
                                                    If clsOptions.Instance.LinkIDFFilesByNameOnly Then
                                                        objBoardComp = NewVar.objECAD.Boards(0).GetComponentByName(strComponent, strCompShape, False, PartFound)
                                                    Else
                                                        objBoardComp = NewVar.objECAD.Boards(0).GetComponentByName(strComponent, strCompShape, True, PartFound)
                                                    End If

                                                    ' On a hit, a new instance is added to the found
                                                    ' component, with an ID made of name, part and the
                                                    ' component's instance count, e.g. "CAP_C0603-3". On
                                                    ' a miss a warning is logged, and the next position
                                                    ' line is ignored because PartFound is then False.
                                                    If PartFound Then
                                                        objBoardInst = objBoardComp.AddInstance
                                                        objBoardInst.PartNumber = strCompShape
                                                        objBoardInst.RefDes = ""
                                                        objBoardInst.ID = strComponent & "_" & strCompShape & "-" & objBoardComp.nInstances
                                                    Else

                                                        AddError(clsImportError.enumCodes.IDFPartInLibraryMissing, clsImportError.enumSeverity.Warning, LineNum, ArrStrings(1))
                                                    End If
                                                    GoTo NextLine
                                                Case Else
                                                    If clsOptions.Instance.SwapName = False Then
                                                        strComponent = ArrStrings(0)
                                                        strCompShape = ArrStrings(1)
                                                    Else
                                                        strComponent = ArrStrings(1)
                                                        strCompShape = ArrStrings(0)
                                                    End If
                                                    If clsOptions.Instance.LinkIDFFilesByNameOnly Then
                                                        objBoardComp = NewVar.objECAD.Boards(0).GetComponentByName(strComponent, strCompShape, False, PartFound)
                                                    Else
                                                        objBoardComp = NewVar.objECAD.Boards(0).GetComponentByName(strComponent, strCompShape, True, PartFound)
                                                    End If
                                                    ' With three or more fields the third is the
                                                    ' reference designator, which later links drilled
                                                    ' holes to this instance.
                                                    If PartFound Then
                                                        objBoardInst = objBoardComp.AddInstance
                                                        objBoardInst.PartNumber = strCompShape
                                                        objBoardInst.RefDes = ArrStrings(2)
                                                        objBoardInst.ID = strComponent & "_" & strCompShape & "-" & objBoardComp.nInstances
                                                    Else
                                                        AddError(clsImportError.enumCodes.IDFPartInLibraryMissing, clsImportError.enumSeverity.Warning, LineNum, ArrStrings(2))
                                                    End If
                                                    GoTo NextLine
                                            End Select



                                        Else     ' evaluating placement line only when part was found in library

                                            ' Position line fields depend on the format: format 2
                                            ' has x, y, rotation, side and status; format 3 adds z
                                            ' after y. Rotation stays in degrees and is not
                                            ' scaled.
                                            If PartFound Then
                                                If NewVar.SourceFormat = clsECADRevisions.eSourceFormat.Version2 Then
                                                    objBoardInst.Xpos = StrToDbl(ArrStrings(0)) * Scale
                                                    objBoardInst.Ypos = StrToDbl(ArrStrings(1)) * Scale
                                                    objBoardInst.Rotation = StrToDbl(ArrStrings(2))
                                                    objBoardInst.Zpos = 0.0#
                                                    ' The side is compared case-sensitively, so only
                                                    ' "TOP" means the top side.
                                                    If ArrStrings(3) = "TOP" Then
                                                        objBoardInst.OnTop = True
                                                    Else
                                                        objBoardInst.OnTop = False
                                                    End If
                                                    ' "PLACED" fixes the instance; "ECAD" and "MCAD" set
                                                    ' only the owner and leave Placement as it was; any
                                                    ' other status makes the instance free.
                                                    Select Case ArrStrings(4)
                                                        Case "PLACED"
                                                            objBoardInst.Placement = clsInstance.InstancePlacement.Fixed
                                                        Case "ECAD"
                                                            objBoardInst.Owner = clsInstance.InstanceOwner.ECAD
                                                        Case "MCAD"
                                                            objBoardInst.Owner = clsInstance.InstanceOwner.MCAD
                                                        Case Else
                                                            objBoardInst.Placement = clsInstance.InstancePlacement.Free
                                                    End Select
                                                Else
                                                    ' Example with INCH units: "1.0 2.0 0.1 90 TOP
                                                    ' PLACED" gives x 25.4, y 50.8, z 2.54 and rotation
                                                    ' 90, on top and fixed.
                                                    objBoardInst.Xpos = StrToDbl(ArrStrings(0)) * Scale
                                                    objBoardInst.Ypos = StrToDbl(ArrStrings(1)) * Scale
                                                    InitialZ = StrToDbl(ArrStrings(2)) * Scale
                                                    objBoardInst.Rotation = StrToDbl(ArrStrings(3))
                                                    If ArrStrings(4) = "TOP" Then
                                                        objBoardInst.Zpos = InitialZ
                                                        objBoardInst.OnTop = True
                                                    Else
                                                        objBoardInst.Zpos = InitialZ
                                                        objBoardInst.OnTop = False
                                                    End If

                                                    Select Case ArrStrings(5)
                                                        Case "PLACED"
                                                            objBoardInst.Placement = clsInstance.InstancePlacement.Fixed
                                                        Case "ECAD"
                                                            objBoardInst.Owner = clsInstance.InstanceOwner.ECAD
                                                        Case "MCAD"
                                                            objBoardInst.Owner = clsInstance.InstanceOwner.MCAD
                                                        Case Else
                                                            objBoardInst.Placement = clsInstance.InstancePlacement.Free

                                                    End Select
                                                End If
                                            End If
                                        End If
                                    End If

                                Case ".DRILLED_HOLES"        ' Start in Version 3
                                    If PropLine = 0 Then GoTo NextLine

                                    If ArrStrings(0) = "#" Then
                                        AddError(clsImportError.enumCodes.PlaceNameIDMissing, clsImportError.enumSeverity.Warning, LineNum, "")
                                        GoTo NextLine
                                    End If

                                    ' "PTH" adds a plated hole and "NPTH" a non-plated one; the ID
                                    ' uses the board's count of that kind, e.g. "PTH_5".
                                    Select Case ArrStrings(3)
                                        Case "PTH"
                                            objHole = objBoard.AddHole(True)
                                            ' A custom name that contains the localized text is
                                            ' cleared.
                                            If Not objHole.customName Is Nothing Then
                                                If objHole.customName.Contains(clsLanguage.langStr(1571)) Then
                                                    objHole.customName = ""
                                                End If
                                            End If

                                            objHole.ID = "PTH_" & CStr(objBoard.nPlatedHoles)
                                        Case "NPTH"
                                            objHole = objBoard.AddHole(False)
                                            If Not objHole.customName Is Nothing Then
                                                If objHole.customName.Contains(clsLanguage.langStr(1571)) Then
                                                    objHole.customName = ""
                                                End If
                                            End If
                                            objHole.ID = "NPTH_" & CStr(objBoard.nNonPlatedHoles)
                                    End Select

                                    ' Each hole is a cutout ring through the board thickness taken
                                    ' from the outline's thickness line; the diameter is field 0
                                    ' in file units, so "0.8" in millimetres gives 0.8.
                                    Dim objHoleExtrusion As clsExtrusion = objHole.Shape.AddExtrusion
                                    objHoleExtrusion.ExtrudeType = clsExtrusion.enmExtrudeType.cwCutout
                                    objHoleExtrusion.zMax = objBoard.Height
                                    objLineSegment = objHoleExtrusion.AddLineSegment
                                    objLineSegment.segType = clsLineSegment.enumsegType.cwCurveRing
                                    objLineSegment.Diameter = (StrToDbl(ArrStrings(0))) * Scale

                                    objHole.Xpos = (StrToDbl(ArrStrings(1))) * Scale
                                    objHole.Ypos = (StrToDbl(ArrStrings(2))) * Scale

                                    ' Field 4 is kept as text; after the whole file is read it is
                                    ' matched against reference designators to link the hole to an
                                    ' instance.
                                    If UBound(ArrStrings) > 3 Then objHole.AssociatedPart = ArrStrings(4)

                                    ' Field 5 maps MTG, PIN, TOOL and VIA to hole types,
                                    ' case-sensitively; a missing field or other text gives the
                                    ' undefined type.
                                    If UBound(ArrStrings) > 4 Then
                                        Select Case ArrStrings(5)
                                            Case "MTG"
                                                objHole.HoleType = clsHole.enmHoleType.Mounting
                                            Case "PIN"
                                                objHole.HoleType = clsHole.enmHoleType.enmPinHole
                                            Case "TOOL"
                                                objHole.HoleType = clsHole.enmHoleType.enmToolingHole
                                            Case "VIA"
                                                objHole.HoleType = clsHole.enmHoleType.enmVia
                                            Case Else
                                                objHole.HoleType = clsHole.enmHoleType.enmUndefined
                                        End Select
                                    Else
                                        objHole.HoleType = clsHole.enmHoleType.enmUndefined
                                    End If
                                    ' Field 6 is compared after UCase, so "mcad" also counts as
                                    ' MCAD.
                                    If UBound(ArrStrings) > 5 Then
                                        Select Case UCase(ArrStrings(6))
                                            Case "MCAD"
                                                objHole.HoleOwner = clsHole.enmHoleOwner.enmMCAD
                                            Case "ECAD"
                                                objHole.HoleOwner = clsHole.enmHoleOwner.ECAD
                                            Case Else
                                                objHole.HoleOwner = clsHole.enmHoleOwner.enmUnkown
                                        End Select
                                    Else
                                        objHole.HoleOwner = clsHole.enmHoleOwner.enmUnkown
                                    End If

                                ' Each note line gives x, y, text height, text length and the
                                ' text, which must be quoted if it contains blanks, because
                                ' GetRecords splits on unquoted blanks.
                                Case ".NOTES"
                                    If PropLine > 0 Then
                                        Dim oNote As clsNote = NewVar.objECAD.Boards(0).AddNote
                                        oNote.Xpos = StrToDbl(ArrStrings(0)) * Scale
                                        oNote.Ypos = StrToDbl(ArrStrings(1)) * Scale
                                        oNote.Height = StrToDbl(ArrStrings(2)) * Scale
                                        oNote.Length = StrToDbl(ArrStrings(3)) * Scale
                                        oNote.Text = ArrStrings(4)
                                    End If


                            End Select


' Every GoTo lands here, skipping the rest of the record handling while still counting the record.
NextLine:
                            LineNum = LineNum + 1
                        Loop Until (strLine Is Nothing)

                        ' The explicit Close covers the normal end; the disposal at End Using
                        ' covers the exits that skip it.
                        objFile.Close()

                    End Using


                    ' Every instance with a reference designator is indexed as
                    ' "CO,component,instance"; when two instances share a designator, the first
                    ' one found keeps the key.
                    NamesDict = New Hashtable
                    For i = 0 To NewVar.objECAD.Boards(0).nComponents - 1
                        For j = 0 To NewVar.objECAD.Boards(0).Components(i).nInstances - 1
                            If NewVar.objECAD.Boards(0).Components(i).Instances(j).RefDes <> "" Then
                                If Not NamesDict.ContainsKey(NewVar.objECAD.Boards(0).Components(i).Instances(j).RefDes) Then
                                    NamesDict.Add(NewVar.objECAD.Boards(0).Components(i).Instances(j).RefDes, "CO," & CStr(i) & "," & CStr(j))
                                End If
                            End If
                        Next
                    Next


                    ' Hole linking runs only when there are fewer than 2500 holes of that kind;
                    ' otherwise the holes keep only their text association.
                    If NewVar.objECAD.Boards(0).nPlatedHoles < 2500 Then
                        For i = 0 To NewVar.objECAD.Boards(0).nPlatedHoles - 1
                            ' Holes with an empty association, or with the markers "NOREFDES" or
                            ' "BOARD", are left unlinked.
                            If NewVar.objECAD.Boards(0).PlatedHoles(i).AssociatedPart <> "" And
                                NewVar.objECAD.Boards(0).PlatedHoles(i).AssociatedPart <> "NOREFDES" And
                                NewVar.objECAD.Boards(0).PlatedHoles(i).AssociatedPart <> "BOARD" Then

                                ' A failure while linking one hole is swallowed so that the
                                ' remaining holes are still processed.
                                Try
                                    NamesIndex = ""
                                    ' Hashtable.Item returns Nothing for an unknown key, so an
                                    ' unmatched designator leaves NamesIndex empty and the hole
                                    ' unlinked.
                                    If Not IsNothing(NamesDict.Item(NewVar.objECAD.Boards(0).PlatedHoles(i).AssociatedPart)) Then NamesIndex = NamesDict.Item(NewVar.objECAD.Boards(0).PlatedHoles(i).AssociatedPart).ToString

                                    If NamesIndex <> "" Then
                                        ' Example: "CO,4,1" splits into "CO", "4" and "1" and
                                        ' selects instance 1 of component 4.
                                        NamesIndexParts = NamesIndex.Split(","c)
                                        NewInstance = NewVar.objECAD.Boards(0).Components(CInt(NamesIndexParts(1))).Instances(CInt(NamesIndexParts(2)))
                                        If Not NewInstance Is Nothing Then
                                            NewVar.objECAD.Boards(0).PlatedHoles(i).AssociatedInstance = NewInstance
                                            NewVar.objECAD.Boards(0).PlatedHoles(i).AssociatedPart = NewInstance.RefDes
                                            ' The instance receives the hole's index in the plated
                                            ' hole list.
                                            NewInstance.AddAssociatedHole(i)
                                        End If
                                    End If
                                Catch

                                End Try
                            End If
                        Next
                    End If

                    ' The same linking for non-plated holes; here the index passed to
                    ' AddAssociatedHole refers to the non-plated list.
                    If NewVar.objECAD.Boards(0).nNonPlatedHoles < 2500 Then
                        For i = 0 To NewVar.objECAD.Boards(0).nNonPlatedHoles - 1
                            If NewVar.objECAD.Boards(0).NonPlatedHoles(i).AssociatedPart <> "" And
                                NewVar.objECAD.Boards(0).NonPlatedHoles(i).AssociatedPart <> "NOREFDES" And
                                NewVar.objECAD.Boards(0).NonPlatedHoles(i).AssociatedPart <> "BOARD" Then

                                Try
                                    NamesIndex = ""
                                    If Not IsNothing(NamesDict.Item(NewVar.objECAD.Boards(0).NonPlatedHoles(i).AssociatedPart)) Then NamesIndex = NamesDict.Item(NewVar.objECAD.Boards(0).NonPlatedHoles(i).AssociatedPart).ToString

                                    If NamesIndex <> "" Then
                                        NamesIndexParts = NamesIndex.Split(","c)
                                        NewInstance = NewVar.objECAD.Boards(0).Components(CInt(NamesIndexParts(1))).Instances(CInt(NamesIndexParts(2)))
                                        If Not NewInstance Is Nothing Then
                                            NewVar.objECAD.Boards(0).NonPlatedHoles(i).AssociatedInstance = NewInstance
                                            NewVar.objECAD.Boards(0).NonPlatedHoles(i).AssociatedPart = NewInstance.RefDes
                                            NewInstance.AddAssociatedHole(i)
                                        End If
                                    End If
                                Catch
                                End Try
                            End If
                        Next
                    End If

                End If
            Else
                AddError(clsImportError.enumCodes.FileNotFound, clsImportError.enumSeverity.Error, 0)
            End If
            ' A result without any board is also reported with the ExtrusionHeightMissing code.
            If NewVar.objECAD.nBoards = 0 Then AddError(clsImportError.enumCodes.ExtrusionHeightMissing, clsImportError.enumSeverity.Error, 0)

        Catch ex As Exception

            ' On any exception, such as a CInt on text, a board that was never reached gets that
            ' code too, the record is reported with MissingPartNumber and the raw line, and
            ' Boards(0) is set to Nothing.
            If objBoard Is Nothing Then AddError(clsImportError.enumCodes.ExtrusionHeightMissing, clsImportError.enumSeverity.Error, 0)

            AddError(clsImportError.enumCodes.MissingPartNumber, clsImportError.enumSeverity.Error, LineNum, strLine)
            NewVar.objECAD.Boards(0) = Nothing

        Finally

            objLineSegment = Nothing
            objHole = Nothing
            objBoardInst = Nothing
            objBoardComp = Nothing
            objKeepoutExtrusion = Nothing
            objKeepoutInst = Nothing
            objKeepout = Nothing
            objBoardExtrusion = Nothing
            objBoard = Nothing
            ' Outputs are copied here so that every exit path, including Exit Function and
            ' exceptions, hands back the errors and the model.
            ErrorEncountered = lErrorEncountered
            ErrorInfo = objErrors
            IDFFiletoUDT = NewVar

        End Try

    End Function

    ''' <summary>
    ''' Reads the library file into components on Boards(0) of objRevisions, adding that board first
    ''' if the model has none. Each .ELECTRICAL or .MECHANICAL section becomes one component whose
    ''' first extrusion holds its outline, and PROP lines add properties to the component created
    ''' last.
    ''' </summary>
    Private Function GetComponents(ByRef objRevisions As clsECADRevisions,
                                   ByVal LibraryFilePath As String) As Boolean

        Dim objComponent As clsComponent = Nothing
        Dim objComponentExtrusion As clsExtrusion = Nothing
        Dim objLineSegment As clsLineSegment = Nothing

        Dim objFile As StreamReader
        Dim FileRecord As String
        Dim ArrStrings() As String = Nothing
        Dim strRecord As String = ""
        Dim PropLine As Integer
        Dim XInitial As Double
        Dim YInitial As Double
        Dim OutlineSweepAngle As Double
        Dim NoOfRecords As Integer


        ' Factor from library units to millimetres, set from each component's first line and kept
        ' for later components that leave the unit field out.
        Dim ScaleFactor As Double = 1.0#

        Try

            ' Creating the board here is what lets IDFFiletoUDT use Boards(0) without checking for
            ' it.
            If objRevisions.objECAD.nBoards = 0 Then
                objRevisions.objECAD.AddBoard()
            End If

            NoOfRecords = 0

            ' A missing library only logs a warning, and the board file can still be read.
            If System.IO.File.Exists(LibraryFilePath) Then
                Select Case clsOptions.Instance.IDFEncoding
                    Case 1
                        objFile = New StreamReader(LibraryFilePath, System.Text.Encoding.GetEncoding(932), False, 1)
                    Case 2
                        objFile = New StreamReader(LibraryFilePath, System.Text.Encoding.GetEncoding(1252), False, 1)
                    Case Else
                        objFile = New StreamReader(LibraryFilePath)
                End Select

                Using fr As StreamReader = objFile


                    Do
                        ' Unlike the board reader, every line is taken in turn, and NoOfRecords
                        ' counts them for warnings.
                        FileRecord = objFile.ReadLine

                        ' A blank line clears the section, so the lines after it are ignored until
                        ' the next keyword.
                        If FileRecord <> "" Then
                            ArrStrings = GetRecords(FileRecord, 0)
                        Else
                            ArrStrings(0) = ""
                            strRecord = ""
                        End If


                        ' Keywords match case-insensitively; "PROP" switches to property mode and
                        ' resets PropLine, and every other line increments PropLine within the
                        ' current mode.
                        Select Case ArrStrings(0).ToUpper
                            Case ".ELECTRICAL", ".MECHANICAL"
                                strRecord = ArrStrings(0).ToUpper
                                PropLine = 0

                            Case ".END_ELECTRICAL", ".END_MECHANICAL"
                                strRecord = ArrStrings(0).ToUpper
                                PropLine = 0

                            Case "PROP"
                                strRecord = "PROP"
                                PropLine = 0
                            Case Else
                                PropLine = PropLine + 1
                        End Select

                        Select Case strRecord
                            Case ".ELECTRICAL", ".MECHANICAL"
                                Select Case PropLine
                                    ' First line: name, part number, units and height; SwapName
                                    ' swaps the first two fields in the same way as the placement
                                    ' lookup, so both readers use the same order.
                                    Case 1
                                        objComponent = New clsComponent
                                        If clsOptions.Instance.SwapName = False Then
                                            objComponent.Name = ArrStrings(0)
                                            objComponent.PartNumber = ArrStrings(1)
                                        Else
                                            objComponent.Name = ArrStrings(1)
                                            objComponent.PartNumber = ArrStrings(0)
                                        End If

                                        If strRecord = ".ELECTRICAL" Then
                                            objComponent.Type = clsComponent.ComponentType.ElectricalCadComponentType
                                        Else
                                            objComponent.Type = clsComponent.ComponentType.MechicalCadOutlineComponentType
                                        End If

                                        ' The outline extrusion runs from 0 to the component
                                        ' height in millimetres; for example units "THOU" with
                                        ' height "250" give 250 × 0.0254 = 6.35 mm.
                                        objComponentExtrusion = objComponent.Shape.AddExtrusion
                                        objComponentExtrusion.zMin = 0
                                        objComponentExtrusion.Identifier = clsLanguage.langStr(948)

                                        If UBound(ArrStrings) > 1 Then
                                            Select Case ArrStrings(2).ToUpper
                                                Case "THOU"
                                                    ScaleFactor = UnitsThou
                                                Case "INCH", "INCHES"
                                                    ScaleFactor = UnitsInch
                                                Case Else
                                                    ScaleFactor = UnitsMM

                                            End Select
                                        End If

                                        If UBound(ArrStrings) > 2 Then
                                            objComponentExtrusion.zMax = StrToDbl(ArrStrings(3)) * ScaleFactor
                                            objComponent.Height = objComponentExtrusion.zMax
                                        End If
                                    ' The second line starts the outline at its x and y; loop
                                    ' labels are ignored here, so every later point goes into the
                                    ' single extrusion.
                                    Case 2
                                        XInitial = StrToDbl(ArrStrings(1)) * ScaleFactor
                                        YInitial = StrToDbl(ArrStrings(2)) * ScaleFactor
                                        OutlineSweepAngle = 0.0#
                                    ' Each later point adds a segment from the previous point with
                                    ' the board's angle rules: 0 is straight, 360 a full circle
                                    ' whose diameter is twice the distance, and any other value an
                                    ' arc.
                                    Case Is > 2
                                        objLineSegment = objComponentExtrusion.AddLineSegment
                                        objLineSegment.x1 = XInitial
                                        objLineSegment.y1 = YInitial
                                        objLineSegment.x2 = StrToDbl(ArrStrings(1)) * ScaleFactor
                                        objLineSegment.y2 = StrToDbl(ArrStrings(2)) * ScaleFactor
                                        OutlineSweepAngle = StrToDbl(ArrStrings(3))

                                        If OutlineSweepAngle = 0.0# Then
                                            objLineSegment.segType = clsLineSegment.enumsegType.cwCurve
                                        ElseIf OutlineSweepAngle = 360.0# Then
                                            objLineSegment.Diameter = CalcDiameter(objLineSegment.x1, objLineSegment.y1, objLineSegment.x2, objLineSegment.y2)
                                            objLineSegment.segType = clsLineSegment.enumsegType.cwCurveRing
                                            objLineSegment.x2 = 0.0#
                                            objLineSegment.y2 = 0.0#
                                        Else
                                            objLineSegment.segType = clsLineSegment.enumsegType.cwCurveArc
                                        End If

                                        objLineSegment.IncludeAngle = OutlineSweepAngle
                                        XInitial = objLineSegment.x2
                                        YInitial = objLineSegment.y2
                                End Select

                            ' A PROP line needs at least three fields: the keyword, the property
                            ' name and the value.
                            Case "PROP"
                                If UBound(ArrStrings) > 1 Then
                                    Dim objProperty As clsProperty = objComponent.AddProperty
                                    objProperty.Name = ArrStrings(1)
                                    objProperty.Value = ArrStrings(2)
                                End If


                            ' A component without outline segments is not added to the board; the
                            ' warning carries the number of lines read before its end keyword.
                            Case ".END_ELECTRICAL", ".END_MECHANICAL"
                                If objComponent.Shape.Extrusions(0).nLineSegments > 0 Then
                                    objRevisions.objECAD.Boards(0).AddExistingComponent(objComponent)
                                Else
                                    AddError(clsImportError.enumCodes.NoPartStringFound, clsImportError.enumSeverity.Warning, NoOfRecords)
                                End If

                        End Select

                        NoOfRecords = NoOfRecords + 1

                    Loop Until (FileRecord Is Nothing)

                    objFile.Close()

                End Using

            Else
                AddError(clsImportError.enumCodes.IDFLibraryFileNotFound, clsImportError.enumSeverity.Warning, 0)
            End If
        Catch ex As Exception
            ' The exception is shown in a message box and logged as IDFLibraryNotExisting with a
            ' one-based line count.
            MsgBox(ex.ToString)
            If Not LibraryFilePath = "" Then AddError(clsImportError.enumCodes.IDFLibraryNotExisting, clsImportError.enumSeverity.Warning, NoOfRecords + 1)
            GetComponents = False
        Finally
            objLineSegment = Nothing
            objComponentExtrusion = Nothing
            objComponent = Nothing
            GetComponents = True
        End Try

    End Function

    ''' <summary>
    ''' Appends one error record, growing objErrors by one slot with ReDim Preserve, and raises the
    ''' error flag; the line number and text are stored as given. Example: the first call creates a
    ''' one-element array, fills index 0 and leaves ErrorCount at 1.
    ''' </summary>
    Private Sub AddError(ByVal ErrorCodeIn As clsImportError.enumCodes,
                         ByVal ErrorSeverityIn As clsImportError.enumSeverity,
                         ByVal ErrorLineIn As Integer,
                         Optional ByVal ErrorStringIn As String = "")

        Dim myError As New clsImportError
        ReDim Preserve objErrors(ErrorCount)
        objErrors(ErrorCount) = myError
        myError.ErrorCode = ErrorCodeIn
        myError.ErrorLine = ErrorLineIn
        myError.ErrorString = ErrorStringIn
        myError.ErrorSeverity = ErrorSeverityIn

        ErrorCount = ErrorCount + 1

        lErrorEncountered = True

    End Sub

    ''' <summary>
    ''' Returns twice the distance between the two points, used as a circle diameter with the first
    ''' point as centre; (1,1) and (4,5) give 2 × 5 = 10.
    ''' </summary>
    Private Function CalcDiameter(ByVal X1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double

        CalcDiameter = Math.Sqrt((x2 - X1) * (x2 - X1) + (y2 - y1) * (y2 - y1)) * 2

    End Function

    ''' <summary>
    ''' Splits a line into fields on spaces and tabs; a double quote toggles quoted mode, where
    ''' blanks stay inside the field, and the quote characters are dropped. ReturnCode is 0 for a
    ''' normal line, 1 when the first field starts with "#", and 2 when splitting fails.
    ''' </summary>
    Private Function GetRecords(ByVal StringIn As String,
                                ByRef ReturnCode As Byte) As String()


        Dim RecordString() As String = Nothing

        Try

            ReturnCode = 0

            Dim arrIndex As Integer = -1
            Dim FoundStart As Boolean = True
            Dim i As Integer
            Dim ThisChar As String
            Dim Escape As Boolean = False

            ' Example: "R1 0603" in quotes followed by 10 and .5 gives three fields: "R1 0603",
            ' "10" and ".5"; a pair of quotes with nothing between gives one empty field.
            For i = 1 To Len(StringIn)

                ThisChar = Mid(StringIn, i, 1)

                If ThisChar = """" Then
                    If Escape Then
                        Escape = False
                    Else
                        Escape = True

                    End If

                End If

                ' Outside quotes a blank only marks that the next non-blank character starts a new
                ' field, so repeated blanks give no empty fields.
                Select Case ThisChar
                    Case " ", vbTab
                        If Escape Then
                            RecordString(arrIndex) = RecordString(arrIndex) & ThisChar
                        Else
                            FoundStart = True
                        End If
                    Case Else
                        If FoundStart Then
                            arrIndex = arrIndex + 1
                            ReDim Preserve RecordString(arrIndex)
                            RecordString(arrIndex) = ""
                            FoundStart = False
                        End If

                        If Not ThisChar = """" Then
                            RecordString(arrIndex) = RecordString(arrIndex) & ThisChar
                        End If
                End Select
            Next
            ' A line with no fields leaves RecordString as Nothing, so this access throws and the
            ' Catch returns one empty field with code 2; blank lines end up there.
            If RecordString(0).StartsWith("#") Then ReturnCode = 1

        Catch

            ' The fallback result has exactly one empty element, so callers can always read index
            ' 0.
            ReDim Preserve RecordString(0)
            RecordString(0) = ""
            ReturnCode = 2

        Finally
            GetRecords = RecordString

        End Try

    End Function

    ''' <summary>
    ''' Tests oddness by comparing the integer half with the real half: 3 gives 1 against 1.5, so
    ''' True; 4 gives 2 against 2, so False.
    ''' </summary>
    Private Function isOdd(ByVal NoIn As Integer) As Boolean

        If Int(NoIn / 2) <> NoIn / 2 Then
            isOdd = True
        Else
            isOdd = False
        End If

    End Function

    Private Function NegNumber(ByVal a As Double) As Double
        If a = 0 Then
            NegNumber = 0
        Else
            NegNumber = a - (a * 2)
        End If
    End Function

    ''' <summary>
    ''' Converts a field to a number in the current culture: it uppercases the text, drops the unit
    ''' texts "MM" and "THOU", swaps the first foreign separator for the culture's separator and
    ''' converts with CDbl.
    ''' </summary>
    Private Function StrToDbl(ByVal StringIn As String) As Double

        Try
            StringIn = StringIn.ToUpper

            If InStr(StringIn, "MM") > 0 Then StringIn = Replace(StringIn, "MM", "")

            If InStr(StringIn, "THOU") > 0 Then StringIn = Replace(StringIn, "THOU", "")

            ' With a comma culture "1.5" becomes "1,5", read as 1.5; with a dot culture "2,54"
            ' becomes "2.54". Only the first occurrence is replaced.
            If DecDel = "," Then    ' German system
                StrToDbl = CDbl(Replace(StringIn, ".", DecDel, , 1, vbTextCompare))
            Else                      ' US system
                StrToDbl = CDbl(Replace(StringIn, ",", DecDel, , 1, vbTextCompare))
            End If
        Catch
            ' Unreadable text, such as an empty field, yields 0 instead of an error, so a bad
            ' coordinate is imported as 0.
            StrToDbl = 0
        End Try

    End Function

    ''' <summary>
    ''' Returns the part of a path after the last folder separator, or the whole text when there is
    ''' none; empty input gives an empty result.
    ''' </summary>
    Private Function NameOnly(ByVal InputString As String) As String

        NameOnly = ""
        If InputString <> "" Then
            NameOnly = InputString
            ' The folder ends at the last separator: "\" on Windows, "/" also elsewhere (Mono on Linux).
            Dim x As Integer = Math.Max(InStrRev(InputString, "\"), InStrRev(InputString, Path.DirectorySeparatorChar))
            ' Example: "C:\cad\main.emn" gives "main.emn".
            If Not x = 0 Then NameOnly = Microsoft.VisualBasic.Right(InputString, Len(InputString) - x)
        End If

    End Function

    ''' <summary>
    ''' Cuts at the last dot, so "main.emn" becomes "main" and "main" stays unchanged; a dot in a
    ''' folder name counts too, which is why callers pass a bare file name.
    ''' </summary>
    Private Function RemoveSuffix(ByVal StringIn As String) As String
        Try
            Dim x As Integer
            x = InStrRev(StringIn, ".")
            If x > 0 Then
                RemoveSuffix = Microsoft.VisualBasic.Left(StringIn, x - 1)
            Else
                RemoveSuffix = StringIn
            End If
        Catch ex As Exception
            RemoveSuffix = StringIn
        End Try
    End Function

    ''' <summary>
    ''' Read from the current culture on every call; IDFFiletoUDT caches the value in DecDel.
    ''' </summary>
    Private ReadOnly Property DecimalSymbol() As String
        Get
            DecimalSymbol = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        End Get
    End Property

    Private ReadOnly Property ThousandSeparator() As String
        Get
            ThousandSeparator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator
        End Get
    End Property

End Class
