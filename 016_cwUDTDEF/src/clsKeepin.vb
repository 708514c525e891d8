''' <summary>A keep-in: an area that entities of its kind must stay within (kept like a keep-out).</summary>
Public Class clsKeepin
    Inherits clsKeepout
End Class
