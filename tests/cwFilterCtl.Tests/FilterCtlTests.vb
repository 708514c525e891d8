Imports cwFilterCtl
Imports cwUDTDEF
Imports Xunit

Public Class FilterCtlTests

    Private Shared Function AddComponent(ByVal Board As clsBoard, ByVal Height As Double) As clsComponent
        Dim objComponent As clsComponent = Board.AddComponent()
        objComponent.Height = Height
        objComponent.AddInstance()
        Return objComponent
    End Function

    Private Shared Sub AddHole(ByVal Board As clsBoard, ByVal Plated As Boolean, ByVal Diameter As Double)
        Board.AddHole(Plated).Shape.AddExtrusion().AddLineSegment(clsLineSegment.enumsegType.Circle).Diameter = Diameter
    End Sub

    ''' <summary>Fills the rule fields of a panel and clicks one of its buttons.</summary>
    Private Shared Sub Enter(ByVal Panel As ctlFilterBase, ByVal PropertyName As String, ByVal Condition As String, ByVal Value As String, ByVal ButtonIn As Button)
        Panel.cboProperty.Text = PropertyName
        Panel.cboCondition.SelectedItem = Condition
        Panel.txtValue.Text = Value
        ButtonIn.PerformClick()
    End Sub

    <Fact>
    Public Sub ComponentRuleFiltersOutTheTallOneAndItsRemovalBringsItBack()
        Dim objECAD As New clsUDTDEF
        Dim objBoard As clsBoard = objECAD.AddBoard()
        Dim objLow As clsComponent = AddComponent(objBoard, 2)
        Dim objTall As clsComponent = AddComponent(objBoard, 9)
        Dim objRules As New clsRules
        Using frm As New Form, panel As New AdvComponentFilter
            frm.Controls.Add(panel)
            frm.Show()
            Dim recalculated As Integer = 0
            AddHandler panel.Recalculated, Sub() recalculated += 1
            panel.LoadData(objECAD, objRules)

            Enter(panel, "Height", "GreaterThan", "5", panel.btnAdd)
            Assert.Equal(1, recalculated)
            Assert.Equal(1, objRules.nRules)
            Assert.True(objTall.IsFilteredOut() AndAlso objTall.Instances(0).IsFilteredOut())
            Assert.False(objLow.IsFilteredOut())

            panel.lstRules.Items(0).Selected = True
            panel.btnRemove.PerformClick()
            Assert.Equal(2, recalculated)
            Assert.Equal(0, objRules.nRules)
            Assert.False(objTall.IsFilteredOut() OrElse objTall.Instances(0).IsFilteredOut())
        End Using
    End Sub

    <Fact>
    Public Sub HoleRuleOnDiameterFiltersOnlyMatchingHolesAndAnEmptyValueIsRefused()
        Dim objECAD As New clsUDTDEF
        Dim objBoard As clsBoard = objECAD.AddBoard()
        AddHole(objBoard, False, 1)
        AddHole(objBoard, False, 3)
        AddHole(objBoard, True, 3)
        Dim objRules As New clsRules
        Using frm As New Form, panel As New clsHoleFilter
            frm.Controls.Add(panel)
            frm.Show()
            Dim messages As Integer = 0
            AddHandler panel.SendMessage, Sub(text, type) messages += 1
            panel.LoadData(objECAD, objRules, False)

            Enter(panel, "Diameter", "GreaterThan", "2", panel.btnAdd)
            Assert.False(objBoard.NonPlatedHoles(0).IsFilteredOut())
            Assert.True(objBoard.NonPlatedHoles(1).IsFilteredOut())
            Assert.False(objBoard.PlatedHoles(0).IsFilteredOut())

            Enter(panel, "Diameter", "LessThan", " ", panel.btnAdd)
            Assert.Equal(1, messages)
            Assert.Equal(1, objRules.nRules)
            Assert.Equal("2", objRules.Rules(0).Value)
        End Using
    End Sub

End Class
