''' <summary>A keep-in: an area that entities of its kind must stay within (kept like a keep-out).</summary>
<Serializable>
Public Class clsKeepin
    Inherits clsKeepout
End Class
