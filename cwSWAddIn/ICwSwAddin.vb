Imports SolidWorks.Interop.sldworks

''' <summary>
''' The add-in's programmatic interface: batch builds and annotation from another program.
''' </summary>
Public Interface ICwSwAddin
    ReadOnly Property SwApp As SldWorks
    ReadOnly Property CmdMgr As ICommandManager
    Function ProcessECADFiles(ByVal swAppIn As Object, ByVal ecadFolderList As String, ByVal logFileName As String, ByVal isAPI As Boolean) As Boolean
    Function AnnotateAssembly(ByVal PrimaryAnno As String, ByVal SecondaryAnno As String, ByVal Delimiter As Integer, ByVal AnnotateTop As Boolean) As Boolean
    Function DeleteAnnotations() As Boolean
    Sub CancelAnnotations()
End Interface
