''' <summary>The hole features of a CAD model, plated and non-plated, as the export lists them.</summary>
<Serializable>
Public Class clsHolesList
    Public listPlatedHoles As New List(Of clsHolesInfo)
    Public listNonPlatedHoles As New List(Of clsHolesInfo)
End Class
