Imports System.Globalization
Imports System.Runtime.CompilerServices
Imports cwUDTDEF
Imports cwUDTDEF.clsBaseComponent
Imports cwLanguage

<Assembly: InternalsVisibleTo("cwFilterCtl.Tests")>

''' <summary>
''' Base of the filter panels of the main window: lists the board model's filter rules (clsRules)
''' for the panel's kinds of entity, adds, edits and removes them, and applies the rules to the
''' boards of the design, raising Recalculated. A rule with an empty value, or a number comparison
''' with text, raises SendMessage and changes nothing.
''' </summary>
Public Class ctlFilterBase
    Inherits UserControl

    Public Event Recalculated()
    Public Event SendMessage(ByVal MessageText As String, ByVal Type As Byte)

    ''' <summary>The kinds of entity the panel filters; a new rule takes the one picked (the first
    ''' when there is only one).</summary>
    Protected Kinds As ComponentType()
    Private objECAD As clsUDTDEF
    Private objRules As clsRules
    Private lblKind As Label

    Friend ReadOnly lstRules As New ListView With {.Dock = DockStyle.Fill, .View = View.List, .MultiSelect = False, .HideSelection = False}
    Friend ReadOnly cboKind As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Dock = DockStyle.Fill}
    Friend ReadOnly cboProperty As New ComboBox With {.Dock = DockStyle.Fill}
    Friend ReadOnly cboCondition As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Dock = DockStyle.Fill}
    Friend ReadOnly txtValue As New TextBox With {.Dock = DockStyle.Fill}
    Friend ReadOnly btnAdd As New Button With {.AutoSize = True, .Text = clsLanguage.langStr(998)}
    Friend ReadOnly btnEdit As New Button With {.AutoSize = True, .Text = clsLanguage.langStr(796)}
    Friend ReadOnly btnRemove As New Button With {.AutoSize = True, .Text = clsLanguage.langStr(804)}

    ''' <summary>The kinds the panel filters and the properties offered for its rules (any other
    ''' property name may be typed).</summary>
    Protected Sub New(ByVal KindsIn As ComponentType(), ByVal ParamArray PropertyNames As String())
        Kinds = KindsIn
        cboProperty.Items.AddRange(PropertyNames)
        cboCondition.Items.AddRange([Enum].GetNames(GetType(clsRules.enmCondition)))
        cboCondition.SelectedIndex = 0
        Dim fields As New TableLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .ColumnCount = 2}
        fields.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
        fields.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
        lblKind = AddField(fields, 1669, cboKind)
        AddField(fields, 1699, cboProperty)
        AddField(fields, 629, cboCondition)
        AddField(fields, 1702, txtValue)
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
        buttons.Controls.AddRange(New Control() {btnAdd, btnEdit, btnRemove})
        Controls.Add(lstRules)
        Controls.Add(buttons)
        Controls.Add(fields)
        AddHandler lstRules.SelectedIndexChanged, AddressOf ShowRule
        AddHandler btnAdd.Click, Sub() TakeRule(Nothing)
        AddHandler btnEdit.Click, Sub() If SelectedRule() IsNot Nothing Then TakeRule(SelectedRule())
        AddHandler btnRemove.Click, AddressOf RemoveRule
        ShowKinds()
    End Sub

    Private Shared Function AddField(ByVal Table As TableLayoutPanel, ByVal LabelId As Integer, ByVal Field As Control) As Label
        AddField = New Label With {.Text = clsLanguage.langStr(LabelId), .AutoSize = True, .Anchor = AnchorStyles.Left}
        Table.Controls.Add(AddField)
        Table.Controls.Add(Field)
    End Function

    ''' <summary>Offers the panel's kinds; the kind row shows only when there is a choice.</summary>
    Protected Sub ShowKinds()
        cboKind.Items.Clear()
        For Each kind As ComponentType In Kinds
            cboKind.Items.Add(kind)
        Next
        cboKind.SelectedIndex = 0
        cboKind.Visible = Kinds.Length > 1
        lblKind.Visible = cboKind.Visible
    End Sub

    ''' <summary>Shows the rules of the panel's kinds from the rule set of the design.</summary>
    Public Sub LoadData(ByRef objECADIn As clsUDTDEF, ByRef objRulesIn As clsRules)
        objECAD = objECADIn
        objRules = objRulesIn
        ShowRules()
    End Sub

    Private Sub ShowRules()
        lstRules.Items.Clear()
        Dim loaded As Boolean = objRules IsNot Nothing AndAlso objECAD IsNot Nothing AndAlso objECAD.nBoards > 0
        Enabled = loaded
        If Not loaded Then Exit Sub
        For Each objRule As clsRules.clsRule In objRules.Rules
            If Owns(objRule) Then lstRules.Items.Add(New ListViewItem(objRule.ToString()) With {.Tag = objRule})
        Next
    End Sub

    Private Function SelectedRule() As clsRules.clsRule
        If lstRules.SelectedItems.Count = 0 Then Return Nothing
        Return CType(lstRules.SelectedItems(0).Tag, clsRules.clsRule)
    End Function

    ''' <summary>True when the rule filters the list of one of the panel's kinds, as the board keeps them.</summary>
    Private Function Owns(ByVal RuleIn As clsRules.clsRule) As Boolean
        Dim objBoard As clsBoard = objECAD.Boards(0)
        Dim arr As clsBaseComponent() = objBoard.EntitiesOfType(RuleIn.RuleGeometry)
        Return Kinds.Any(Function(k) objBoard.EntitiesOfType(k) Is arr)
    End Function

    Private Sub ShowRule(ByVal sender As Object, ByVal e As EventArgs)
        Dim objRule As clsRules.clsRule = SelectedRule()
        If objRule Is Nothing Then Exit Sub
        If cboKind.Items.Contains(objRule.RuleGeometry) Then cboKind.SelectedItem = objRule.RuleGeometry
        cboProperty.Text = objRule.PropertyName
        cboCondition.SelectedItem = objRule.Condition.ToString()
        txtValue.Text = objRule.Value
    End Sub

    ''' <summary>Adds a rule from the fields (RuleIn Nothing) or writes them into RuleIn, then applies the rules.</summary>
    Private Sub TakeRule(ByVal RuleIn As clsRules.clsRule)
        If objRules Is Nothing Then Exit Sub
        Dim condition As clsRules.enmCondition = CType([Enum].Parse(GetType(clsRules.enmCondition), CStr(cboCondition.SelectedItem)), clsRules.enmCondition)
        Dim value As String = txtValue.Text.Trim()
        Dim number As Double
        If cboProperty.Text.Trim() = "" OrElse value = "" OrElse
           ((condition = clsRules.enmCondition.GreaterThan OrElse condition = clsRules.enmCondition.LessThan) AndAlso
            Not Double.TryParse(value, NumberStyles.Float, CultureInfo.InvariantCulture, number)) Then
            RaiseEvent SendMessage(clsLanguage.langStr(1895), 1)
            Exit Sub
        End If
        If RuleIn Is Nothing Then
            objRules.AddRule(CType(cboKind.SelectedItem, ComponentType), cboProperty.Text.Trim(), condition, value)
        Else
            RuleIn.RuleGeometry = CType(cboKind.SelectedItem, ComponentType)
            RuleIn.PropertyName = cboProperty.Text.Trim()
            RuleIn.Condition = condition
            RuleIn.Value = value
        End If
        Recalculate()
    End Sub

    Private Sub RemoveRule(ByVal sender As Object, ByVal e As EventArgs)
        Dim objRule As clsRules.clsRule = SelectedRule()
        If objRule Is Nothing Then Exit Sub
        objRules.Rules = objRules.Rules.Where(Function(r) r IsNot objRule).ToArray()
        Recalculate()
    End Sub

    ''' <summary>Filters the panel's kinds back in on every board and applies the rules, so that an
    ''' entity no rule matches any more comes back.</summary>
    Private Sub Recalculate()
        For Each objBoard As clsBoard In objECAD.Boards
            If objBoard Is Nothing Then Continue For
            For Each kind As ComponentType In Kinds
                For Each objItem As clsBaseComponent In objBoard.EntitiesOfType(kind)
                    If objItem IsNot Nothing Then objItem.FilterIn()
                Next
            Next
            objBoard.ApplyRules(objRules)
        Next
        ShowRules()
        RaiseEvent Recalculated()
    End Sub

End Class
