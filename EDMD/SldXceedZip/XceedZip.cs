/*
 * Holds a single constant string for use with the Xceed Zip library.
 */
using Xceed.Zip;

namespace SldXceedZip
{
    public class XceedZip 
    {
        public const string licenseKey = "<XCEED_ZIP_LICENSE_KEY>";
    }
}
