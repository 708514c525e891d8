Imports cwOPTDEF
Imports cwUDTDEF
Imports SolidWorks.Interop.sldworks

''' <summary>
''' The host stand-in with the CAD functions connected to it, a temporary folder for the parts, and
''' a small board made by the test: a 100 x 60 mm outline 1.6 mm thick with one 3.2 mm hole at
''' (10, 10), a resistor package placed twice on top (R1 at (30, 20), R2 at (50, 40) turned 270
''' degrees) and a capacitor package placed once on the bottom (C1 at (70, 30)).
''' </summary>
Public Class Bench
    Implements IDisposable

    Public Const Thickness As Double = 1.6
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "swcad-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly App As New SldWorks
    Public ReadOnly CAD As swCADFunc.clsSWFunc

    Shared Sub New()
        ' The options singleton reads its file from the user's folder: give it an empty one.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Path.GetTempPath(), "swcad-options-" & Guid.NewGuid().ToString("N")))
        ' As the program does when it starts.
        cwLanguage.clsLanguage.CurrentLanguage = "english"
        ' The names the built features get, which the export reads back.
        Dim Names As New Dictionary(Of clsBaseComponent.ComponentType, String) From {
            {clsBaseComponent.ComponentType.Board, "Board"}, {clsBaseComponent.ComponentType.Component, "Component"},
            {clsBaseComponent.ComponentType.Hole, "Hole"},
            {clsBaseComponent.ComponentType.ctHole_NPTH, "NPTH"}, {clsBaseComponent.ComponentType.ctHole_PTH, "PTH"},
            {clsBaseComponent.ComponentType.RouteKeepOut, "Route Keep-out"}}
        For Each Named As KeyValuePair(Of clsBaseComponent.ComponentType, String) In Names
            clsOptions.Instance.Features.Insert(0, New clsFeature With {.FeatureType = Named.Key, .FeatureName = Named.Value})
        Next
    End Sub

    Public Sub New()
        Directory.CreateDirectory(Folder)
        CAD = swCADFunc.clsSWFunc.CreateInstance(App)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CAD.DetachEventHandlers()
        App.CloseAllDocuments(True)
        Try
            Directory.Delete(Folder, True)
        Catch
        End Try
    End Sub

    Public Function NewModel() As clsECADRevisions
        Dim objRevisions As New clsECADRevisions
        objRevisions.BoardName = "Bench"
        Dim objBoard As clsBoard = objRevisions.objECAD.AddBoard()
        objBoard.Name = "Bench"
        objBoard.Type = clsBaseComponent.ComponentType.Board
        objBoard.Height = Thickness
        objBoard.CADPath = Path.Combine(Folder, "Bench.SLDPRT")
        objBoard.AddInstance().OnTop = True
        Dim objOutline As clsExtrusion = objBoard.Shape.AddExtrusion()
        objOutline.zMax = Thickness
        Dim Corners(,) As Double = {{0, 0}, {100, 0}, {100, 60}, {0, 60}}
        For i As Integer = 0 To 3
            Dim objSide As clsLineSegment = objOutline.AddLineSegment()
            objSide.x1 = Corners(i, 0)
            objSide.y1 = Corners(i, 1)
            objSide.x2 = Corners((i + 1) Mod 4, 0)
            objSide.y2 = Corners((i + 1) Mod 4, 1)
        Next

        Dim objHole As clsHole = objBoard.AddHole(False)
        objHole.ID = "NPTH_1"
        objHole.Name = "NPTH_1"
        objHole.Xpos = 10
        objHole.Ypos = 10
        Dim objDrill As clsExtrusion = objHole.Shape.AddExtrusion()
        objDrill.ExtrudeType = clsExtrusion.enmExtrudeType.Cutout
        objDrill.zMax = Thickness
        Dim objRing As clsLineSegment = objDrill.AddLineSegment(clsLineSegment.enumsegType.Circle)
        objRing.Diameter = 3.2

        AddPackage(objBoard, "RES0603", 2, 1, 0.8, {"R1", "R2"}, {30, 50}, {20, 40}, {0, 270})
        AddPackage(objBoard, "CAP0805", 3, 2, 1.2, {"C1"}, {70}, {30}, {0}, False)
        Return objRevisions
    End Function

    Private Sub AddPackage(ByVal objBoard As clsBoard, ByVal Name As String, ByVal Length As Double, ByVal Width As Double, ByVal Height As Double,
                           ByVal RefDes() As String, ByVal X() As Double, ByVal Y() As Double, ByVal Rotation() As Double,
                           Optional ByVal OnTop As Boolean = True)
        Dim objPackage As clsComponent = objBoard.AddComponent()
        objPackage.Name = Name
        objPackage.PartNumber = Name
        objPackage.Type = clsBaseComponent.ComponentType.ElectricComponent
        objPackage.Height = Height
        objPackage.CADPath = Path.Combine(Folder, Name & ".SLDPRT")
        Dim objBody As clsExtrusion = objPackage.Shape.AddExtrusion()
        objBody.zMax = Height
        Dim Corners(,) As Double = {{-Length / 2, -Width / 2}, {Length / 2, -Width / 2}, {Length / 2, Width / 2}, {-Length / 2, Width / 2}}
        For i As Integer = 0 To 3
            Dim objSide As clsLineSegment = objBody.AddLineSegment()
            objSide.x1 = Corners(i, 0)
            objSide.y1 = Corners(i, 1)
            objSide.x2 = Corners((i + 1) Mod 4, 0)
            objSide.y2 = Corners((i + 1) Mod 4, 1)
        Next
        For i As Integer = 0 To RefDes.Length - 1
            Dim objPlaced As clsInstance = objPackage.AddInstance()
            objPlaced.RefDes = RefDes(i)
            objPlaced.Xpos = X(i)
            objPlaced.Ypos = Y(i)
            objPlaced.Zpos = If(OnTop, Thickness, 0)
            objPlaced.Rotation = Rotation(i)
            objPlaced.OnTop = OnTop
        Next
    End Sub

    ''' <summary>
    ''' Builds the model as the main window does: the board part (outline, then the holes cut
    ''' through it), one part per package with a configuration for each placement height of its own,
    ''' then the assembly with every placement.
    ''' </summary>
    Public Function Build(ByVal objRevisions As clsECADRevisions) As AssemblyDoc
        Dim objBoard As clsBoard = objRevisions.objECAD.Boards(0)
        Dim Orientation As Byte = CByte(clsOptions.Instance.Orientation)
        Dim plmID As String = ""

        Assert.True(CAD.CreateCADPart())
        CAD.ModelGeometry(objBoard, 2, Orientation, clsOptions.Instance.GetCADFeatureName(clsBaseComponent.ComponentType.Board), 0, 128, 0, 0, False, "", "", False)
        CAD.InsertSketch(Orientation, True)
        For Each objHole As clsHole In objBoard.NonPlatedHoles
            CAD.ModelGeometry(objHole, 0, Orientation, objHole.Name, 0, 0, 0, 0, objHole.Xpos, objHole.Ypos, 0, False, False, "", "", False)
        Next
        CAD.ExtrudeAndColour(clsOptions.Instance.GetCADFeatureName(clsBaseComponent.ComponentType.ctHole_NPTH), objBoard.NonPlatedHoles(0).Shape.Extrusions(0), 0, 0, 0, 0, 0, False)
        ' Each route keep-out as a feature of its own, named by its kind and its name.
        For Each objKeepout As clsKeepout In If(objBoard.RouteKeepOuts, {})
            CAD.ModelGeometry(objKeepout, 1, Orientation, clsOptions.Instance.GetCADFeatureName(objKeepout.Type) & " " & objKeepout.Name, 0, 0, 0, 0, False, "", "", False)
        Next
        Assert.True(CAD.SaveActivePartDoc(objBoard.CADPath, True, plmID, True))

        For Each objPackage As clsComponent In objBoard.Components
            Assert.True(CAD.CreateCADPart())
            CAD.ModelGeometry(objPackage, 1, Orientation, clsOptions.Instance.GetCADFeatureName(objPackage.Type), 0, 0, 128, 0, False, "", "", False)
            CAD.AddComponentConfigurations(objPackage)
            CAD.CreateCoOrdinateSystem(Orientation, clsOptions.Instance.UCSName)
            CAD.AddCustomProperty("", "CW_Number", objPackage.PartNumber)
            CAD.AddCustomProperty("", "CW_Name", objPackage.Name)
            Assert.True(CAD.SaveActivePartDoc(objPackage.CADPath, True, plmID, False))
        Next

        Assert.True(CAD.CreateCADAssembly("Bench" & clsOptions.Instance.CADAssyExt))
        Dim objParts As New List(Of clsBaseComponent) From {objBoard}
        objParts.AddRange(objBoard.Components)
        Assert.True(CAD.AddComponentsToAssembly(objParts.ToArray(), "", False, "", False, False))
        Return CType(App.ActiveDoc, AssemblyDoc)
    End Function

    ''' <summary>The placed components of the assembly, by their reference designator.</summary>
    Public Shared Function Placed(ByVal objAssembly As AssemblyDoc) As Dictionary(Of String, Component2)
        Return CType(objAssembly.GetComponents(True), Object()).Cast(Of Component2)().ToDictionary(Function(c) c.ComponentReference)
    End Function

End Class
