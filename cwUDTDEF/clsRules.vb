Imports System.Globalization
Imports System.Reflection

''' <summary>
''' A set of filter rules. Each rule names a kind of entity, a property, a condition and a value;
''' applying the rules to a board filters out every entity of a rule's kind that the rule matches
''' and filters in the other entities of the kinds the rules name.
''' </summary>
Public Class clsRules

    ''' <summary>How a rule compares the property with its value (text comparisons ignore case;
    ''' GreaterThan and LessThan compare numbers).</summary>
    Public Enum enmCondition
        Equals = 0
        NotEquals = 1
        Contains = 2
        StartsWith = 3
        EndsWith = 4
        GreaterThan = 5
        LessThan = 6
    End Enum

    ''' <summary>One filter rule.</summary>
    Public Class clsRule
        Public RuleGeometry As clsBaseComponent.ComponentType
        ''' <summary>Name of the field or property compared, e.g. Name, PartNumber, RefDes, Height.</summary>
        Public PropertyName As String = ""
        Public Condition As enmCondition = enmCondition.Equals
        Public Value As String = ""

        Public Sub New()
        End Sub

        Public Sub New(ByVal GeometryIn As clsBaseComponent.ComponentType, ByVal PropertyIn As String, ByVal ConditionIn As enmCondition, ByVal ValueIn As String)
            RuleGeometry = GeometryIn
            PropertyName = PropertyIn
            Condition = ConditionIn
            Value = ValueIn
        End Sub

        ''' <summary>The rule as shown in a list, e.g. "Component: Name Contains RES".</summary>
        Public Overrides Function ToString() As String
            Return PlainName(RuleGeometry) & ": " & PropertyName & " " & Condition.ToString() & " " & Value
        End Function

        ''' <summary>True when the entity has the property and it meets the condition.</summary>
        Public Function Matches(ByVal ItemIn As Object) As Boolean
            Dim found As Boolean
            Dim actual As Object = PropertyValue(ItemIn, PropertyName, found)
            If Not found Then Return False
            Dim text As String = Convert.ToString(actual, CultureInfo.InvariantCulture)
            ' An enum compares by value: a value that names the same member, in any of its spellings, is met.
            If TypeOf actual Is [Enum] Then
                Dim named As FieldInfo = actual.GetType().GetField(Value, BindingFlags.Public Or BindingFlags.Static Or BindingFlags.IgnoreCase)
                text = If(named IsNot Nothing AndAlso actual.Equals(named.GetValue(Nothing)), Value, PlainName(actual))
            End If
            Select Case Condition
                Case enmCondition.Equals : Return String.Equals(text, Value, StringComparison.OrdinalIgnoreCase)
                Case enmCondition.NotEquals : Return Not String.Equals(text, Value, StringComparison.OrdinalIgnoreCase)
                Case enmCondition.Contains : Return text.IndexOf(Value, StringComparison.OrdinalIgnoreCase) >= 0
                Case enmCondition.StartsWith : Return text.StartsWith(Value, StringComparison.OrdinalIgnoreCase)
                Case enmCondition.EndsWith : Return text.EndsWith(Value, StringComparison.OrdinalIgnoreCase)
                Case enmCondition.GreaterThan, enmCondition.LessThan
                    Dim a, b As Double
                    If Not Double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, a) OrElse
                       Not Double.TryParse(Value, NumberStyles.Float, CultureInfo.InvariantCulture, b) Then Return False
                    Return If(Condition = enmCondition.GreaterThan, a > b, a < b)
            End Select
            Return False
        End Function

        ''' <summary>The name first declared for an enum value: the member of its meaning, declared before its aliases.</summary>
        Private Shared Function PlainName(ByVal ValueIn As Object) As String
            Return If(ValueIn.GetType().GetFields(BindingFlags.Public Or BindingFlags.Static).FirstOrDefault(Function(f) ValueIn.Equals(f.GetValue(Nothing)))?.Name, ValueIn.ToString())
        End Function

        Private Shared Function PropertyValue(ByVal ItemIn As Object, ByVal NameIn As String, ByRef Found As Boolean) As Object
            Found = False
            If ItemIn Is Nothing OrElse NameIn = "" Then Return Nothing
            Dim flags As BindingFlags = BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase
            ' A hole's name is the one the tree and its properties show.
            If TypeOf ItemIn Is clsHole AndAlso String.Equals(NameIn, "Name", StringComparison.OrdinalIgnoreCase) Then NameIn = "customName"
            ' An instance holds its own place, side and ref des; its name, part number and device class are its component's.
            Dim objInstance As clsInstance = TryCast(ItemIn, clsInstance)
            If objInstance IsNot Nothing AndAlso objInstance.parentComponent IsNot Nothing AndAlso
               GetType(clsInstance).GetMember(NameIn, flags Or BindingFlags.DeclaredOnly).Length = 0 Then ItemIn = objInstance.parentComponent
            ' A height is the instance's own where it has one (as the build takes it), else the entity's, else its shape's.
            Dim objItem As clsBaseComponent = TryCast(ItemIn, clsBaseComponent)
            If objItem IsNot Nothing AndAlso String.Equals(NameIn, "Height", StringComparison.OrdinalIgnoreCase) Then
                Found = True
                If objInstance IsNot Nothing AndAlso objInstance.InstanceHeight <> 0 Then Return objInstance.InstanceHeight
                Return If(objItem.Height <> 0, objItem.Height, objItem.Shape.Height)
            End If
            Dim fi As FieldInfo = ItemIn.GetType().GetField(NameIn, flags)
            If fi IsNot Nothing Then
                Found = True
                Return fi.GetValue(ItemIn)
            End If
            Dim pi As PropertyInfo = ItemIn.GetType().GetProperty(NameIn, flags, Nothing, Nothing, Type.EmptyTypes, Nothing)
            If pi IsNot Nothing AndAlso pi.CanRead Then
                Found = True
                Return pi.GetValue(ItemIn, Nothing)
            End If
            Return Nothing
        End Function
    End Class

    Public Rules As clsRule() = New clsRule() {}

    Public ReadOnly Property nRules() As Integer
        Get
            Return If(Rules Is Nothing, 0, Rules.Length)
        End Get
    End Property

    Public Function AddRule(ByVal GeometryIn As clsBaseComponent.ComponentType, ByVal PropertyIn As String, ByVal ConditionIn As enmCondition, ByVal ValueIn As String) As clsRule
        Dim objRule As New clsRule(GeometryIn, PropertyIn, ConditionIn, ValueIn)
        Append(Rules, objRule)
        Return objRule
    End Function

    ''' <summary>Filters the entities of a board by these rules. For components the rules are
    ''' checked on each instance (see PropertyValue); a component is out when all its
    ''' instances are.</summary>
    Friend Sub ApplyToBoard(ByVal BoardIn As clsBoard)
        Dim listsDone As New List(Of clsBaseComponent())
        For Each objRule As clsRule In Rules
            Dim arr As clsBaseComponent() = BoardIn.EntitiesOfType(objRule.RuleGeometry)
            If arr Is Nothing OrElse listsDone.Contains(arr) Then Continue For
            listsDone.Add(arr)
            For Each objItem As clsBaseComponent In arr
                If objItem Is Nothing Then Continue For
                If objItem.nInstances = 0 OrElse Not TypeOf objItem Is clsComponent Then
                    If MatchesAny(BoardIn, objItem, arr) Then objItem.FilterOut() Else objItem.FilterIn()
                Else
                    Dim allOut As Boolean = True
                    For Each objInstance As clsInstance In objItem.Instances
                        If objInstance Is Nothing Then Continue For
                        If MatchesAny(BoardIn, objInstance, arr) Then
                            objInstance.FilterOut()
                        Else
                            objInstance.FilterIn()
                            allOut = False
                        End If
                    Next
                    clsBoard.SetOwnFilter(objItem, allOut)
                End If
            Next
        Next
    End Sub

    ''' <summary>True when a rule for the kind of list the entity is in matches it.</summary>
    Private Function MatchesAny(ByVal BoardIn As clsBoard, ByVal ItemIn As Object, ByVal ListIn As clsBaseComponent()) As Boolean
        For Each objRule As clsRule In Rules
            If BoardIn.EntitiesOfType(objRule.RuleGeometry) Is ListIn AndAlso objRule.Matches(ItemIn) Then Return True
        Next
        Return False
    End Function

End Class
