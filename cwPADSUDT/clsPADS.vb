Imports cwUDTDEF
Imports cwOPTDEF
Imports cwLanguage

''' <summary>
''' One PADS ASCII design file (.asc) as the board model sees it, read from a file
''' (PADSFiletoUDT) or made from the model (FromUDT) and written (ToFile). Lengths are held in
''' millimetres and converted to the file's units (MILS, METRIC, INCHES or BASIC, from the first
''' line) when read or written.
''' The file is a row of sections, each started by a keyword such as *PCB*; lines starting with
''' *REMARK* are comments. The sections read are:
''' - *PCB*: general parameters; MAXIMUMLAYER (the bottom layer's number) and BOARD_THICKNESS.
''' - *TEXT*: free text, which becomes board notes.
''' - *LINES*: line items. Those of type BOARD give the board outline (the first closed piece) and
'''   its cutouts (BRDCLS and BRDCIR pieces, and further closed pieces); those of type KEEPOUT
'''   give keep-outs (KPTCLS and KPTCIR pieces, with their restriction letters P placement,
'''   R routing, V via, T test point, C copper, and H with the component height).
''' - *PARTDECAL*: footprints; their closed pieces are the component outline (the box round all
'''   pieces when none is closed) and their pad stacks give the drill of a mounting hole.
''' - *PARTTYPE*: part types: their decal and attributes (Geometry.Height is the height).
''' - *PART*: placed parts. A part whose reference designator starts with the mounting-hole prefix
'''   option and whose decal is drilled is a hole; every other part is a placement of the
'''   component made of its decal and part type.
''' Other sections (routes, vias, pours, misc...) are skipped; their items are not read.
''' Corners of pieces are "x y", or "x y begin delta x1 y1 x2 y2" where the piece runs as an arc
''' from this corner to the next, begin and delta angles in tenths of degrees (delta positive
''' counter-clockwise) and x1 y1 x2 y2 the box round the arc's circle. A circle piece has two
''' corners, the ends of a diameter.
''' </summary>
Public Class clsPADS

    Dim objErrors() As clsImportError
    Dim ErrorCount As Integer = 0
    Dim lErrorEncountered As Boolean = False

    ''' <summary>File units: the first line's unit word, mm per unit and the decimals written.</summary>
    Private UnitName As String = "MILS"
    Private UnitFactor As Double = 0.0254
    Private Decimals As Integer = 4
    Private AppName As String = ""
    Private AppVersion As String = ""
    Private Thickness As Double = 0
    Private MaxLayer As Integer = 2

    Private ReadOnly Lines As New List(Of PADSLineItem)
    Private ReadOnly Texts As New List(Of PADSText)
    Private ReadOnly Decals As New Dictionary(Of String, PADSDecal)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly PartTypes As New Dictionary(Of String, PADSPartType)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly Parts As New List(Of PADSPart)

    ''' <summary>Board thickness for a file that gives none: the usual 1.6 mm.</summary>
    Const DefaultThickness As Double = 1.6

#Region "File items"

    ''' <summary>One corner of a piece; with IsArc the piece runs as an arc to the next corner.</summary>
    Private Class PADSCorner
        Public X As Double
        Public Y As Double
        Public IsArc As Boolean
        ''' <summary>Sweep of the arc in degrees, positive counter-clockwise.</summary>
        Public Sweep As Double
    End Class

    ''' <summary>One piece of a line item or decal: a polyline or a circle.</summary>
    Private Class PADSPiece
        Public PieceType As String = "CLOSED"
        Public Width As Double
        Public Level As Integer
        Public Restrictions As String = ""
        Public KeepoutHeight As Double
        Public Corners As New List(Of PADSCorner)

        Public ReadOnly Property IsCircle() As Boolean
            Get
                Return PieceType.EndsWith("CIR")
            End Get
        End Property
    End Class

    Private Class PADSLineItem
        Public Name As String = ""
        Public ItemType As String = ""
        Public Pieces As New List(Of PADSPiece)
    End Class

    Private Class PADSText
        Public X, Y, Rotation, Height As Double
        Public Text As String = ""
    End Class

    Private Class PADSDecal
        Public Name As String = ""
        Public Pieces As New List(Of PADSPiece)
        Public Terminals As New List(Of PADSCorner)
        ''' <summary>Largest drill of the decal's pad stacks (0 when none is drilled).</summary>
        Public Drill As Double
        Public Plated As Boolean = True
    End Class

    Private Class PADSPartType
        Public Name As String = ""
        Public Decal As String = ""
        Public Attributes As New List(Of KeyValuePair(Of String, String))
    End Class

    Private Class PADSPart
        Public RefDes As String = ""
        Public PartType As String = ""
        ''' <summary>The decal the part names after "@"; empty when it uses its part type's.</summary>
        Public Decal As String = ""
        Public X, Y, Rotation As Double
        Public Glued As Boolean
        Public Mirrored As Boolean
    End Class

    ''' <summary>A fault in the file met on a line (counted from 1).</summary>
    Private Class PADSFormatException
        Inherits Exception
        Public ReadOnly Line As Integer
        Public Sub New(ByVal LineIn As Integer, ByVal TextIn As String)
            MyBase.New(TextIn)
            Line = LineIn
        End Sub
    End Class

#End Region

#Region "Public"

    ''' <summary>
    ''' Reads a PADS ASCII file into a new model, returned in every case with the error flag and
    ''' list; a file that can't be read gives an error entry and a model without a board. With
    ''' DecalAsName the decal is the component name and the part type its part number, otherwise
    ''' the other way round.
    ''' </summary>
    Public Shared Function PADSFiletoUDT(ByVal FileName As String, ByRef ErrorEncountered As Boolean, ByRef ErrorInfo() As clsImportError, ByVal DecalAsName As Boolean) As clsECADRevisions
        Dim objPADS As New clsPADS
        Dim NewVar As New clsECADRevisions
        Try
            If Not File.Exists(FileName) Then
                objPADS.AddError(clsImportError.enumCodes.FileNotFound, clsImportError.enumSeverity.Error, 0, FileName)
            ElseIf objPADS.Load(FileName) Then
                objPADS.ToUDT(NewVar, FileName, DecalAsName)
            End If
        Catch ex As Exception
            objPADS.AddError(clsImportError.enumCodes.InvalidBoardFileFormat, clsImportError.enumSeverity.Error, 0, ex.Message)
        End Try
        ErrorEncountered = objPADS.lErrorEncountered
        ErrorInfo = objPADS.objErrors
        Return NewVar
    End Function

    ''' <summary>
    ''' Makes the file contents from Boards(0) of the model. ExportUnits is the value of the PADS
    ''' export units option, whose list reads: same as the source, millimetres, mils, tenths of a
    ''' mil. With SwapName the component name is written as the part type and the part number as
    ''' the decal. Problems go to the save errors list (GetErrorInfo).
    ''' </summary>
    Public Shared Function FromUDT(ByVal objRevisions As clsECADRevisions, ByVal ExportUnits As Integer, ByVal SwapName As Boolean) As clsPADS
        Dim objPADS As New clsPADS
        Select Case ExportUnits
            Case 1
                objPADS.SetUnits("METRIC")
            Case 2
                objPADS.SetUnits("MILS")
            Case 3
                objPADS.SetUnits("MILS")
                objPADS.Decimals = 1
            Case Else
                Select Case objRevisions.Units
                    Case clsECADRevisions.IDFUnits.MM
                        objPADS.SetUnits("METRIC")
                    Case clsECADRevisions.IDFUnits.Inch
                        objPADS.SetUnits("INCHES")
                    Case Else
                        objPADS.SetUnits("MILS")
                End Select
        End Select
        objPADS.FillFromModel(objRevisions, SwapName)
        Return objPADS
    End Function

    ''' <summary>
    ''' Writes the file, overwriting it. Returns False, with a fatal entry in the save errors list,
    ''' when it can't be written.
    ''' </summary>
    Public Function ToFile(ByVal FileName As String) As Boolean
        Try
            Using objWriter As New StreamWriter(FileName, False, FileEncoding())
                WriteFile(objWriter)
            End Using
            Return True
        Catch ex As Exception
            AddError(clsImportError.enumCodes.Unknown, clsImportError.enumSeverity.FATAL, 0, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>The problems met so far; Nothing when there were none.</summary>
    Public Function GetErrorInfo() As clsImportError()
        Return objErrors
    End Function

#End Region

#Region "Reading"

    ''' <summary>
    ''' Option 1 is code page 932 and 2 code page 1252, as for IDF files; any other value is UTF-8
    ''' (read with byte order mark detection).
    ''' </summary>
    Private Shared Function FileEncoding() As Encoding
        Select Case clsOptions.Instance.PADSEncoding
            Case 1
                Return Encoding.GetEncoding(932)
            Case 2
                Return Encoding.GetEncoding(1252)
            Case Else
                Return New UTF8Encoding(False)
        End Select
    End Function

    Private Sub SetUnits(ByVal UnitsIn As String)
        UnitName = UnitsIn
        Select Case UnitsIn
            Case "METRIC"
                UnitFactor = 1
            Case "INCHES"
                UnitFactor = 25.4
            Case "BASIC"
                UnitFactor = 25.4 / 38100
            Case Else
                UnitName = "MILS"
                UnitFactor = 0.0254
        End Select
        Decimals = clsOptions.Instance.LinearPrecision
    End Sub

    ''' <summary>
    ''' Reads the sections into the file items. Returns False, with an error entry, when the
    ''' first line is not a PADS header or an item is not as the format says.
    ''' </summary>
    Private Function Load(ByVal FileName As String) As Boolean

        Dim FileLines() As String = File.ReadAllLines(FileName, FileEncoding())
        Dim i As Integer = 0

        If FileLines.Length = 0 OrElse Not FileLines(0).StartsWith("!PADS-") Then
            AddError(clsImportError.enumCodes.InvalidBoardFileFormat, clsImportError.enumSeverity.Error, 1, If(FileLines.Length = 0, "", FileLines(0)))
            Return False
        End If

        ' !PADS-POWERPCB-V2007.0-MILS! ...: product, version and units between the dashes.
        Dim Header() As String = FileLines(0).Split("!"c)(1).Split("-"c)
        SetUnits("MILS")
        For Each Word As String In Header
            If Word = "METRIC" OrElse Word = "INCHES" OrElse Word = "BASIC" Then SetUnits(Word)
        Next
        If Header.Length > 1 Then AppName = "PADS " & Header(1)
        If Header.Length > 3 Then AppVersion = Header(2)

        Try
            Dim Section As String = ""
            i = 1
            Do While i < FileLines.Length
                Dim Fields() As String = SplitFields(FileLines(i))
                If Fields.Length = 0 OrElse Fields(0) = "*REMARK*" Then
                    i += 1
                    Continue Do
                End If
                If Fields(0).Length > 1 AndAlso Fields(0).StartsWith("*") AndAlso Fields(0).EndsWith("*") Then
                    Section = Fields(0).ToUpperInvariant
                    i += 1
                    If Section = "*END*" Then Exit Do
                    Continue Do
                End If
                Select Case Section
                    Case "*PCB*"
                        ReadParameter(Fields)
                        i += 1
                    Case "*TEXT*"
                        i = ReadText(FileLines, i)
                    Case "*LINES*"
                        i = ReadLineItem(FileLines, i)
                    Case "*PARTDECAL*"
                        i = ReadDecal(FileLines, i)
                    Case "*PARTTYPE*"
                        i = ReadPartType(FileLines, i)
                    Case "*PART*"
                        ReadPart(Fields, i)
                        i += 1
                    Case Else
                        i += 1
                End Select
            Loop
        Catch ex As PADSFormatException
            AddError(clsImportError.enumCodes.InvalidBoardFileFormat, clsImportError.enumSeverity.Error, ex.Line, ex.Message)
            Return False
        Catch ex As IndexOutOfRangeException
            ' An item that ends before its counts say.
            AddError(clsImportError.enumCodes.InvalidBoardFileFormat, clsImportError.enumSeverity.Error, i + 1, If(i < FileLines.Length, FileLines(i), ""))
            Return False
        End Try
        Return True

    End Function

    Private Shared Function SplitFields(ByVal LineIn As String) As String()
        Return LineIn.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ''' <summary>A number of the file; LineIndex (from 0) is for the error entry.</summary>
    Private Shared Function ToNumber(ByVal TextIn As String, ByVal LineIndex As Integer) As Double
        Dim Result As Double
        If Not Double.TryParse(TextIn, NumberStyles.Float, CultureInfo.InvariantCulture, Result) Then
            Throw New PADSFormatException(LineIndex + 1, TextIn)
        End If
        Return Result
    End Function

    Private Shared Function IsNumber(ByVal TextIn As String) As Boolean
        Dim Result As Double
        Return Double.TryParse(TextIn, NumberStyles.Float, CultureInfo.InvariantCulture, Result)
    End Function

    Private Sub ReadParameter(ByVal Fields() As String)
        If Fields.Length < 2 Then Exit Sub
        Select Case Fields(0).ToUpperInvariant
            Case "MAXIMUMLAYER"
                If IsNumber(Fields(1)) Then MaxLayer = CInt(Fields(1))
            Case "BOARD_THICKNESS"
                If IsNumber(Fields(1)) Then Thickness = ToNumber(Fields(1), 0) * UnitFactor
        End Select
    End Sub

    ''' <summary>
    ''' A text item: "x y rotation level height width mirrored hjust vjust", then from PADS 2005 on
    ''' a font line, then the text. Returns the index of the line after it.
    ''' </summary>
    Private Function ReadText(ByVal FileLines() As String, ByVal i As Integer) As Integer
        Dim Fields() As String = SplitFields(FileLines(i))
        If Fields.Length < 5 Then Throw New PADSFormatException(i + 1, FileLines(i))
        Dim objText As New PADSText
        objText.X = ToNumber(Fields(0), i) * UnitFactor
        objText.Y = ToNumber(Fields(1), i) * UnitFactor
        objText.Rotation = ToNumber(Fields(2), i)
        objText.Height = ToNumber(Fields(4), i) * UnitFactor
        i = SkipFontLine(FileLines, i + 1)
        objText.Text = FileLines(i)
        Texts.Add(objText)
        Return i + 1
    End Function

    Private Shared ReadOnly FontStyles() As String = {"REGULAR", "BOLD", "ITALIC", "UNDERLINE"}

    ''' <summary>Steps over the font line of a text or label when there is one.</summary>
    Private Shared Function SkipFontLine(ByVal FileLines() As String, ByVal i As Integer) As Integer
        Dim Fields() As String = SplitFields(FileLines(i))
        If Fields.Length > 1 AndAlso FontStyles.Contains(Fields(0).ToUpperInvariant) AndAlso FileLines(i).Contains("<") AndAlso i + 1 < FileLines.Length Then Return i + 1
        Return i
    End Function

    ''' <summary>
    ''' A line item: "name type x y pieces [texts [signal]]", its pieces, and its texts (header,
    ''' font and text lines). Corners are given from the item's x y.
    ''' </summary>
    Private Function ReadLineItem(ByVal FileLines() As String, ByVal i As Integer) As Integer
        Dim Fields() As String = SplitFields(FileLines(i))
        If Fields.Length < 5 Then Throw New PADSFormatException(i + 1, FileLines(i))
        Dim objItem As New PADSLineItem
        objItem.Name = Fields(0)
        objItem.ItemType = Fields(1).ToUpperInvariant
        Dim X As Double = ToNumber(Fields(2), i) * UnitFactor
        Dim Y As Double = ToNumber(Fields(3), i) * UnitFactor
        Dim nPieces As Integer = CInt(ToNumber(Fields(4), i))
        Dim nTexts As Integer = If(Fields.Length > 5 AndAlso IsNumber(Fields(5)), CInt(Fields(5)), 0)
        i += 1
        For p As Integer = 1 To nPieces
            i = ReadPiece(FileLines, i, X, Y, objItem.Pieces)
        Next
        For t As Integer = 1 To nTexts
            i = SkipFontLine(FileLines, i + 1) + 1
        Next
        Lines.Add(objItem)
        Return i
    End Function

    ''' <summary>
    ''' A piece: "type corners width [style] level [restrictions]" and its corner lines. The level
    ''' is the last number of the line before the restriction letters; a keep-out's H letter is
    ''' followed by the component height.
    ''' </summary>
    Private Function ReadPiece(ByVal FileLines() As String, ByVal i As Integer, ByVal X As Double, ByVal Y As Double, ByVal PiecesOut As List(Of PADSPiece)) As Integer
        Dim Fields() As String = SplitFields(FileLines(i))
        If Fields.Length < 4 Then Throw New PADSFormatException(i + 1, FileLines(i))
        Dim objPiece As New PADSPiece
        objPiece.PieceType = Fields(0).ToUpperInvariant
        Dim nCorners As Integer = CInt(ToNumber(Fields(1), i))
        objPiece.Width = ToNumber(Fields(2), i) * UnitFactor
        Dim k As Integer = 3
        Do While k + 1 < Fields.Length AndAlso IsNumber(Fields(k + 1))
            k += 1
        Loop
        objPiece.Level = CInt(ToNumber(Fields(k), i))
        For k = k + 1 To Fields.Length - 1
            If IsNumber(Fields(k)) Then
                objPiece.KeepoutHeight = ToNumber(Fields(k), i) * UnitFactor
            Else
                objPiece.Restrictions &= Fields(k).ToUpperInvariant
            End If
        Next
        i += 1
        For c As Integer = 1 To nCorners
            Dim CornerFields() As String = SplitFields(FileLines(i))
            If CornerFields.Length < 2 Then Throw New PADSFormatException(i + 1, FileLines(i))
            Dim objCorner As New PADSCorner
            objCorner.X = X + ToNumber(CornerFields(0), i) * UnitFactor
            objCorner.Y = Y + ToNumber(CornerFields(1), i) * UnitFactor
            If CornerFields.Length >= 4 Then
                objCorner.IsArc = True
                objCorner.Sweep = ToNumber(CornerFields(3), i) / 10
            End If
            objPiece.Corners.Add(objCorner)
            i += 1
        Next
        PiecesOut.Add(objPiece)
        Return i
    End Function

    ''' <summary>
    ''' A decal: "name units x y pieces terminals stacks texts labels", its pieces, texts and
    ''' labels (header, font and text lines), terminals ("T x y nx ny pin") and pad stacks
    ''' ("PAD pin lines [P|N [drill]]" and a line per layer, "level size shape [drill]").
    ''' </summary>
    Private Function ReadDecal(ByVal FileLines() As String, ByVal i As Integer) As Integer
        Dim Fields() As String = SplitFields(FileLines(i))
        If Fields.Length < 9 Then Throw New PADSFormatException(i + 1, FileLines(i))
        Dim objDecal As New PADSDecal
        objDecal.Name = Fields(0)
        Dim nPieces As Integer = CInt(ToNumber(Fields(4), i))
        Dim nTerminals As Integer = CInt(ToNumber(Fields(5), i))
        Dim nStacks As Integer = CInt(ToNumber(Fields(6), i))
        Dim nTexts As Integer = CInt(ToNumber(Fields(7), i)) + CInt(ToNumber(Fields(8), i))
        i += 1
        For p As Integer = 1 To nPieces
            i = ReadPiece(FileLines, i, 0, 0, objDecal.Pieces)
        Next
        For t As Integer = 1 To nTexts
            i = SkipFontLine(FileLines, i + 1) + 1
        Next
        For t As Integer = 1 To nTerminals
            Dim TermFields() As String = SplitFields(FileLines(i).TrimStart().Substring(1))
            If TermFields.Length < 2 Then Throw New PADSFormatException(i + 1, FileLines(i))
            objDecal.Terminals.Add(New PADSCorner With {.X = ToNumber(TermFields(0), i) * UnitFactor, .Y = ToNumber(TermFields(1), i) * UnitFactor})
            i += 1
        Next
        For s As Integer = 1 To nStacks
            Dim PadFields() As String = SplitFields(FileLines(i))
            If PadFields.Length < 3 OrElse PadFields(0).ToUpperInvariant <> "PAD" Then Throw New PADSFormatException(i + 1, FileLines(i))
            Dim Drill As Double = 0
            If PadFields.Length > 4 Then Drill = ToNumber(PadFields(4), i)
            Dim nLayers As Integer = CInt(ToNumber(PadFields(2), i))
            For l As Integer = 1 To nLayers
                Dim LayerFields() As String = SplitFields(FileLines(i + l))
                ' A round pad may give the drill after its shape.
                If Drill = 0 AndAlso LayerFields.Length > 3 AndAlso LayerFields(2).ToUpperInvariant = "R" AndAlso IsNumber(LayerFields(3)) Then Drill = ToNumber(LayerFields(3), i + l)
            Next
            If Drill * UnitFactor > objDecal.Drill Then
                objDecal.Drill = Drill * UnitFactor
                objDecal.Plated = Not (PadFields.Length > 3 AndAlso PadFields(3).ToUpperInvariant = "N")
            End If
            i += nLayers + 1
        Next
        Decals(objDecal.Name) = objDecal
        Return i
    End Function

    ''' <summary>
    ''' A part type header, "name decal units family attributes gates signals pinmap flags", with
    ''' its attribute lines ("name value") between braces. Gate, signal and pin lines are skipped:
    ''' the next part type starts at the next line of that form.
    ''' </summary>
    Private Function ReadPartType(ByVal FileLines() As String, ByVal i As Integer) As Integer
        Dim Fields() As String = SplitFields(FileLines(i))
        If Not IsPartTypeHeader(Fields) Then Return i + 1
        Dim objType As New PADSPartType
        objType.Name = Fields(0)
        objType.Decal = Fields(1).Split(":"c)(0)
        i += 1
        If i < FileLines.Length AndAlso FileLines(i).Trim = "{" Then
            i += 1
            Do While i < FileLines.Length AndAlso FileLines(i).Trim <> "}"
                Dim Attr As String = FileLines(i).Trim
                Dim NameEnd As Integer
                Dim AttrName As String
                If Attr.StartsWith("""") Then
                    NameEnd = Attr.IndexOf(""""c, 1)
                    AttrName = Attr.Substring(1, NameEnd - 1)
                    NameEnd += 1
                Else
                    NameEnd = Attr.IndexOfAny(New Char() {" "c, ControlChars.Tab})
                    If NameEnd < 0 Then NameEnd = Attr.Length
                    AttrName = Attr.Substring(0, NameEnd)
                End If
                If AttrName <> "" Then objType.Attributes.Add(New KeyValuePair(Of String, String)(AttrName, Attr.Substring(NameEnd).Trim))
                i += 1
            Loop
            i += 1
        End If
        PartTypes(objType.Name) = objType
        Return i
    End Function

    Private Shared Function IsPartTypeHeader(ByVal Fields() As String) As Boolean
        If Fields.Length < 9 Then Return False
        If Fields(2).ToUpperInvariant <> "I" AndAlso Fields(2).ToUpperInvariant <> "M" Then Return False
        For k As Integer = 4 To 8
            If Not IsNumber(Fields(k)) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' A part, "refdes type[@decal] x y rotation glue mirror ...". The lines of its labels are
    ''' skipped, as they don't have this form.
    ''' </summary>
    Private Sub ReadPart(ByVal Fields() As String, ByVal i As Integer)
        If Fields.Length < 7 OrElse Not IsNumber(Fields(2)) OrElse Not IsNumber(Fields(3)) OrElse Not IsNumber(Fields(4)) Then Exit Sub
        Dim Glue As String = Fields(5).ToUpperInvariant
        Dim Mirror As String = Fields(6).ToUpperInvariant
        If (Glue <> "U" AndAlso Glue <> "G") OrElse (Mirror <> "N" AndAlso Mirror <> "M") Then Exit Sub
        Dim objPart As New PADSPart
        objPart.RefDes = Fields(0)
        Dim TypeAndDecal() As String = Fields(1).Split("@"c)
        objPart.PartType = TypeAndDecal(0)
        If TypeAndDecal.Length > 1 Then objPart.Decal = TypeAndDecal(1)
        objPart.X = ToNumber(Fields(2), i) * UnitFactor
        objPart.Y = ToNumber(Fields(3), i) * UnitFactor
        objPart.Rotation = ToNumber(Fields(4), i)
        objPart.Glued = Glue = "G"
        objPart.Mirrored = Mirror = "M"
        Parts.Add(objPart)
    End Sub

#End Region

#Region "Into the model"

    ''' <summary>Builds the model from the file items.</summary>
    Private Sub ToUDT(ByVal NewVar As clsECADRevisions, ByVal FileName As String, ByVal DecalAsName As Boolean)

        Dim i As Integer

        NewVar.SourceFormat = clsECADRevisions.eSourceFormat.PADS
        Select Case UnitName
            Case "METRIC"
                NewVar.Units = clsECADRevisions.IDFUnits.MM
            Case "INCHES"
                NewVar.Units = clsECADRevisions.IDFUnits.Inch
            Case Else
                NewVar.Units = clsECADRevisions.IDFUnits.thou
        End Select
        NewVar.SourceAppName = AppName
        NewVar.SourceAppVersion = AppVersion
        NewVar.ECADFilePath = FileName.Substring(FileName.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
        NewVar.BoardName = IO.Path.GetFileNameWithoutExtension(NewVar.ECADFilePath)

        ' The board and its thickness, which also goes to the first layer, the board layer.
        Dim objBoard As clsBoard = NewVar.objECAD.AddBoard()
        objBoard.Type = clsComponent.ComponentType.Board
        objBoard.Name = NewVar.BoardName
        objBoard.AddInstance.OnTop = True
        objBoard.Height = If(Thickness > 0, Thickness, DefaultThickness)
        NewVar.objECAD.AddLayer()
        NewVar.objECAD.Layers(0).type = clsLayer.layerType.letBoard
        NewVar.objECAD.Layers(0).name = clsLanguage.langStr(1501) & " 1"
        NewVar.objECAD.Layers(0).height = objBoard.Height

        Dim nCutouts As Integer = 0
        For Each objItem As PADSLineItem In Lines
            For Each objPiece As PADSPiece In objItem.Pieces
                Select Case objItem.ItemType
                    Case "BOARD"
                        If Not (objPiece.PieceType = "CLOSED" OrElse objPiece.PieceType = "CIRCLE" OrElse objPiece.PieceType.StartsWith("BRD")) Then Continue For
                        Dim objExtrusion As clsExtrusion = AddPiece(objBoard.Shape, objPiece, 0, 0)
                        If objBoard.Shape.nExtrusions = 1 AndAlso Not objPiece.PieceType.StartsWith("BRD") Then
                            objExtrusion.ExtrudeType = clsExtrusion.enmExtrudeType.cwBaseExtrusion
                            objExtrusion.Name = clsLanguage.langStr(939)
                            objExtrusion.zMinDef = clsExtrusion.enmZdefinition.cwBack
                            objExtrusion.zMaxDef = clsExtrusion.enmZdefinition.cwTop
                            objExtrusion.zMax = objBoard.Height
                        Else
                            nCutouts += 1
                            objExtrusion.ExtrudeType = clsExtrusion.enmExtrudeType.cwCutout
                            objExtrusion.Name = clsLanguage.langStr(940) & " " & CStr(nCutouts)
                        End If
                    Case "KEEPOUT"
                        If objPiece.PieceType.StartsWith("KPT") Then AddKeepout(objBoard, objItem.Name, objPiece)
                End Select
            Next
        Next

        ' Parts: mounting holes first, then placements of the component each decal and part type
        ' make.
        Dim HolePrefix As String = clsOptions.Instance.PADSMountingHolePrefix
        Dim Components As New Dictionary(Of String, clsComponent)(StringComparer.OrdinalIgnoreCase)
        For i = 0 To Parts.Count - 1
            Dim objPart As PADSPart = Parts(i)
            Dim objType As PADSPartType = Nothing
            Dim objDecal As PADSDecal = Nothing
            If Not PartTypes.TryGetValue(objPart.PartType, objType) OrElse
               Not Decals.TryGetValue(If(objPart.Decal <> "", objPart.Decal, objType.Decal), objDecal) Then
                AddError(clsImportError.enumCodes.IDFPartInLibraryMissing, clsImportError.enumSeverity.Warning, 0, objPart.RefDes)
                Continue For
            End If

            If HolePrefix <> "" AndAlso objPart.RefDes.StartsWith(HolePrefix, StringComparison.OrdinalIgnoreCase) AndAlso objDecal.Drill > 0 Then
                AddHole(objBoard, objPart, objDecal)
                Continue For
            End If

            Dim objComponent As clsComponent = Nothing
            Dim Key As String = objDecal.Name & "|" & objType.Name
            If Not Components.TryGetValue(Key, objComponent) Then
                objComponent = MakeComponent(objDecal, objType, DecalAsName)
                If objComponent Is Nothing Then
                    AddError(clsImportError.enumCodes.NoPartStringFound, clsImportError.enumSeverity.Warning, 0, objDecal.Name)
                    Continue For
                End If
                Components.Add(Key, objComponent)
                objBoard.AddExistingComponent(objComponent)
            End If

            Dim objInstance As clsInstance = objComponent.AddInstance
            objInstance.RefDes = objPart.RefDes
            objInstance.PartNumber = objComponent.PartNumber
            objInstance.ID = objComponent.Name & "_" & objComponent.PartNumber & "-" & objComponent.nInstances
            objInstance.Xpos = objPart.X
            objInstance.Ypos = objPart.Y
            objInstance.Rotation = objPart.Rotation
            objInstance.OnTop = Not objPart.Mirrored
            objInstance.Placement = If(objPart.Glued, clsInstance.InstancePlacement.Fixed, clsInstance.InstancePlacement.Placed)
            objInstance.Owner = clsInstance.InstanceOwner.ECAD
        Next

        For Each objText As PADSText In Texts
            Dim oNote As clsNote = objBoard.AddNote
            oNote.Xpos = objText.X
            oNote.Ypos = objText.Y
            oNote.Rotation = objText.Rotation
            oNote.Height = objText.Height
            oNote.Text = objText.Text
        Next

        If objBoard.Shape.nExtrusions = 0 Then AddError(clsImportError.enumCodes.ExtrusionHeightMissing, clsImportError.enumSeverity.Error, 0)

    End Sub

    ''' <summary>
    ''' Adds a piece to a shape as one extrusion: a circle as one ring, a polyline as a segment
    ''' from each corner to the next (an arc where the corner says so). Offsets are taken off so
    ''' the shape is relative to its owner.
    ''' </summary>
    Private Function AddPiece(ByVal ShapeIn As clsBaseGeometry, ByVal PieceIn As PADSPiece, ByVal XOffset As Double, ByVal YOffset As Double) As clsExtrusion
        Dim objExtrusion As clsExtrusion = ShapeIn.AddExtrusion
        If PieceIn.IsCircle Then
            Dim A As PADSCorner = PieceIn.Corners(0)
            Dim B As PADSCorner = PieceIn.Corners(1)
            Dim objRing As clsLineSegment = objExtrusion.AddLineSegment
            objRing.segType = clsLineSegment.enumsegType.cwCurveRing
            objRing.x1 = (A.X + B.X) / 2 - XOffset
            objRing.y1 = (A.Y + B.Y) / 2 - YOffset
            objRing.Diameter = Math.Sqrt((B.X - A.X) ^ 2 + (B.Y - A.Y) ^ 2)
            objRing.IncludeAngle = 360
            Return objExtrusion
        End If
        For c As Integer = 0 To PieceIn.Corners.Count - 2
            Dim objLineSegment As clsLineSegment = objExtrusion.AddLineSegment
            objLineSegment.x1 = PieceIn.Corners(c).X - XOffset
            objLineSegment.y1 = PieceIn.Corners(c).Y - YOffset
            objLineSegment.x2 = PieceIn.Corners(c + 1).X - XOffset
            objLineSegment.y2 = PieceIn.Corners(c + 1).Y - YOffset
            If PieceIn.Corners(c).IsArc AndAlso PieceIn.Corners(c).Sweep <> 0 Then
                objLineSegment.segType = clsLineSegment.enumsegType.cwCurveArc
                objLineSegment.IncludeAngle = PieceIn.Corners(c).Sweep
            Else
                objLineSegment.segType = clsLineSegment.enumsegType.cwCurve
            End If
        Next
        objExtrusion.ClosedProfile = PieceIn.PieceType <> "OPEN"
        Return objExtrusion
    End Function

    ''' <summary>
    ''' A keep-out from a keep-out piece. Its kind comes from the first restriction letter the
    ''' model has a list for (placement, routing, via, test point, copper as trace keep-out); its
    ''' layers from the level: 0 all, 1 top, the bottom layer's number bottom, any other inner.
    ''' </summary>
    Private Sub AddKeepout(ByVal objBoard As clsBoard, ByVal NameIn As String, ByVal PieceIn As PADSPiece)
        Dim KeepoutType As clsComponent.ComponentType
        If PieceIn.Restrictions.Contains("P") Then
            KeepoutType = clsComponent.ComponentType.CompKeepOut
        ElseIf PieceIn.Restrictions.Contains("R") Then
            KeepoutType = clsComponent.ComponentType.RouteKeepOut
        ElseIf PieceIn.Restrictions.Contains("V") Then
            KeepoutType = clsComponent.ComponentType.ViaKeepOut
        ElseIf PieceIn.Restrictions.Contains("T") Then
            KeepoutType = clsComponent.ComponentType.TestPointKeepOut
        Else
            KeepoutType = clsComponent.ComponentType.TraceKeepOut
        End If

        Dim objKeepout As clsKeepout = objBoard.AddKeepout(KeepoutType)
        objKeepout.Name = NameIn
        objKeepout.Owner = clsKeepout.KeepoutOwner.ECAD
        objKeepout.Height = PieceIn.KeepoutHeight
        Select Case PieceIn.Level
            Case 0
                objKeepout.RoutingLayerType = clsKeepout.RoutingLayers.All
            Case 1
                objKeepout.RoutingLayerType = clsKeepout.RoutingLayers.Top
            Case MaxLayer
                objKeepout.RoutingLayerType = clsKeepout.RoutingLayers.Bottom
            Case Else
                objKeepout.RoutingLayerType = clsKeepout.RoutingLayers.Inner
        End Select
        objKeepout.OnTop = objKeepout.RoutingLayerType <> clsKeepout.RoutingLayers.Bottom
        Dim objKeepoutInst As clsInstance = objKeepout.AddInstance
        objKeepoutInst.OnTop = objKeepout.OnTop
        objKeepoutInst.Owner = clsInstance.InstanceOwner.ECAD
        objKeepoutInst.ID = clsOptions.Instance.GetCADFeatureName(objKeepout.Type) & " " & CStr(objBoard.EntitiesOfType(KeepoutType).Length) & "-" & objKeepout.RoutingLayersAsString()

        Dim objExtrusion As clsExtrusion = AddPiece(objKeepout.Shape, PieceIn, 0, 0)
        objExtrusion.ExtrudeType = clsExtrusion.enmExtrudeType.cwBaseExtrusion
        ' Top and bottom keep-outs stand on that board face, as in the IDF import.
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
    End Sub

    ''' <summary>A mounting hole at the part, as big as its decal's drill.</summary>
    Private Sub AddHole(ByVal objBoard As clsBoard, ByVal PartIn As PADSPart, ByVal DecalIn As PADSDecal)
        Dim objHole As clsHole = objBoard.AddHole(DecalIn.Plated)
        If DecalIn.Plated Then
            objHole.ID = "PTH_" & CStr(objBoard.nPlatedHoles)
        Else
            objHole.ID = "NPTH_" & CStr(objBoard.nNonPlatedHoles)
        End If
        objHole.Name = PartIn.RefDes
        objHole.Xpos = PartIn.X
        objHole.Ypos = PartIn.Y
        objHole.HoleType = clsHole.enmHoleType.Mounting
        objHole.HoleOwner = clsHole.enmHoleOwner.ECAD
        Dim objHoleExtrusion As clsExtrusion = objHole.Shape.AddExtrusion
        objHoleExtrusion.ExtrudeType = clsExtrusion.enmExtrudeType.cwCutout
        Dim objLineSegment As clsLineSegment = objHoleExtrusion.AddLineSegment
        objLineSegment.segType = clsLineSegment.enumsegType.cwCurveRing
        objLineSegment.IncludeAngle = 360
        objLineSegment.Diameter = DecalIn.Drill
    End Sub

    ''' <summary>
    ''' The component of a decal and part type: the decal's closed pieces are its outline, or when
    ''' it has none, the box round all its pieces and terminals. Nothing when the decal has neither.
    ''' The part type's Geometry.Height is the height; its other attributes become properties
    ''' named PARTTYPE.name.
    ''' </summary>
    Private Function MakeComponent(ByVal DecalIn As PADSDecal, ByVal TypeIn As PADSPartType, ByVal DecalAsName As Boolean) As clsComponent
        Dim objComponent As New clsComponent
        objComponent.Type = clsComponent.ComponentType.ElectricalCadComponentType
        If DecalAsName Then
            objComponent.Name = DecalIn.Name
            objComponent.PartNumber = TypeIn.Name
        Else
            objComponent.Name = TypeIn.Name
            objComponent.PartNumber = DecalIn.Name
        End If

        For Each Attr As KeyValuePair(Of String, String) In TypeIn.Attributes
            If Attr.Key.Equals("Geometry.Height", StringComparison.OrdinalIgnoreCase) Then
                If IsNumber(Attr.Value) Then objComponent.Height = ToNumber(Attr.Value, 0) * UnitFactor
            Else
                Dim objProperty As clsProperty = objComponent.AddProperty
                objProperty.Name = "PARTTYPE." & Attr.Key
                objProperty.Value = Attr.Value
            End If
        Next

        For Each objPiece As PADSPiece In DecalIn.Pieces
            If objPiece.PieceType = "CLOSED" OrElse objPiece.PieceType = "CIRCLE" Then AddPiece(objComponent.Shape, objPiece, 0, 0)
        Next
        If objComponent.Shape.nExtrusions = 0 Then
            Dim Points As New List(Of PADSCorner)(DecalIn.Terminals)
            For Each objPiece As PADSPiece In DecalIn.Pieces
                Points.AddRange(objPiece.Corners)
            Next
            If Points.Count < 2 Then Return Nothing
            Dim xMin As Double = Points.Min(Function(p) p.X)
            Dim xMax As Double = Points.Max(Function(p) p.X)
            Dim yMin As Double = Points.Min(Function(p) p.Y)
            Dim yMax As Double = Points.Max(Function(p) p.Y)
            If xMin = xMax OrElse yMin = yMax Then Return Nothing
            Dim Box As New PADSPiece
            For Each Corner As Double() In New Double()() {New Double() {xMin, yMin}, New Double() {xMax, yMin}, New Double() {xMax, yMax}, New Double() {xMin, yMax}, New Double() {xMin, yMin}}
                Box.Corners.Add(New PADSCorner With {.X = Corner(0), .Y = Corner(1)})
            Next
            AddPiece(objComponent.Shape, Box, 0, 0)
        End If

        For Each objExtrusion As clsExtrusion In objComponent.Shape.Extrusions
            objExtrusion.zMin = 0
            objExtrusion.zMax = objComponent.Height
            objExtrusion.Identifier = clsLanguage.langStr(948)
        Next
        Return objComponent
    End Function

#End Region

#Region "From the model"

    ''' <summary>
    ''' Fills the file items from Boards(0): its outline and cutouts, keep-outs the format has
    ''' restrictions for, components (a decal and part type each, with their placements),
    ''' holes (as mounting-hole parts) and notes. Filtered-out entities are left out.
    ''' </summary>
    Private Sub FillFromModel(ByVal objRevisions As clsECADRevisions, ByVal SwapName As Boolean)

        Dim objBoard As clsBoard = objRevisions.objECAD.Boards(0)
        Dim i As Integer

        Thickness = objBoard.Height
        If Thickness = 0 AndAlso objRevisions.objECAD.nLayers > 0 AndAlso objRevisions.objECAD.Layers(0).type = clsLayer.layerType.Board Then
            Thickness = objRevisions.objECAD.Layers(0).height
        End If
        ' The bottom layer's number is the number of copper layers, at least 2.
        MaxLayer = Math.Max(2, objRevisions.objECAD.Layers.Where(Function(l) l IsNot Nothing AndAlso l.type = clsLayer.layerType.Conductor).Count)

        ' The board outline, then its cutouts.
        Dim objBoardItem As New PADSLineItem With {.Name = "BOARD", .ItemType = "BOARD"}
        For Each objExtrusion As clsExtrusion In objBoard.Shape.Extrusions
            If objExtrusion Is Nothing OrElse objExtrusion.IsFilteredOut OrElse objExtrusion.nLineSegments = 0 Then Continue For
            Dim IsCutout As Boolean = IsCut(objExtrusion)
            Dim objPiece As PADSPiece = PieceOf(objExtrusion, objBoard.Shape, If(IsCutout, "BRDCLS", "CLOSED"), If(IsCutout, "BRDCIR", "CIRCLE"))
            If IsCutout Then objBoardItem.Pieces.Add(objPiece) Else objBoardItem.Pieces.Insert(0, objPiece)
        Next
        Lines.Add(objBoardItem)

        AddKeepoutItems(objBoard.CompKeepOuts, "P")
        AddKeepoutItems(objBoard.RouteKeepOuts, "R")
        AddKeepoutItems(objBoard.ViaKeepOuts, "V")
        AddKeepoutItems(objBoard.TestPKeepOuts, "T")
        AddKeepoutItems(objBoard.TraceKeepOuts, "C")

        ' Components: names can't hold blanks; a decal name taken by another shape gets a number.
        For i = 0 To objBoard.nComponents - 1
            Dim objComponent As clsComponent = objBoard.Components(i)
            If objComponent.IsFilteredOut Then Continue For
            Dim DecalName As String = PADSName(If(SwapName, objComponent.PartNumber, objComponent.Name))
            Dim TypeName As String = PADSName(If(SwapName, objComponent.Name, objComponent.PartNumber))
            If DecalName = "" OrElse TypeName = "" Then
                AddError(clsImportError.enumCodes.MissingPartNumber, clsImportError.enumSeverity.Warning, 0, objComponent.Name & objComponent.PartNumber)
                Continue For
            End If
            Dim Unique As String = DecalName
            Dim n As Integer = 1
            Do While Decals.ContainsKey(Unique)
                n += 1
                Unique = DecalName & "_" & CStr(n)
            Loop
            DecalName = Unique
            Dim objDecal As New PADSDecal With {.Name = DecalName}
            For Each objExtrusion As clsExtrusion In objComponent.Shape.Extrusions
                If objExtrusion Is Nothing OrElse objExtrusion.nLineSegments = 0 Then Continue For
                objDecal.Pieces.Add(PieceOf(objExtrusion, objComponent.Shape, "CLOSED", "CIRCLE"))
            Next
            Decals.Add(DecalName, objDecal)

            ' A part type keeps the decal it was first written with; parts of a later component
            ' of the same type name their own decal after "@".
            Dim objType As PADSPartType = Nothing
            If Not PartTypes.TryGetValue(TypeName, objType) Then
                objType = New PADSPartType With {.Name = TypeName, .Decal = DecalName}
                Dim Height As Double = If(objComponent.Height <> 0, objComponent.Height, objComponent.Shape.Height)
                objType.Attributes.Add(New KeyValuePair(Of String, String)("Geometry.Height", FormatLength(Height)))
                For Each objProperty As clsProperty In objComponent.Properties
                    Dim PropName As String = objProperty.Name
                    Dim Upper As String = PropName.ToUpperInvariant
                    If Upper.StartsWith("PARTTYPE.") Then
                        PropName = PropName.Substring(9)
                    ElseIf Upper.StartsWith("PART.") OrElse Upper.StartsWith("DECAL.") OrElse Upper.StartsWith("PCB.") Then
                        ' Attributes of the other items of a PADS file.
                        Continue For
                    End If
                    If PropName = "" Then Continue For
                    objType.Attributes.Add(New KeyValuePair(Of String, String)(If(PropName.Contains(" "), """" & PropName & """", PropName), objProperty.Value))
                Next
                PartTypes.Add(TypeName, objType)
            End If

            For Each objInstance As clsInstance In objComponent.Instances
                If objInstance.IsFilteredOut Then Continue For
                If objInstance.RefDes = "" Then
                    AddError(clsImportError.enumCodes.PlaceNameIDMissing, clsImportError.enumSeverity.Warning, 0, objInstance.ID)
                    Continue For
                End If
                Parts.Add(New PADSPart With {.RefDes = PADSName(objInstance.RefDes), .PartType = TypeName,
                          .Decal = If(objType.Decal = DecalName, "", DecalName),
                          .X = objInstance.Xpos, .Y = objInstance.Ypos, .Rotation = objInstance.Rotation,
                          .Glued = objInstance.Placement = clsInstance.InstancePlacement.Fixed, .Mirrored = Not objInstance.OnTop})
            Next
        Next

        ' Holes, as parts named with the mounting-hole prefix on a drilled decal of their size.
        Dim HolePrefix As String = clsOptions.Instance.PADSMountingHolePrefix
        If HolePrefix = "" Then HolePrefix = "MH"
        Dim nHoles As Integer = 0
        For Each objHole As clsHole In objBoard.PlatedHoles.Concat(objBoard.NonPlatedHoles)
            If objHole.IsFilteredOut OrElse objHole.Shape.nExtrusions = 0 Then Continue For
            If objHole.Shape.Extrusions(0).nLineSegments <> 1 OrElse Not objHole.Shape.Extrusions(0).LineSegments(0).IsCircle Then Continue For
            Dim Ring As clsLineSegment = objHole.Shape.Extrusions(0).LineSegments(0)
            Dim DecalName As String = "HOLE_" & FormatLength(Ring.Diameter).Replace(".", "_") & If(objHole.Plated, "_P", "_N")
            If Not Decals.ContainsKey(DecalName) Then
                Decals.Add(DecalName, New PADSDecal With {.Name = DecalName, .Drill = Ring.Diameter, .Plated = objHole.Plated})
                PartTypes.Add(DecalName, New PADSPartType With {.Name = DecalName, .Decal = DecalName})
            End If
            nHoles += 1
            Dim RefDes As String = PADSName(objHole.Name)
            If Not RefDes.StartsWith(HolePrefix, StringComparison.OrdinalIgnoreCase) Then RefDes = HolePrefix & CStr(nHoles)
            Parts.Add(New PADSPart With {.RefDes = RefDes, .PartType = DecalName, .X = objHole.Xpos + Ring.x1, .Y = objHole.Ypos + Ring.y1})
        Next

        For i = 0 To objBoard.nNotes - 1
            If objBoard.Notes(i).IsFilteredOut Then Continue For
            Texts.Add(New PADSText With {.X = objBoard.Notes(i).Xpos, .Y = objBoard.Notes(i).Ypos, .Rotation = objBoard.Notes(i).Rotation,
                      .Height = objBoard.Notes(i).Height, .Text = objBoard.Notes(i).Text})
        Next

    End Sub

    ''' <summary>One KEEPOUT line item per keep-out, a piece per extrusion with the restriction.</summary>
    Private Sub AddKeepoutItems(ByVal KeepoutsIn As clsKeepout(), ByVal Restriction As String)
        For Each objKeepout As clsKeepout In KeepoutsIn
            If objKeepout.IsFilteredOut Then Continue For
            Dim objItem As New PADSLineItem With {.Name = PADSName(objKeepout.Name), .ItemType = "KEEPOUT"}
            If objItem.Name = "" Then objItem.Name = "KEEPOUT" & CStr(Lines.Count)
            Dim Height As Double = objKeepout.Height
            If Height = 0 AndAlso objKeepout.Shape.nExtrusions > 0 Then Height = Math.Abs(objKeepout.Shape.Extrusions(0).zMaxOffset)
            For Each objExtrusion As clsExtrusion In objKeepout.Shape.Extrusions
                If objExtrusion Is Nothing OrElse objExtrusion.IsFilteredOut OrElse objExtrusion.nLineSegments = 0 Then Continue For
                Dim objPiece As PADSPiece = PieceOf(objExtrusion, objKeepout.Shape, "KPTCLS", "KPTCIR")
                objPiece.Restrictions = Restriction
                If Restriction = "P" AndAlso Height > 0 Then
                    objPiece.Restrictions = "PH"
                    objPiece.KeepoutHeight = Height
                End If
                Select Case objKeepout.RoutingLayerType
                    Case clsKeepout.RoutingLayers.Top
                        objPiece.Level = 1
                    Case clsKeepout.RoutingLayers.Bottom
                        objPiece.Level = MaxLayer
                    Case Else
                        objPiece.Level = 0
                End Select
                objItem.Pieces.Add(objPiece)
            Next
            Lines.Add(objItem)
        Next
    End Sub

    Private Shared Function IsCut(ByVal ExtrusionIn As clsExtrusion) As Boolean
        Select Case ExtrusionIn.ExtrudeType
            Case clsExtrusion.enmExtrudeType.Cut, clsExtrusion.enmExtrudeType.Cutout, clsExtrusion.enmExtrudeType.Hole
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' An extrusion as a piece: one full circle as a circle piece, else a corner per segment start
    ''' and the last segment's end. Points are offset by the shape's position.
    ''' </summary>
    Private Shared Function PieceOf(ByVal ExtrusionIn As clsExtrusion, ByVal ShapeIn As clsBaseGeometry, ByVal PolyType As String, ByVal CircleType As String) As PADSPiece
        Dim objPiece As New PADSPiece
        Dim Segments() As clsLineSegment = ExtrusionIn.LineSegments
        If Segments.Length = 1 AndAlso Segments(0).IsCircle Then
            objPiece.PieceType = CircleType
            Dim r As Double = Segments(0).Diameter / 2
            objPiece.Corners.Add(New PADSCorner With {.X = Segments(0).x1 + ShapeIn.Xpos - r, .Y = Segments(0).y1 + ShapeIn.Ypos})
            objPiece.Corners.Add(New PADSCorner With {.X = Segments(0).x1 + ShapeIn.Xpos + r, .Y = Segments(0).y1 + ShapeIn.Ypos})
            Return objPiece
        End If
        objPiece.PieceType = If(ExtrusionIn.ClosedProfile, PolyType, "OPEN")
        For Each objSegment As clsLineSegment In Segments
            objPiece.Corners.Add(New PADSCorner With {.X = objSegment.x1 + ShapeIn.Xpos, .Y = objSegment.y1 + ShapeIn.Ypos,
                                 .IsArc = objSegment.IsArc, .Sweep = If(objSegment.IsArc, objSegment.IncludeAngle, 0)})
        Next
        Dim objLast As clsLineSegment = Segments(Segments.Length - 1)
        objPiece.Corners.Add(New PADSCorner With {.X = objLast.x2 + ShapeIn.Xpos, .Y = objLast.y2 + ShapeIn.Ypos})
        Return objPiece
    End Function

    ''' <summary>Names in the file are single words: blanks become underscores.</summary>
    Private Shared Function PADSName(ByVal NameIn As String) As String
        Return If(NameIn, "").Trim.Replace(" "c, "_"c).Replace(ControlChars.Tab, "_"c)
    End Function

#End Region

#Region "Writing"

    ''' <summary>A length in millimetres in the file's units, rounded, with a point.</summary>
    Private Function FormatLength(ByVal ValueIn As Double) As String
        Return FormatNumber(ValueIn / UnitFactor, Decimals)
    End Function

    Private Shared Function FormatNumber(ByVal ValueIn As Double, ByVal DecimalsIn As Integer) As String
        Return Math.Round(ValueIn, DecimalsIn).ToString("0.##########", CultureInfo.InvariantCulture)
    End Function

    Private Sub WriteFile(ByVal W As StreamWriter)

        W.WriteLine("!PADS-POWERPCB-V2007.0-" & UnitName & "! DESIGN DATABASE ASCII FILE 1.0")
        W.WriteLine()
        W.WriteLine("*PCB*        GENERAL PARAMETERS OF THE PCB DESIGN")
        W.WriteLine()
        W.WriteLine("UNITS        " & If(UnitName = "METRIC", "1", If(UnitName = "INCHES", "2", "0")) & "            2=Inches 1=Metric 0=Mils")
        W.WriteLine("MAXIMUMLAYER " & CStr(MaxLayer))
        W.WriteLine("BOARD_THICKNESS " & FormatLength(Thickness))
        W.WriteLine()

        W.WriteLine("*TEXT*       FREE TEXT")
        W.WriteLine()
        W.WriteLine("*REMARK* XLOC YLOC ORI LEVEL HEIGHT WIDTH MIRRORED HJUST VJUST")
        W.WriteLine("*REMARK* FONTSTYLE FONTFACE")
        W.WriteLine("*REMARK* TEXTSTRING")
        For Each objText As PADSText In Texts
            W.WriteLine(FormatLength(objText.X) & " " & FormatLength(objText.Y) & " " & FormatNumber(objText.Rotation, 3) & " 1 " &
                        FormatLength(objText.Height) & " " & FormatLength(objText.Height / 10) & " N LEFT DOWN")
            W.WriteLine("Regular <Romansim Stroke Font>")
            W.WriteLine(objText.Text)
        Next
        W.WriteLine()

        W.WriteLine("*LINES*      LINES ITEMS")
        W.WriteLine()
        W.WriteLine("*REMARK* NAME TYPE XLOC YLOC PIECES TEXT SIGSTR")
        W.WriteLine("*REMARK* PIECETYPE CORNERS WIDTHHGHT LINESTYLE LEVEL [RESTRICTIONS]")
        W.WriteLine("*REMARK* XLOC YLOC BEGINANGLE DELTAANGLE")
        For Each objItem As PADSLineItem In Lines
            If objItem.Pieces.Count = 0 Then Continue For
            W.WriteLine(objItem.Name & " " & objItem.ItemType & " 0 0 " & CStr(objItem.Pieces.Count) & " 0")
            For Each objPiece As PADSPiece In objItem.Pieces
                WritePiece(W, objPiece)
            Next
        Next
        W.WriteLine()

        W.WriteLine("*PARTDECAL*  ITEMS")
        W.WriteLine()
        W.WriteLine("*REMARK* NAME UNITS ORIX ORIY PIECES TERMINALS STACKS TEXT LABELS")
        W.WriteLine("*REMARK* T XLOC YLOC NMXLOC NMYLOC PINNUMBER")
        W.WriteLine("*REMARK* PAD PIN STACKLINES [P|N] [DRILL]")
        W.WriteLine("*REMARK* LEVEL SIZE SHAPE")
        For Each objDecal As PADSDecal In Decals.Values
            Dim Drilled As Boolean = objDecal.Drill > 0
            W.WriteLine(objDecal.Name & " " & If(UnitName = "METRIC", "M", "I") & " 0 0 " & CStr(objDecal.Pieces.Count) & If(Drilled, " 1 1", " 0 0") & " 0 0")
            For Each objPiece As PADSPiece In objDecal.Pieces
                WritePiece(W, objPiece)
            Next
            If Drilled Then
                ' A plated hole gets a pad ring half again as wide as the drill.
                Dim PadSize As String = FormatLength(If(objDecal.Plated, objDecal.Drill * 1.5, objDecal.Drill))
                W.WriteLine("T0 0 0 0 1")
                W.WriteLine("PAD 0 3 " & If(objDecal.Plated, "P", "N") & " " & FormatLength(objDecal.Drill))
                W.WriteLine("-2 " & PadSize & " R")
                W.WriteLine("-1 " & PadSize & " R")
                W.WriteLine("0 " & PadSize & " R")
            End If
            W.WriteLine()
        Next

        W.WriteLine("*PARTTYPE*   ITEMS")
        W.WriteLine()
        W.WriteLine("*REMARK* NAME DECALNM UNITS LOGFAM ATTRS GATES SIGPINS PINMAP FLAGS")
        For Each objType As PADSPartType In PartTypes.Values
            W.WriteLine(objType.Name & " " & objType.Decal & " " & If(UnitName = "METRIC", "M", "I") & " UND " & CStr(objType.Attributes.Count) & " 0 0 0 0")
            If objType.Attributes.Count > 0 Then
                W.WriteLine("{")
                For Each Attr As KeyValuePair(Of String, String) In objType.Attributes
                    W.WriteLine(Attr.Key & " " & Attr.Value)
                Next
                W.WriteLine("}")
            End If
        Next
        W.WriteLine()

        W.WriteLine("*PART*       ITEMS")
        W.WriteLine()
        W.WriteLine("*REMARK* REFNM PTYPENM X Y ORI GLUE MIRROR ALT CLSTID CLSTATTR BROTHERID LABELS")
        For Each objPart As PADSPart In Parts
            W.WriteLine(objPart.RefDes & " " & objPart.PartType & If(objPart.Decal <> "", "@" & objPart.Decal, "") & " " &
                        FormatLength(objPart.X) & " " & FormatLength(objPart.Y) & " " & FormatNumber(objPart.Rotation, 3) & " " &
                        If(objPart.Glued, "G", "U") & " " & If(objPart.Mirrored, "M", "N") & " 0 -1 0 -1 0")
        Next
        W.WriteLine()
        W.WriteLine("*END*     OF ASCII OUTPUT FILE")

    End Sub

    ''' <summary>
    ''' A piece line and its corners. An arc corner gives its begin angle and sweep in tenths of
    ''' degrees and the box round the arc's circle.
    ''' </summary>
    Private Sub WritePiece(ByVal W As StreamWriter, ByVal PieceIn As PADSPiece)
        Dim s As String = PieceIn.PieceType & " " & CStr(PieceIn.Corners.Count) & " " & FormatLength(PieceIn.Width) & " 0 " & CStr(PieceIn.Level)
        If PieceIn.Restrictions <> "" Then s = s & " " & PieceIn.Restrictions
        If PieceIn.KeepoutHeight > 0 Then s = s & " " & FormatLength(PieceIn.KeepoutHeight)
        W.WriteLine(s)
        For c As Integer = 0 To PieceIn.Corners.Count - 1
            Dim objCorner As PADSCorner = PieceIn.Corners(c)
            s = FormatLength(objCorner.X) & " " & FormatLength(objCorner.Y)
            If objCorner.IsArc AndAlso c < PieceIn.Corners.Count - 1 Then
                Dim objArc As New clsLineSegment With {.x1 = objCorner.X, .y1 = objCorner.Y, .x2 = PieceIn.Corners(c + 1).X, .y2 = PieceIn.Corners(c + 1).Y,
                                                       .IncludeAngle = objCorner.Sweep, .segType = clsLineSegment.enumsegType.Arc}
                Dim cx As Double = objArc.CenterX
                Dim cy As Double = objArc.CenterY
                Dim r As Double = objArc.Radius()
                Dim BeginAngle As Double = Math.Atan2(objCorner.Y - cy, objCorner.X - cx) * 180 / Math.PI
                If BeginAngle < 0 Then BeginAngle += 360
                s = s & " " & FormatNumber(BeginAngle * 10, 0) & " " & FormatNumber(objCorner.Sweep * 10, 0) & " " &
                    FormatLength(cx - r) & " " & FormatLength(cy - r) & " " & FormatLength(cx + r) & " " & FormatLength(cy + r)
            End If
            W.WriteLine(s)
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

End Class
