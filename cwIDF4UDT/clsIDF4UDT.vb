Imports cwUDTDEF
Imports cwOPTDEF
Imports cwLanguage

''' <summary>
''' Imports one IDF 4.0 board file (.idf) into a clsECADRevisions model. Unlike IDF 2.0/3.0 the
''' board, its parts and their placements all sit in the one file, as entities:
'''
'''   Entity_Name ( Attribute Value  Attribute Value ... )
'''
''' A value is a word, a "quoted string" or a list in parentheses whose items are separated by
''' commas or blanks; # starts a comment that runs to the end of the line. The first entity is the
''' IDF_Header, whose Units (MM, THOU or INCH) apply to every length of the file; lengths are read
''' into millimetres, angles are degrees. The entities read are Board_Part (Panel_Part),
''' Electrical_Part, Mechanical_Part, Component_Instance, Hole, Keepout, Keepin, Placement_Group,
''' Other_Outline and Note; any other entity is skipped with a warning.
''' A shape is one or more Outline ( ... ) and Cutout ( ... ) attributes, each holding either
''' Vertices ((x, y), (x, y, angle), ...), where the angle is the include angle of the arc that
''' ends at that vertex (0 or left out for a straight line, 360 for a full circle round the vertex
''' before), or Circle (x, y, diameter).
''' Errors and warnings collect in objErrors through AddError, as in the IDF 2.0/3.0 import.
''' </summary>
Public Class clsIDF4UDT

    ''' <summary>
    ''' Grown by one slot per AddError call; Nothing until the first error.
    ''' </summary>
    Dim objErrors() As clsImportError
    Dim ErrorCount As Integer = 0
    Dim lErrorEncountered As Boolean = False

    Const UnitsThou As Double = 0.0254
    Const UnitsMM As Double = 1.0
    Const UnitsInch As Double = 25.4

    ''' <summary>Factor from the file's units to millimetres, set by the header.</summary>
    Dim Scale As Double = UnitsMM

    ''' <summary>
    ''' One element of the file: a word or quoted string (Items is Nothing), or a list in
    ''' parentheses. Line is the line it starts on, for the error list.
    ''' </summary>
    Private Class IDF4Item
        Public Text As String = ""
        Public Items As List(Of IDF4Item) = Nothing
        Public Line As Integer

        Public ReadOnly Property IsList() As Boolean
            Get
                Return Items IsNot Nothing
            End Get
        End Property
    End Class

    ''' <summary>A fault in the file's syntax or in a value, met on a line.</summary>
    Private Class IDF4FormatException
        Inherits Exception
        Public ReadOnly Line As Integer
        Public ReadOnly Text As String

        Public Sub New(ByVal LineIn As Integer, ByVal TextIn As String)
            MyBase.New(TextIn)
            Line = LineIn
            Text = TextIn
        End Sub
    End Class

    ''' <summary>
    ''' The model is returned in every case, with the error flag and list; a file that can't be
    ''' read at all gives an error entry and a model without a board. Parts are read before the
    ''' placements, so a Component_Instance may come before the part it names.
    ''' </summary>
    Public Function IDF4FiletoUDT(ByVal BrdNameIn As String, ByRef ErrorEncountered As Boolean, ByRef ErrorInfo() As clsImportError) As clsECADRevisions

        Dim NewVar As New clsECADRevisions
        Dim Entities As List(Of IDF4Item)
        Dim Parts As New Dictionary(Of String, clsComponent)(StringComparer.OrdinalIgnoreCase)
        Dim i As Integer

        lErrorEncountered = False
        Scale = UnitsMM

        Try
            If Not File.Exists(BrdNameIn) Then
                AddError(clsImportError.enumCodes.FileNotFound, clsImportError.enumSeverity.Error, 0, BrdNameIn)
                Exit Function
            End If

            NewVar.SourceFormat = clsECADRevisions.eSourceFormat.IDF4
            NewVar.FileType = "BOARD_FILE"
            NewVar.ECADFilePath = NameOnly(BrdNameIn)
            NewVar.BoardName = RemoveSuffix(NameOnly(BrdNameIn))

            Try
                Entities = ParseFile(ReadFileText(BrdNameIn))
            Catch ex As IDF4FormatException
                AddError(clsImportError.enumCodes.InvalidBoardFileFormat, clsImportError.enumSeverity.Error, ex.Line, ex.Text)
                Exit Function
            End Try

            ' The top level is a row of name and list pairs, the header first.
            If Entities.Count < 2 OrElse Entities(0).IsList OrElse Not Entities(1).IsList OrElse
               Not Entities(0).Text.Equals("IDF_Header", StringComparison.OrdinalIgnoreCase) Then
                AddError(clsImportError.enumCodes.InvalidBoardFileFormat, clsImportError.enumSeverity.Error, If(Entities.Count > 0, Entities(0).Line, 0))
                Exit Function
            End If
            If Not ReadHeader(NewVar, Entities(1)) Then Exit Function

            ' First pass: everything but the placements; second pass: the placements.
            For Pass As Integer = 1 To 2
                For i = 2 To Entities.Count - 1 Step 2
                    Dim EntityName As IDF4Item = Entities(i)
                    Try
                        If EntityName.IsList OrElse i + 1 >= Entities.Count OrElse Not Entities(i + 1).IsList Then
                            Throw New IDF4FormatException(EntityName.Line, EntityName.Text)
                        End If
                        Dim Attrs As List(Of KeyValuePair(Of String, IDF4Item)) = Attributes(Entities(i + 1))
                        Dim Kind As String = EntityName.Text.ToUpperInvariant
                        If Pass = 2 Then
                            If Kind = "COMPONENT_INSTANCE" Then ReadInstance(NewVar, Attrs, Parts, EntityName.Line)
                            Continue For
                        End If
                        Select Case Kind
                            Case "BOARD_PART", "PANEL_PART"
                                ReadBoard(NewVar, Attrs, Kind = "PANEL_PART")
                            Case "ELECTRICAL_PART", "MECHANICAL_PART"
                                ReadPart(NewVar, Attrs, Kind = "ELECTRICAL_PART", Parts, EntityName.Line)
                            Case "HOLE"
                                ReadHole(NewVar, Attrs)
                            Case "KEEPOUT", "KEEPIN", "PLACEMENT_GROUP", "OTHER_OUTLINE"
                                ReadKeepout(NewVar, Attrs, Kind, EntityName.Line)
                            Case "NOTE"
                                ReadNote(NewVar, Attrs)
                            Case "COMPONENT_INSTANCE"
                            Case Else
                                AddError(clsImportError.enumCodes.Unknown, clsImportError.enumSeverity.Warning, EntityName.Line, EntityName.Text)
                        End Select
                        ' A fault in one entity skips that entity only.
                    Catch ex As IDF4FormatException
                        AddError(clsImportError.enumCodes.InvalidBoardFileFormat, clsImportError.enumSeverity.Error, ex.Line, ex.Text)
                    End Try
                Next
            Next

            If NewVar.objECAD.nBoards > 0 Then LinkHoles(NewVar.objECAD.Boards(0))

            ' A board needs an outline to be built.
            If NewVar.objECAD.nBoards = 0 OrElse NewVar.objECAD.Boards(0).Shape.nExtrusions = 0 OrElse
               NewVar.objECAD.Boards(0).Shape.Extrusions(0).nLineSegments = 0 Then
                AddError(clsImportError.enumCodes.ExtrusionHeightMissing, clsImportError.enumSeverity.Error, 0)
            End If

        Catch ex As Exception
            AddError(clsImportError.enumCodes.InvalidBoardFileFormat, clsImportError.enumSeverity.Error, 0, ex.Message)
        Finally
            ErrorEncountered = lErrorEncountered
            ErrorInfo = objErrors
            IDF4FiletoUDT = NewVar
        End Try

    End Function

    ''' <summary>
    ''' Option 1 reads the file as code page 932 and 2 as code page 1252, as for IDF 2.0/3.0; any
    ''' other value uses UTF-8 with byte order mark detection.
    ''' </summary>
    Private Function ReadFileText(ByVal FileName As String) As String
        Select Case clsOptions.Instance.IDFEncoding
            Case 1
                Return File.ReadAllText(FileName, Encoding.GetEncoding(932))
            Case 2
                Return File.ReadAllText(FileName, Encoding.GetEncoding(1252))
            Case Else
                Return File.ReadAllText(FileName)
        End Select
    End Function

#Region "Syntax"

    ''' <summary>
    ''' Splits the text into words, quoted strings and nested lists. Commas separate like blanks.
    ''' An unclosed list or string, or a ")" with no list open, is a fault.
    ''' </summary>
    Private Function ParseFile(ByVal TextIn As String) As List(Of IDF4Item)

        Dim TopLevel As New List(Of IDF4Item)
        Dim Open As New Stack(Of IDF4Item)
        Dim Current As List(Of IDF4Item) = TopLevel
        Dim Pos As Integer = 0
        Dim Line As Integer = 1
        Dim c As Char

        Do While Pos < TextIn.Length
            c = TextIn(Pos)
            Select Case c
                Case ControlChars.Lf
                    Line += 1
                    Pos += 1
                Case " "c, ControlChars.Tab, ControlChars.Cr, ","c
                    Pos += 1
                Case "#"c
                    Do While Pos < TextIn.Length AndAlso TextIn(Pos) <> ControlChars.Lf
                        Pos += 1
                    Loop
                Case "("c
                    Dim NewList As New IDF4Item With {.Items = New List(Of IDF4Item), .Line = Line}
                    Current.Add(NewList)
                    Open.Push(NewList)
                    Current = NewList.Items
                    Pos += 1
                Case ")"c
                    If Open.Count = 0 Then Throw New IDF4FormatException(Line, ")")
                    Open.Pop()
                    Current = If(Open.Count = 0, TopLevel, Open.Peek.Items)
                    Pos += 1
                Case """"c
                    Dim EndPos As Integer = TextIn.IndexOf(""""c, Pos + 1)
                    If EndPos < 0 Then Throw New IDF4FormatException(Line, TextIn.Substring(Pos))
                    Current.Add(New IDF4Item With {.Text = TextIn.Substring(Pos + 1, EndPos - Pos - 1), .Line = Line})
                    Pos = EndPos + 1
                Case Else
                    Dim Start As Integer = Pos
                    Do While Pos < TextIn.Length AndAlso Not Char.IsWhiteSpace(TextIn(Pos)) AndAlso "(),""".IndexOf(TextIn(Pos)) < 0
                        Pos += 1
                    Loop
                    Current.Add(New IDF4Item With {.Text = TextIn.Substring(Start, Pos - Start), .Line = Line})
            End Select
        Loop

        If Open.Count > 0 Then Throw New IDF4FormatException(Open.Peek.Line, "(")
        Return TopLevel

    End Function

    ''' <summary>
    ''' The attribute name and value pairs of an entity or of a list of attributes, in file order
    ''' (an attribute such as Outline may come more than once).
    ''' </summary>
    Private Function Attributes(ByVal ListIn As IDF4Item) As List(Of KeyValuePair(Of String, IDF4Item))
        Dim Result As New List(Of KeyValuePair(Of String, IDF4Item))
        For k As Integer = 0 To ListIn.Items.Count - 1 Step 2
            If ListIn.Items(k).IsList OrElse k + 1 >= ListIn.Items.Count Then
                Throw New IDF4FormatException(ListIn.Items(k).Line, ListIn.Items(k).Text)
            End If
            Result.Add(New KeyValuePair(Of String, IDF4Item)(ListIn.Items(k).Text, ListIn.Items(k + 1)))
        Next
        Return Result
    End Function

    ''' <summary>The first value of an attribute, or Nothing when the entity has none.</summary>
    Private Function GetValue(ByVal Attrs As List(Of KeyValuePair(Of String, IDF4Item)), ByVal NameIn As String) As IDF4Item
        For Each Attr As KeyValuePair(Of String, IDF4Item) In Attrs
            If Attr.Key.Equals(NameIn, StringComparison.OrdinalIgnoreCase) Then Return Attr.Value
        Next
        Return Nothing
    End Function

    ''' <summary>The text of an attribute, or DefaultIn when it is missing or a list.</summary>
    Private Function GetText(ByVal Attrs As List(Of KeyValuePair(Of String, IDF4Item)), ByVal NameIn As String, Optional ByVal DefaultIn As String = "") As String
        Dim Value As IDF4Item = GetValue(Attrs, NameIn)
        If Value Is Nothing OrElse Value.IsList Then Return DefaultIn
        Return Value.Text
    End Function

    ''' <summary>A number attribute, times ScaleIn; DefaultIn when the attribute is missing.</summary>
    Private Function GetNumber(ByVal Attrs As List(Of KeyValuePair(Of String, IDF4Item)), ByVal NameIn As String, ByVal ScaleIn As Double, Optional ByVal DefaultIn As Double = 0) As Double
        Dim Value As IDF4Item = GetValue(Attrs, NameIn)
        If Value Is Nothing Then Return DefaultIn
        Return ToNumber(Value) * ScaleIn
    End Function

    ''' <summary>Reads a number with a point as decimal mark; anything else is a fault.</summary>
    Private Function ToNumber(ByVal ItemIn As IDF4Item) As Double
        Dim Result As Double
        If ItemIn.IsList OrElse Not Double.TryParse(ItemIn.Text, NumberStyles.Float, CultureInfo.InvariantCulture, Result) Then
            Throw New IDF4FormatException(ItemIn.Line, ItemIn.Text)
        End If
        Return Result
    End Function

    ''' <summary>The numbers of a list such as (x, y, z); it must hold MinCount to MaxCount of them.</summary>
    Private Function GetNumbers(ByVal ItemIn As IDF4Item, ByVal MinCount As Integer, ByVal MaxCount As Integer) As Double()
        If ItemIn Is Nothing OrElse Not ItemIn.IsList OrElse ItemIn.Items.Count < MinCount OrElse ItemIn.Items.Count > MaxCount Then
            Throw New IDF4FormatException(If(ItemIn Is Nothing, 0, ItemIn.Line), If(ItemIn Is Nothing, "", ItemIn.Text))
        End If
        Dim Result(ItemIn.Items.Count - 1) As Double
        For k As Integer = 0 To ItemIn.Items.Count - 1
            Result(k) = ToNumber(ItemIn.Items(k))
        Next
        Return Result
    End Function

#End Region

#Region "Entities"

    ''' <summary>
    ''' Takes the version, units and source application. A version other than 4.x is not this
    ''' format: the import stops with an error.
    ''' </summary>
    Private Function ReadHeader(ByRef NewVar As clsECADRevisions, ByVal HeaderIn As IDF4Item) As Boolean
        Dim Attrs As List(Of KeyValuePair(Of String, IDF4Item)) = Attributes(HeaderIn)
        If Not GetText(Attrs, "Version").StartsWith("4") Then
            AddError(clsImportError.enumCodes.InvalidBoardFileFormat, clsImportError.enumSeverity.Error, HeaderIn.Line, GetText(Attrs, "Version"))
            Return False
        End If

        Select Case GetText(Attrs, "Units", "MM").ToUpperInvariant
            Case "THOU", "MIL", "MILS"
                NewVar.Units = clsECADRevisions.IDFUnits.THOU
                Scale = UnitsThou
            Case "INCH", "INCHES"
                NewVar.Units = clsECADRevisions.IDFUnits.INCH
                Scale = UnitsInch
            Case Else
                NewVar.Units = clsECADRevisions.IDFUnits.MILLIMETER
                Scale = UnitsMM
        End Select

        NewVar.SourceAppName = GetText(Attrs, "Source_App_Type", clsLanguage.langStr(949))
        NewVar.SourceAppVersion = GetText(Attrs, "Source_App_Version")
        NewVar.SourceAppVendor = GetText(Attrs, "Source_App_Vendor")
        NewVar.objECAD.CreationDate = GetText(Attrs, "Creation_Date_Time")
        NewVar.BoardFileVersion = CInt(GetNumber(Attrs, "Board_File_Version", 1, 1))
        Return True
    End Function

    ''' <summary>Boards(0), made when the file has not given it yet.</summary>
    Private Function GetBoard(ByRef NewVar As clsECADRevisions) As clsBoard
        If NewVar.objECAD.nBoards = 0 Then
            Dim objBoard As clsBoard = NewVar.objECAD.AddBoard()
            objBoard.Type = clsComponent.ComponentType.Board
            objBoard.Name = NewVar.BoardName
            objBoard.AddInstance.OnTop = True
        End If
        Return NewVar.objECAD.Boards(0)
    End Function

    ''' <summary>
    ''' The board's outline, cutouts and thickness. The thickness goes to the board and to the first
    ''' layer, which is the board layer.
    ''' </summary>
    Private Sub ReadBoard(ByRef NewVar As clsECADRevisions, ByVal Attrs As List(Of KeyValuePair(Of String, IDF4Item)), ByVal IsPanel As Boolean)

        Dim Thickness As Double = GetNumber(Attrs, "Thickness", Scale)
        Dim objBoard As clsBoard = GetBoard(NewVar)

        objBoard.Name = GetText(Attrs, "Part_Name", NewVar.BoardName)
        objBoard.IsPanel = IsPanel
        If IsPanel Then NewVar.FileType = "PANEL_FILE"
        objBoard.Height = Thickness
        objBoard.Instances(0).Owner = InstanceOwnerOf(GetText(Attrs, "Owner"))

        If NewVar.objECAD.nLayers = 0 Then NewVar.objECAD.AddLayer()
        NewVar.objECAD.Layers(0).type = clsLayer.layerType.letBoard
        NewVar.objECAD.Layers(0).name = clsLanguage.langStr(1501) & " 1"
        NewVar.objECAD.Layers(0).height = Thickness

        Dim nCutouts As Integer = 0
        For Each objExtrusion As clsExtrusion In ReadShape(objBoard.Shape, Attrs)
            If objExtrusion.ExtrudeType = clsExtrusion.enmExtrudeType.cwCutout Then
                nCutouts += 1
                objExtrusion.Name = clsLanguage.langStr(940) & " " & CStr(nCutouts)
            Else
                objExtrusion.Name = If(IsPanel, clsLanguage.langStr(941), clsLanguage.langStr(939))
                objExtrusion.zMinDef = clsExtrusion.enmZdefinition.cwBack
                objExtrusion.zMaxDef = clsExtrusion.enmZdefinition.cwTop
                objExtrusion.zMinLayer = 0
                objExtrusion.zMaxLayer = 0
                objExtrusion.zMax = objBoard.Height
            End If
        Next

    End Sub

    ''' <summary>
    ''' One library part: Part_Name is the geometry (component name), Part_Number the part number.
    ''' Like the IDF 2.0/3.0 library, a part whose outline has no segments is left out with a
    ''' warning.
    ''' </summary>
    Private Sub ReadPart(ByRef NewVar As clsECADRevisions, ByVal Attrs As List(Of KeyValuePair(Of String, IDF4Item)), ByVal Electrical As Boolean,
                         ByVal Parts As Dictionary(Of String, clsComponent), ByVal LineIn As Integer)

        Dim objComponent As New clsComponent
        objComponent.Name = GetText(Attrs, "Part_Name")
        objComponent.PartNumber = GetText(Attrs, "Part_Number")
        If Electrical Then
            objComponent.Type = clsComponent.ComponentType.ElectricalCadComponentType
        Else
            objComponent.Type = clsComponent.ComponentType.MechicalCadOutlineComponentType
        End If
        objComponent.Height = GetNumber(Attrs, "Height", Scale)

        Dim nSegments As Integer = 0
        For Each objExtrusion As clsExtrusion In ReadShape(objComponent.Shape, Attrs)
            objExtrusion.zMin = 0
            objExtrusion.zMax = objComponent.Height
            objExtrusion.Identifier = clsLanguage.langStr(948)
            nSegments += objExtrusion.nLineSegments
        Next

        For Each Attr As KeyValuePair(Of String, IDF4Item) In Attrs
            If Attr.Key.Equals("Property", StringComparison.OrdinalIgnoreCase) Then
                If Not Attr.Value.IsList OrElse Attr.Value.Items.Count <> 2 Then Throw New IDF4FormatException(Attr.Value.Line, Attr.Key)
                Dim objProperty As clsProperty = objComponent.AddProperty
                objProperty.Name = Attr.Value.Items(0).Text
                objProperty.Value = Attr.Value.Items(1).Text
            End If
        Next

        If nSegments = 0 Then
            AddError(clsImportError.enumCodes.NoPartStringFound, clsImportError.enumSeverity.Warning, LineIn, objComponent.Name)
            Exit Sub
        End If
        GetBoard(NewVar).AddExistingComponent(objComponent)
        Parts(GetText(Attrs, "Entity_ID", objComponent.Name)) = objComponent

    End Sub

    ''' <summary>
    ''' One placement of a part: Location (x, y) or (x, y, z offset), rotation in degrees, side and
    ''' status. A placement of a part the file doesn't hold is left out with a warning.
    ''' </summary>
    Private Sub ReadInstance(ByRef NewVar As clsECADRevisions, ByVal Attrs As List(Of KeyValuePair(Of String, IDF4Item)),
                             ByVal Parts As Dictionary(Of String, clsComponent), ByVal LineIn As Integer)

        Dim RefDes As String = GetText(Attrs, "Ref_Des")
        Dim objComponent As clsComponent = Nothing
        If Not Parts.TryGetValue(GetText(Attrs, "Part"), objComponent) Then
            AddError(clsImportError.enumCodes.IDFPartInLibraryMissing, clsImportError.enumSeverity.Warning, LineIn, RefDes)
            Exit Sub
        End If

        Dim Location() As Double = GetNumbers(GetValue(Attrs, "Location"), 2, 3)
        Dim objInstance As clsInstance = objComponent.AddInstance
        objInstance.PartNumber = objComponent.PartNumber
        objInstance.RefDes = If(RefDes = "NOREFDES", "", RefDes)
        objInstance.ID = objComponent.Name & "_" & objComponent.PartNumber & "-" & objComponent.nInstances
        objInstance.Xpos = Location(0) * Scale
        objInstance.Ypos = Location(1) * Scale
        If Location.Length > 2 Then objInstance.Zpos = Location(2) * Scale
        objInstance.Rotation = GetNumber(Attrs, "Rotation", 1)
        objInstance.OnTop = Not GetText(Attrs, "Side", "TOP").Equals("BOTTOM", StringComparison.OrdinalIgnoreCase)
        objInstance.Owner = InstanceOwnerOf(GetText(Attrs, "Owner"))
        Select Case GetText(Attrs, "Status").ToUpperInvariant
            Case "PLACED"
                objInstance.Placement = clsInstance.InstancePlacement.Placed
            Case "FIXED"
                objInstance.Placement = clsInstance.InstancePlacement.Fixed
            Case "UNPLACED"
                objInstance.Placement = clsInstance.InstancePlacement.Unplaced
            Case "FREE"
                objInstance.Placement = clsInstance.InstancePlacement.Free
        End Select

    End Sub

    ''' <summary>
    ''' A drilled hole: Diameter, Location (x, y), Plated TRUE or FALSE, Hole_Type, Owner and the
    ''' Associated_Part (a reference designator, or BOARD).
    ''' </summary>
    Private Sub ReadHole(ByRef NewVar As clsECADRevisions, ByVal Attrs As List(Of KeyValuePair(Of String, IDF4Item)))

        Dim objBoard As clsBoard = GetBoard(NewVar)
        Dim Location() As Double = GetNumbers(GetValue(Attrs, "Location"), 2, 2)
        Dim Plated As Boolean = GetText(Attrs, "Plated", "FALSE").Equals("TRUE", StringComparison.OrdinalIgnoreCase)
        Dim objHole As clsHole = objBoard.AddHole(Plated)

        ' Plated and non-plated holes are numbered separately, as in the IDF 2.0/3.0 import.
        If Plated Then
            objHole.ID = "PTH_" & CStr(objBoard.nPlatedHoles)
        Else
            objHole.ID = "NPTH_" & CStr(objBoard.nNonPlatedHoles)
        End If

        Dim objHoleExtrusion As clsExtrusion = objHole.Shape.AddExtrusion
        objHoleExtrusion.ExtrudeType = clsExtrusion.enmExtrudeType.cwCutout
        Dim objLineSegment As clsLineSegment = objHoleExtrusion.AddLineSegment
        objLineSegment.segType = clsLineSegment.enumsegType.cwCurveRing
        objLineSegment.IncludeAngle = 360
        objLineSegment.Diameter = GetNumber(Attrs, "Diameter", Scale)

        objHole.Xpos = Location(0) * Scale
        objHole.Ypos = Location(1) * Scale
        objHole.AssociatedPart = GetText(Attrs, "Associated_Part")

        Select Case GetText(Attrs, "Hole_Type").ToUpperInvariant
            Case "MOUNTING"
                objHole.HoleType = clsHole.enmHoleType.Mounting
            Case "PIN"
                objHole.HoleType = clsHole.enmHoleType.ElectricalPin
            Case "VIA"
                objHole.HoleType = clsHole.enmHoleType.Via
            Case "TOOL"
                objHole.HoleType = clsHole.enmHoleType.Tooling
            Case Else
                objHole.HoleType = clsHole.enmHoleType.Undefined
        End Select
        Select Case GetText(Attrs, "Owner").ToUpperInvariant
            Case "MCAD"
                objHole.HoleOwner = clsHole.enmHoleOwner.MCAD
            Case "ECAD"
                objHole.HoleOwner = clsHole.enmHoleOwner.ECAD
            Case Else
                objHole.HoleOwner = clsHole.enmHoleOwner.Unknown
        End Select

    End Sub

    ''' <summary>
    ''' Keep-outs and keep-ins (by their Purpose), placement groups and other outlines. Layers is
    ''' TOP, BOTTOM, BOTH, INNER or ALL; Height is the height above (on BOTTOM, below) the board
    ''' face the area stands on. Every Outline of the entity becomes one extrusion with that setup.
    ''' </summary>
    Private Sub ReadKeepout(ByRef NewVar As clsECADRevisions, ByVal Attrs As List(Of KeyValuePair(Of String, IDF4Item)), ByVal Kind As String, ByVal LineIn As Integer)

        Dim objBoard As clsBoard = GetBoard(NewVar)
        Dim KeepoutType As clsComponent.ComponentType
        Dim Purpose As String = GetText(Attrs, "Purpose").ToUpperInvariant

        Select Case Kind
            Case "KEEPOUT"
                Select Case Purpose
                    Case "PLACEMENT" : KeepoutType = clsComponent.ComponentType.CompKeepOut
                    Case "ROUTE" : KeepoutType = clsComponent.ComponentType.RouteKeepOut
                    Case "VIA" : KeepoutType = clsComponent.ComponentType.ViaKeepOut
                    Case "TRACE" : KeepoutType = clsComponent.ComponentType.TraceKeepOut
                    Case "TESTPOINT" : KeepoutType = clsComponent.ComponentType.TestPointKeepOut
                    Case "SILKSCREEN" : KeepoutType = clsComponent.ComponentType.SilkKeepOut
                    Case "HOLE" : KeepoutType = clsComponent.ComponentType.HoleKeepOut
                    Case "SOLDERMASK" : KeepoutType = clsComponent.ComponentType.iTypeSoldermaskKeepOut
                    Case Else : Throw New IDF4FormatException(LineIn, Purpose)
                End Select
            Case "KEEPIN"
                Select Case Purpose
                    Case "PLACEMENT" : KeepoutType = clsComponent.ComponentType.CompKeepIn
                    Case "ROUTE" : KeepoutType = clsComponent.ComponentType.RouteKeepIn
                    Case Else : Throw New IDF4FormatException(LineIn, Purpose)
                End Select
            Case "PLACEMENT_GROUP"
                KeepoutType = clsComponent.ComponentType.PlacementGroupArea
            Case Else
                KeepoutType = clsComponent.ComponentType.OtherOutline
        End Select

        Dim objKeepout As clsKeepout = objBoard.AddKeepout(KeepoutType)
        Dim objKeepoutInst As clsInstance = objKeepout.AddInstance
        Dim Count As Integer
        Dim NameID As Integer
        Dim ExtrusionID As Integer
        Select Case KeepoutType
            Case clsComponent.ComponentType.RouteKeepIn
                Count = objBoard.nRouteKeepIns : NameID = 509 : ExtrusionID = 942
            Case clsComponent.ComponentType.CompKeepIn
                Count = objBoard.nCompKeepIns : NameID = 510 : ExtrusionID = 946
            Case clsComponent.ComponentType.RouteKeepOut
                Count = objBoard.nRouteKeepOuts : NameID = 511 : ExtrusionID = 944
            Case clsComponent.ComponentType.CompKeepOut
                Count = objBoard.nCompKeepOuts : NameID = 512 : ExtrusionID = 943
            Case clsComponent.ComponentType.ViaKeepOut
                Count = objBoard.nViaKeepOuts : NameID = 513 : ExtrusionID = 945
            Case clsComponent.ComponentType.PlacementGroupArea
                Count = objBoard.nCompGroups : NameID = 1141 : ExtrusionID = 1143
            Case clsComponent.ComponentType.OtherOutline
                Count = objBoard.nOtherOutlines : NameID = 518 : ExtrusionID = 947
            Case Else
                Count = objBoard.EntitiesOfType(KeepoutType).Length : NameID = 0 : ExtrusionID = 0
        End Select

        ' Kinds with no string of their own are named after their CAD feature.
        objKeepout.Name = GetText(Attrs, "Name", If(NameID = 0, clsOptions.Instance.GetCADFeatureName(KeepoutType), clsLanguage.langStr(NameID)) & " " & CStr(Count))
        objKeepout.Height = GetNumber(Attrs, "Height", Scale)
        Select Case GetText(Attrs, "Owner").ToUpperInvariant
            Case "MCAD"
                objKeepout.Owner = clsKeepout.KeepoutOwner.MCAD
            Case "ECAD"
                objKeepout.Owner = clsKeepout.KeepoutOwner.ECAD
            Case Else
                objKeepout.Owner = clsKeepout.KeepoutOwner.NoOwner
        End Select
        objKeepoutInst.Owner = InstanceOwnerOf(GetText(Attrs, "Owner"))

        Select Case GetText(Attrs, "Layers", "ALL").ToUpperInvariant
            Case "TOP"
                objKeepout.RoutingLayerType = clsKeepout.RoutingLayers.oneSideTopLayer
            Case "BOTTOM"
                objKeepout.RoutingLayerType = clsKeepout.RoutingLayers.oneSideBackLayer
            Case "BOTH"
                objKeepout.RoutingLayerType = clsKeepout.RoutingLayers.doubleSidedRoutingRestriction
            Case "INNER"
                objKeepout.RoutingLayerType = clsKeepout.RoutingLayers.innerSidedRoutingRestrictionOnly
            Case Else
                objKeepout.RoutingLayerType = clsKeepout.RoutingLayers.allLayersRoutingRestriction
        End Select
        objKeepoutInst.OnTop = objKeepout.RoutingLayerType <> clsKeepout.RoutingLayers.Bottom
        objKeepout.OnTop = objKeepoutInst.OnTop
        objKeepoutInst.ID = clsOptions.Instance.GetCADFeatureName(objKeepout.Type) & " " & CStr(Count) & "-" & objKeepout.RoutingLayersAsString()

        For Each objExtrusion As clsExtrusion In ReadShape(objKeepout.Shape, Attrs)
            objExtrusion.ExtrudeType = clsExtrusion.enmExtrudeType.cwBaseExtrusion
            objExtrusion.Name = If(ExtrusionID = 0, objKeepout.Name, clsLanguage.langStr(ExtrusionID))
            ' TOP and BOTTOM tie the area to that board face, as in the IDF 2.0/3.0 import.
            Select Case objKeepout.RoutingLayerType
                Case clsKeepout.RoutingLayers.Top
                    objExtrusion.zMinDef = clsExtrusion.enmZdefinition.cwTop
                    objExtrusion.zMaxDef = clsExtrusion.enmZdefinition.cwTop
                    objExtrusion.zMaxOffset = objKeepout.Height
                Case clsKeepout.RoutingLayers.Bottom
                    objExtrusion.zMinDef = clsExtrusion.enmZdefinition.cwBack
                    objExtrusion.zMaxDef = clsExtrusion.enmZdefinition.cwBack
                    objExtrusion.zMaxOffset = -objKeepout.Height
            End Select
        Next

    End Sub

    ''' <summary>A board note: Location (x, y), Text_Height, Text_Length and Text.</summary>
    Private Sub ReadNote(ByRef NewVar As clsECADRevisions, ByVal Attrs As List(Of KeyValuePair(Of String, IDF4Item)))
        Dim Location() As Double = GetNumbers(GetValue(Attrs, "Location"), 2, 2)
        Dim oNote As clsNote = GetBoard(NewVar).AddNote
        oNote.Xpos = Location(0) * Scale
        oNote.Ypos = Location(1) * Scale
        oNote.Height = GetNumber(Attrs, "Text_Height", Scale)
        oNote.Length = GetNumber(Attrs, "Text_Length", Scale)
        oNote.Rotation = GetNumber(Attrs, "Rotation", 1)
        oNote.Text = GetText(Attrs, "Text")
    End Sub

    ''' <summary>
    ''' Adds one extrusion to the shape for each Outline (base extrusion) and Cutout (cutout) of the
    ''' entity, and returns them. Each point of a Vertices list after the first closes one segment
    ''' from the point before, as the IDF 2.0/3.0 loops do.
    ''' </summary>
    Private Function ReadShape(ByVal ShapeIn As clsBaseGeometry, ByVal Attrs As List(Of KeyValuePair(Of String, IDF4Item))) As List(Of clsExtrusion)

        Dim Result As New List(Of clsExtrusion)

        For Each Attr As KeyValuePair(Of String, IDF4Item) In Attrs
            Dim IsCutout As Boolean = Attr.Key.Equals("Cutout", StringComparison.OrdinalIgnoreCase)
            If Not IsCutout AndAlso Not Attr.Key.Equals("Outline", StringComparison.OrdinalIgnoreCase) Then Continue For
            If Not Attr.Value.IsList Then Throw New IDF4FormatException(Attr.Value.Line, Attr.Key)

            Dim objExtrusion As clsExtrusion = ShapeIn.AddExtrusion
            objExtrusion.ExtrudeType = If(IsCutout, clsExtrusion.enmExtrudeType.cwCutout, clsExtrusion.enmExtrudeType.cwBaseExtrusion)
            Result.Add(objExtrusion)

            For Each Geometry As KeyValuePair(Of String, IDF4Item) In Attributes(Attr.Value)
                Select Case Geometry.Key.ToUpperInvariant
                    Case "CIRCLE"
                        Dim Circle() As Double = GetNumbers(Geometry.Value, 3, 3)
                        Dim objRing As clsLineSegment = objExtrusion.AddLineSegment
                        objRing.segType = clsLineSegment.enumsegType.cwCurveRing
                        objRing.x1 = Circle(0) * Scale
                        objRing.y1 = Circle(1) * Scale
                        objRing.Diameter = Circle(2) * Scale
                        objRing.IncludeAngle = 360
                    Case "VERTICES"
                        If Not Geometry.Value.IsList Then Throw New IDF4FormatException(Geometry.Value.Line, Geometry.Key)
                        Dim XInitial, YInitial As Double
                        For k As Integer = 0 To Geometry.Value.Items.Count - 1
                            Dim Vertex() As Double = GetNumbers(Geometry.Value.Items(k), 2, 3)
                            Dim x As Double = Vertex(0) * Scale
                            Dim y As Double = Vertex(1) * Scale
                            If k > 0 Then
                                Dim objLineSegment As clsLineSegment = objExtrusion.AddLineSegment
                                objLineSegment.x1 = XInitial
                                objLineSegment.y1 = YInitial
                                objLineSegment.x2 = x
                                objLineSegment.y2 = y
                                objLineSegment.IncludeAngle = If(Vertex.Length > 2, Vertex(2), 0)
                                If objLineSegment.IncludeAngle = 0 Then
                                    objLineSegment.segType = clsLineSegment.enumsegType.cwCurve
                                ElseIf objLineSegment.IncludeAngle = 360 Then
                                    ' The point before is the centre and this one lies on the circle.
                                    objLineSegment.Diameter = Math.Sqrt((x - XInitial) ^ 2 + (y - YInitial) ^ 2) * 2
                                    objLineSegment.segType = clsLineSegment.enumsegType.cwCurveRing
                                    objLineSegment.x2 = 0
                                    objLineSegment.y2 = 0
                                Else
                                    objLineSegment.segType = clsLineSegment.enumsegType.cwCurveArc
                                End If
                            End If
                            XInitial = x
                            YInitial = y
                        Next
                    Case Else
                        Throw New IDF4FormatException(Geometry.Value.Line, Geometry.Key)
                End Select
            Next
        Next

        Return Result

    End Function

    Private Function InstanceOwnerOf(ByVal OwnerIn As String) As clsInstance.InstanceOwner
        Select Case OwnerIn.ToUpperInvariant
            Case "MCAD"
                Return clsInstance.InstanceOwner.MCAD
            Case "ECAD"
                Return clsInstance.InstanceOwner.ECAD
            Case Else
                Return clsInstance.InstanceOwner.Unowned
        End Select
    End Function

    ''' <summary>
    ''' Links each hole to the first instance with its associated reference designator, as the
    ''' IDF 2.0/3.0 import does; NOREFDES, BOARD and unknown designators stay plain text.
    ''' </summary>
    Private Sub LinkHoles(ByVal objBoard As clsBoard)
        For Each Holes As clsHole() In New clsHole()() {objBoard.PlatedHoles, objBoard.NonPlatedHoles}
            For i As Integer = 0 To Holes.Length - 1
                Dim AssociatedPart As String = Holes(i).AssociatedPart
                If AssociatedPart = "" OrElse AssociatedPart = "NOREFDES" OrElse AssociatedPart = "BOARD" Then Continue For
                Dim NewInstance As clsInstance = objBoard.GetInstanceByRefDes(AssociatedPart)
                If NewInstance IsNot Nothing Then
                    Holes(i).AssociatedInstance = NewInstance
                    Holes(i).AssociatedPart = NewInstance.RefDes
                    NewInstance.AddAssociatedHole(i)
                End If
            Next
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Appends one entry, using ErrorLine 0 where no line applies.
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
    ''' The text after the last backslash or slash; e.g. dir\main.idf gives main.idf.
    ''' </summary>
    Private Function NameOnly(ByVal InputString As String) As String
        Return InputString.Substring(InputString.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
    End Function

    ''' <summary>
    ''' Cuts at the last dot, so main.idf gives main; a name with no dot comes back unchanged.
    ''' </summary>
    Private Function RemoveSuffix(ByVal StringIn As String) As String
        Dim x As Integer = InStrRev(StringIn, ".")
        If x > 0 Then Return Microsoft.VisualBasic.Left(StringIn, x - 1)
        Return StringIn
    End Function

End Class
