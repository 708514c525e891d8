''' <summary>
''' Named string ids of the add-in's commands and messages, passed to clsLanguage.langStr.
''' </summary>
Public Enum importedLanguage As Integer
    LICENSE_FAIL1 = 3201
    LICENSE_FAIL2 = 3202
    CIRCUITWORKS_COMMANDS = 3203
    OPEN_FILE = 3204
    OPEN = 3205
    EXPORT = 3206
    EXPORT_DESC = 3207
    LIBRARY_CW = 3208
    LIBRARY_DESC = 3209
    AUTO_ANNOTATE = 3210
    AUTO_ANNOTATE_DESC = 3211
    OPTIONS = 3212
    OPTIONS_DESC = 3213
    COMPONENT_INFO = 3214
    COMPONENT_INFO_DESC = 3215
    ANNOTATION_FAIL = 3216
    ECADLIB_ERROR = 3217
    OPTIONS_ERROR1 = 3218
End Enum

Partial Public Class clsLanguage
    ''' <summary>
    ''' String ids of the tree's board and hole labels. Constants rather than an Enum, so that
    ''' C# callers pass them to langStr without a cast.
    ''' </summary>
    Public NotInheritable Class EnuActionStrings
        Public Const STRCONSTRevBoardShapeException As Integer = 1222
        Public Const STRCONSTTreeBoardShape As Integer = 941
        Public Const STRCONSTTreeBoardShapeCirc As Integer = 940
        Public Const CONSTHtmlHoleName As Integer = 1571
        Public Const CONSTHtmlNonCircularHoleName As Integer = 3219

        Private Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' String ids of the tree's label-edit messages.
    ''' </summary>
    Public NotInheritable Class StringID
        Public Const IStringConfirmUnusualRefDes As Integer = 1112
        Public Const IStringNameCannotBeEmpty As Integer = 3220

        Private Sub New()
        End Sub
    End Class
End Class
