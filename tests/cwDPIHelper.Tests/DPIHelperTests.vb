Imports System.Drawing
Imports System.Resources
Imports cwDPIHelper
Imports Xunit

Public Class DPIHelperTests

    Private Shared Function Images() As ResourceManager
        ' The images come from the test assembly's "Images" resources.
        Return New ResourceManager("cwDPIHelper.Tests.Images", GetType(DPIHelperTests).Assembly)
    End Function

    <Fact>
    Public Sub ImageSizeFollowsTheScreenDpi()
        ' Worked values: 96 and 120 dpi give 20, 144 and 168 give 32, and 192 gives 40.
        Assert.Equal(20, clsCWDPIHelper.ImageSizeForDpi(96))
        Assert.Equal(20, clsCWDPIHelper.ImageSizeForDpi(120))
        Assert.Equal(32, clsCWDPIHelper.ImageSizeForDpi(144))
        Assert.Equal(32, clsCWDPIHelper.ImageSizeForDpi(168))
        Assert.Equal(40, clsCWDPIHelper.ImageSizeForDpi(192))
    End Sub

    <Fact>
    Public Sub GetImageResourcePicksTheSizeForTheDpi()
        Dim rm As ResourceManager = Images()
        ' The first argument selects the wanted size among 20, 32 and 40. The 40 case also finds
        ' the image when the name is lowercase.
        Assert.Equal(20, clsCWDPIHelper.CreateInstance(20, 20, 32, 40).GetImageResource(rm, "Sample").Width)
        Assert.Equal(40, clsCWDPIHelper.CreateInstance(40, 20, 32, 40).GetImageResource(rm, "sample").Width)
    End Sub

    <Fact>
    Public Sub GetImageResourceFallsBackToTheNearestSize()
        Dim rm As ResourceManager = Images()
        ' The wanted size is 32. The nearest stored size is 40, which is 8 away, while 20 is 12
        ' away.
        Dim helper As clsCWDPIHelper = clsCWDPIHelper.CreateInstance(32, 20, 32, 40)
        ' No Sample_32: 40 is nearer than 20.
        Assert.Equal(40, helper.GetImageResource(rm, "Sample").Width)
        ' No size at all: the image under the plain name; none under that either: Nothing.
        Assert.Equal(16, helper.GetImageResource(rm, "Plain").Width)
        ' No resource exists under the name, with or without a size, so the result is Nothing.
        Assert.Null(helper.GetImageResource(rm, "Missing"))
        ' An icon comes back as an image.
        Assert.IsAssignableFrom(Of Image)(helper.GetImageResource(rm, "Glyph"))
    End Sub

    <Fact>
    Public Sub CaptionAndMenuImagesHaveTheirOwnSizes()
        Dim rm As ResourceManager = Images()
        Dim small As clsCWDPIHelper = clsCWDPIHelper.CreateInstance(20, 20, 32, 40)
        ' Caption images ignore the 20 setting: the icon type gives 64, while the normal type
        ' follows the DPI size of 20.
        Assert.Equal(64, small.GetImageResource(rm, "Caption", enumImageType.ICOType).Width)
        Assert.Equal(20, small.GetImageResource(rm, "Caption", enumImageType.Normal).Width)
        ' Menu images are 16 at size 20 and 32 at size 40.
        Assert.Equal(16, small.GetImageResource(rm, "Menu", enumImageType.actAsMnu16x16).Width)
        Dim large As clsCWDPIHelper = clsCWDPIHelper.CreateInstance(40, 20, 32, 40)
        ' At size 40 the PNG caption is 128, twice the 64 of the small helper's icon.
        Assert.Equal(128, large.GetImageResource(rm, "Caption", enumImageType.PNGType).Width)
        Assert.Equal(32, large.GetImageResource(rm, "Menu", enumImageType.actAsMnu16x16).Width)
    End Sub

End Class
