<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("cwLibrary.Tests")>

''' <summary>
''' Values shared by the library's forms.
''' </summary>
Public Module cwGlobals

    ''' <summary>
    ''' CAD system of a library component (its CadSystem column): 1 is the CAD host's own part (as
    ''' frmImportPart stores those), 0 is unknown; a part named in an imported text file is a third
    ''' party's.
    ''' </summary>
    Public Enum CADSystem
        THIRDPARTY = 2
    End Enum

End Module
