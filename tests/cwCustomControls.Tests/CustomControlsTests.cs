/*
 * Drives two custom controls without showing them: the crumb bar builds the crumbs for a folder
 * and gives the path back, and the property grid returns delimited text it was filled with, split
 * by whatever delimiters are asked for.
 */
using System.IO;
using cwCustomControls;
using Xunit;

public class CustomControlsTests
{
    [Fact]
    public void CrumbBarBuildsThePathOfAFolder()
    {
        // The folder sits under a GUID-named parent, so the finally block can delete the whole
        // tree the test made.
        string folder = Path.Combine(Path.GetTempPath(), "cwcrumb" + System.Guid.NewGuid().ToString("N"), "sub");
        Directory.CreateDirectory(folder);
        try
        {
            using (var bar = new ctlCWCrumbBar())
            {
                // Before any path is built, the selection is the empty string.
                Assert.Equal("", bar.SelectedFolder());
                bar.BuildCrumbPath(folder);
                Assert.Equal(folder, bar.SelectedFolder());
            }
        }
        finally
        {
            Directory.Delete(Path.GetDirectoryName(folder), true);
        }
    }

    [Fact]
    public void PropertyGridGivesBackTheDelimitedStringItWasFilledWith()
    {
        using (var grid = new ctlCustomProperties())
        {
            grid.ClearColumns();
            grid.PopulateTableColumnsByDelimitedString("Property:0,Name:1,Value:1", ",");
            // Rows split on the pipe and cells on the comma; reading back with tab and CRLF gives
            // the same cells in the same order.
            grid.PopulateTableByDelimitedString("Height,H,10|Mass,M,2", ",", "|");
            Assert.Equal("Height\tH\t10\r\nMass\tM\t2", grid.GetDelimitedStringFromContents("\t", "\r\n"));

            // A short row is padded with empty cells up to the column count.
            grid.PopulateTableByDelimitedString("Colour", ",", "|");
            // Refilling replaces the earlier rows, so only the padded row comes back.
            Assert.Equal("Colour,,", grid.GetDelimitedStringFromContents(",", "|"));
        }
    }
}
