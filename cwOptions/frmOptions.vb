' Declares part of a DotNetBar Office 2007-style options form, holding string fields for
' application and CAD system names plus an array of names.
Imports DevComponents.DotNetBar
Imports cwCustomControls
Imports cwEDMDUDT
Imports cwDPIHelper

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmOptions
    Inherits DevComponents.DotNetBar.Office2007Form

    'Required by the Windows Form Designer

    Private AppName As String
    Private ShortAppName As String
    Private CADSystemName As String

    ''' <summary>
    ''' Declared without bounds, so this stays Nothing until an array is assigned.
    ''' </summary>
    Private arrCollabSpaceNames() As String

End Class
