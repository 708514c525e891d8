''' <summary>
''' The problems met while writing a design to a file; a fatal one means the file is unusable.
''' </summary>
Public Class frmSaveErrors
    Inherits frmLoadErrors
End Class
