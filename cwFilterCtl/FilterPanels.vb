Imports cwUDTDEF
Imports cwUDTDEF.clsBaseComponent

' The filter panels the main window docks in its Filter Settings pane, one per kind of entity.

Public Class AdvComponentFilter
    Inherits ctlFilterBase
    Public Sub New()
        ' One kind only, so ShowKinds hides the kind row and every new rule gets Component; the
        ' names listed fill the property box, but any other property name may be typed.
        MyBase.New(New ComponentType() {ComponentType.Component}, "Name", "PartNumber", "RefDes", "Height", "DeviceClass", "OnTop")
    End Sub
End Class

''' <summary>Filters the plated or the non-plated holes, as LoadData is told.</summary>
Public Class clsHoleFilter
    Inherits ctlFilterBase
    Public Sub New()
        ' Starts on the plated holes; the LoadData overload below switches between plated and
        ' non-plated.
        MyBase.New(New ComponentType() {ComponentType.PlatedThroughHole}, "Diameter", "Name", "HoleType", "HoleOwner", "AssociatedPart")
    End Sub
    Public Overloads Sub LoadData(ByRef objECADIn As clsUDTDEF, ByRef objRulesIn As clsRules, ByVal Plated As Boolean)
        ' Kinds must change before ShowKinds and the base LoadData, since the kind box and the
        ' rule list (through Owns) both read it.
        Kinds = New ComponentType() {If(Plated, ComponentType.PlatedThroughHole, ComponentType.NonPlatedHole)}
        ShowKinds()
        ' The base LoadData stores the model and rules, then lists only the rules whose kind's
        ' list is the list of the chosen hole kind.
        LoadData(objECADIn, objRulesIn)
    End Sub
End Class

Public Class ctlTraceFilter
    Inherits ctlFilterBase
    Public Sub New()
        ' Traces, vias and filled areas offer the same three properties.
        MyBase.New(New ComponentType() {ComponentType.TRACE}, "Name", "ID", "Height")
    End Sub
End Class

Public Class ctlPadFilter
    Inherits ctlFilterBase
    Public Sub New()
        MyBase.New(New ComponentType() {ComponentType.ComponentType_Pad}, "Name", "AssPinID", "Height")
    End Sub
End Class

Public Class ctlViaFilterCtl
    Inherits ctlFilterBase
    Public Sub New()
        MyBase.New(New ComponentType() {ComponentType.Via}, "Name", "ID", "Height")
    End Sub
End Class

Public Class ctlFilledAreaFilter
    Inherits ctlFilterBase
    Public Sub New()
        MyBase.New(New ComponentType() {ComponentType.ctFilledArea}, "Name", "ID", "Height")
    End Sub
End Class

''' <summary>Filters the outlines and keep-outs; the kind of a rule is picked from the board's lists.</summary>
Public Class ctlOutlines
    Inherits ctlFilterBase
    Public Sub New()
        ' Twelve kinds, so the kind row shows and a new rule takes the kind picked in it.
        MyBase.New(New ComponentType() {ComponentType.OtherOutline, ComponentType.CompKeepOut, ComponentType.CompKeepIn,
                   ComponentType.RouteKeepOut, ComponentType.RouteKeepIn, ComponentType.ViaKeepOut, ComponentType.TraceKeepOut,
                   ComponentType.TestPointKeepOut, ComponentType.SilkKeepOut, ComponentType.HoleKeepOut,
                   ComponentType.iTypeSoldermaskKeepOut, ComponentType.PlacementGroupArea}, "Name", "Owner", "Height", "OnTop")
    End Sub
End Class

Public Class ctlTextFilter
    Inherits ctlFilterBase
    Public Sub New()
        ' Notes are filtered on their text, font and length.
        MyBase.New(New ComponentType() {ComponentType.Note}, "Text", "Font", "Length")
    End Sub
End Class
