''' <summary>A keep-in or keep-out area (routing, placement, via, hole...) on one or more layers.</summary>
<Serializable>
Public Class clsKeepout
    Inherits clsBaseComponent

    Public Enum KeepoutOwner
        NoOwner = 0
        ECAD = 1
        MCAD = 2
    End Enum

    ''' <summary>Layers a routing keep-in or keep-out applies to.</summary>
    Public Enum RoutingLayers
        NONE = 0
        RoutingLayersNone = NONE
        eUnknown = NONE
        enBlocked = NONE
        ALL = 1
        AllLayers = ALL
        RoutingLayersAll = ALL
        allLayersRoutingRestriction = ALL
        eAll = ALL
        enAll = ALL
        Top = 2
        TopLayers = Top
        RoutingLayersTop = Top
        Top_Routing_Layer = Top
        eTop = Top
        eTopSide = Top
        enTop = Top
        oneSideTopLayer = Top
        Bottom = 3
        BottomLayers = Bottom
        RoutingLayersBottom = Bottom
        eBottom = Bottom
        eBottomSide = Bottom
        enBottom = Bottom
        oneSideBackLayer = Bottom
        BOTH = 4
        TopAndBottomLayers = BOTH
        RoutingLayersBoth = BOTH
        doubleSidedRoutingRestriction = BOTH
        eBoth = BOTH
        enBoth = BOTH
        Inner = 5
        INNER_LAYER = Inner
        InnerLayers = Inner
        RoutingLayersInner = Inner
        eInner = Inner
        enInner = Inner
        innerSidedRoutingRestrictionOnly = Inner
        ComponentsOnly = 6
        NonIntersect = 7
        KO_NON_INTERSECT = NonIntersect
    End Enum

    Public RoutingLayerType As RoutingLayers = RoutingLayers.All
    Public Owner As KeepoutOwner = KeepoutOwner.NoOwner

    ''' <summary>Two-letter code of the kind of keep-out, as the lists and the board window use it: CK, CI,
    ''' RK, RI, VK, TK, PK, SK, HK, SM, CG, OO; UG for any other kind.</summary>
    Public ReadOnly Property TypeCode() As String
        Get
            Select Case Type
                Case ComponentType.CompKeepOut
                    Return "CK"
                Case ComponentType.CompKeepIn
                    Return "CI"
                Case ComponentType.RouteKeepOut
                    Return "RK"
                Case ComponentType.RouteKeepIn
                    Return "RI"
                Case ComponentType.ViaKeepOut
                    Return "VK"
                Case ComponentType.TraceKeepOut
                    Return "TK"
                Case ComponentType.TestPointKeepOut
                    Return "PK"
                Case ComponentType.SilkKeepOut
                    Return "SK"
                Case ComponentType.HoleKeepOut
                    Return "HK"
                Case ComponentType.SoldermaskKeepOut
                    Return "SM"
                Case ComponentType.PlacementGroupArea
                    Return "CG"
                Case ComponentType.OtherOutline
                    Return "OO"
                Case Else
                    Return "UG"
            End Select
        End Get
    End Property

    Public Shadows Function CopyOf() As clsKeepout
        Return CType(MyBase.CopyOf(), clsKeepout)
    End Function

    ''' <summary>The routing layers as the IDF files write them: TOP, BOTTOM, BOTH, INNER or ALL.</summary>
    Public Function RoutingLayersAsString() As String
        Select Case RoutingLayerType
            Case RoutingLayers.Top
                Return "TOP"
            Case RoutingLayers.Bottom
                Return "BOTTOM"
            Case RoutingLayers.Both
                Return "BOTH"
            Case RoutingLayers.Inner
                Return "INNER"
            Case RoutingLayers.None
                Return "NONE"
            Case Else
                Return "ALL"
        End Select
    End Function

End Class
