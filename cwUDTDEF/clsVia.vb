''' <summary>A via between layers: its position (Xpos, Ypos), its pads and its drilled barrel.</summary>
<Serializable>
Public Class clsVia
    Inherits clsBaseComponent

    ''' <summary>The drilled barrel of the via as a via of its own: a copy holding only the vertical padstack
    ''' extrusions (with BarrelOnly False, hole extrusions too). Nothing when the via has none.</summary>
    Public Function GetViaHole(ByVal BarrelOnly As Boolean) As clsVia
        Dim objHole As clsVia = Nothing
        For Each objExtrusion As clsExtrusion In Shape.Extrusions
            If objExtrusion Is Nothing Then Continue For
            If objExtrusion.ExtrudeType = clsExtrusion.enmExtrudeType.PadstackVertical OrElse
               (Not BarrelOnly AndAlso objExtrusion.ExtrudeType = clsExtrusion.enmExtrudeType.Hole) Then
                If objHole Is Nothing Then
                    objHole = CopyOf()
                    objHole.Shape.Extrusions = New clsExtrusion() {}
                End If
                objHole.Shape.AddExistingExtrusion(objExtrusion.Copy())
            End If
        Next
        Return objHole
    End Function

    Public Shadows Function CopyOf() As clsVia
        Return CType(MyBase.CopyOf(), clsVia)
    End Function

End Class
