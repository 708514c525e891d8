''' <summary>Folders of the installed product.</summary>
Public Class clsPathInfo

    Public Class tProductPaths
    End Class

End Class

''' <summary>Holds the platform sign-in of the running session.</summary>
Public Class clsAuthenticateAPI
End Class

''' <summary>Option definitions shared by the CAD functions.</summary>
Public Class clsCWOptDef
End Class
