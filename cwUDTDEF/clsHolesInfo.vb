''' <summary>A hole feature of the CAD model as the export lists it: its names, whether it is
''' exported, and the point that highlights it.</summary>
<Serializable>
Public Class clsHolesInfo
    Public SWFeatureName As String = ""
    Public CircuitWorksFeatureName As String = ""
    Public userDefinedName As String = ""
    Public include As Boolean = True
    Public hilightPtX As Double
    Public hilightPtY As Double
    Public hilightPtZ As Double
    ''' <summary>Owner, kind and associated part the hole is exported with.</summary>
    Public HoleOwner As clsHole.enmHoleOwner
    Public HoleType As clsHole.enmHoleType
    Public AssociatedPart As String = ""
End Class
