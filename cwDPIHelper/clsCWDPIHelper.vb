Imports System.Resources
Imports System.Runtime.CompilerServices

<Assembly: InternalsVisibleTo("cwDPIHelper.Tests")>

''' <summary>
''' Kind of image asked for. It decides which sizes of an image are looked for: toolbar and list
''' images come as _20, _32 and _40, menu images are 16 pixels at 96 DPI, and the images of the
''' window caption come as _64, _96 and _128.
''' </summary>
Public Enum enumImageType
    Normal = 0
    Bitmap = Normal
    PNG = Normal
    IMAGE_PNG = Normal
    actAsMnu16x16 = 1
    ICOType = 2
    PNGType = ICOType
End Enum

''' <summary>
''' Gives the image sizes for the screen's DPI and picks, from a resource file, the image whose
''' name carries that size.
''' </summary>
Public Class clsCWDPIHelper

    Private Shared objInstance As clsCWDPIHelper

    ' Sizes that the images come in, with the suffix of their resource names.
    Private Shared ReadOnly ImageSizes() As Integer = {20, 32, 40}
    Private Shared ReadOnly MenuSizes() As Integer = {16, 20, 32, 40}
    Private Shared ReadOnly CaptionSizes() As Integer = {20, 32, 40, 64, 96, 128}

    Private iImageSize As Integer
    Private iSmallIconSize As Integer
    Private iMediumIconSize As Integer
    Private iLargeIconSize As Integer

    Private Sub New(ByVal imageSize As Integer, ByVal smallSize As Integer, ByVal mediumSize As Integer, ByVal largeSize As Integer)
        iImageSize = imageSize
        iSmallIconSize = smallSize
        iMediumIconSize = mediumSize
        iLargeIconSize = largeSize
    End Sub

    ''' <summary>
    ''' Sets the sizes that the CAD host reports: the image size it uses now and its small, medium
    ''' and large icon sizes.
    ''' </summary>
    Public Shared Function CreateInstance(ByVal imageSize As Integer, ByVal smallSize As Integer, ByVal mediumSize As Integer, ByVal largeSize As Integer) As clsCWDPIHelper
        objInstance = New clsCWDPIHelper(imageSize, smallSize, mediumSize, largeSize)
        Return objInstance
    End Function

    ''' <summary>
    ''' The helper set by CreateInstance; without one, a helper for the screen's DPI.
    ''' </summary>
    Public Shared Function Instance() As clsCWDPIHelper
        If objInstance Is Nothing Then
            objInstance = New clsCWDPIHelper(ImageSizeForDpi(ScreenDpi()), ImageSizes(0), ImageSizes(1), ImageSizes(2))
        End If
        Return objInstance
    End Function

    Public ReadOnly Property SmallIconSize() As Integer
        Get
            Return iSmallIconSize
        End Get
    End Property

    Public ReadOnly Property MediumIconSize() As Integer
        Get
            Return iMediumIconSize
        End Get
    End Property

    Public ReadOnly Property LargeIconSize() As Integer
        Get
            Return iLargeIconSize
        End Get
    End Property

    ''' <summary>
    ''' Side of the square toolbar and list images, in pixels: 20, 32 or 40.
    ''' </summary>
    Public Function GetImageSize() As Integer
        Return iImageSize
    End Function

    ''' <summary>
    ''' The image named baseName with the size for the screen's DPI (e.g. "Open" gives "Open_32"
    ''' at 144 DPI). Where that size is missing, the nearest size that exists; where no size
    ''' exists, the image named baseName itself. Nothing when there is none.
    ''' </summary>
    Public Function GetImageResource(ByRef resourceManager As ResourceManager, ByVal baseName As String, Optional ByVal imageType As enumImageType = enumImageType.Normal) As Image
        Dim sizes() As Integer
        Dim target As Integer
        Select Case imageType
            Case enumImageType.actAsMnu16x16
                sizes = MenuSizes
                target = CInt(16 * iImageSize / ImageSizes(0))
            Case enumImageType.ICOType
                sizes = CaptionSizes
                target = CInt(64 * iImageSize / ImageSizes(0))
            Case Else
                sizes = ImageSizes
                target = iImageSize
        End Select

        ' Sizes ordered by their distance from the target; on a tie the larger first.
        Dim ordered As New List(Of Integer)(sizes)
        ordered.Sort(Function(a, b)
                         Dim d As Integer = Math.Abs(a - target).CompareTo(Math.Abs(b - target))
                         If d <> 0 Then Return d
                         Return b.CompareTo(a)
                     End Function)

        Dim obj As Object
        For Each size As Integer In ordered
            obj = GetResource(resourceManager, baseName & SizeSuffix(size))
            If obj IsNot Nothing Then Return ToImage(obj)
        Next
        Return ToImage(GetResource(resourceManager, baseName))
    End Function

    ''' <summary>The same, where the caller says whether the image stands in a menu (16x16).</summary>
    Public Function GetImageResource(ByRef resourceManager As ResourceManager, ByVal baseName As String, ByVal actAsMenu As Boolean) As Image
        Return GetImageResource(resourceManager, baseName, If(actAsMenu, enumImageType.actAsMnu16x16, enumImageType.Normal))
    End Function

    ''' <summary>
    ''' The same, for the resources of a form or control.
    ''' </summary>
    Public Function GetImageResource(ByRef resourceManager As ComponentModel.ComponentResourceManager, ByVal baseName As String, Optional ByVal imageType As enumImageType = enumImageType.Normal) As Image
        Dim rm As ResourceManager = resourceManager
        Return GetImageResource(rm, baseName, imageType)
    End Function

    Private Shared Function SizeSuffix(ByVal size As Integer) As String
        If size = 16 Then Return "_16x16"
        Return "_" & size.ToString()
    End Function

    ' The names are looked up as written and then in any case (callers write "i_cwtosw" for
    ' "I_CWToSW").
    Private Shared Function GetResource(ByVal resourceManager As ResourceManager, ByVal name As String) As Object
        Dim obj As Object = resourceManager.GetObject(name)
        If obj Is Nothing AndAlso Not resourceManager.IgnoreCase Then
            resourceManager.IgnoreCase = True
            Try
                obj = resourceManager.GetObject(name)
            Finally
                resourceManager.IgnoreCase = False
            End Try
        End If
        Return obj
    End Function

    Private Shared Function ToImage(ByVal obj As Object) As Image
        If TypeOf obj Is Icon Then Return CType(obj, Icon).ToBitmap()
        Return TryCast(obj, Image)
    End Function

    ''' <summary>
    ''' The image size nearest to 20 pixels scaled from 96 DPI: 20 up to 125 %, 32 at 150 % and
    ''' 175 %, 40 from 200 %.
    ''' </summary>
    Friend Shared Function ImageSizeForDpi(ByVal dpi As Single) As Integer
        Dim target As Single = ImageSizes(0) * dpi / 96
        Dim best As Integer = ImageSizes(0)
        For Each size As Integer In ImageSizes
            If Math.Abs(size - target) < Math.Abs(best - target) Then best = size
        Next
        Return best
    End Function

    ' Where no display can be asked (no window system), 96 DPI.
    Private Shared Function ScreenDpi() As Single
        Try
            Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
                Return g.DpiX
            End Using
        Catch ex As Exception
            Return 96
        End Try
    End Function

End Class
