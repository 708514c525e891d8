/*
 * Holds the EDMD 3.0 XML namespace URIs as compile-time constants, with no state and no selection
 * logic. The values are the same strings that Namespaces.SchemaNo writes for
 * EDMDSchemaVersion.v30. Code can therefore use them directly, including where a constant
 * expression is required, without switching the shared version held by Namespaces.
 */
using System.Windows.Forms;
using Xceed.Zip;
using Xceed.FileSystem;
using CommonWindowsUtilities;
using CwSQLDatabase;
using UDT = cwUDTDEF;
using OptDef = cwOPTDEF;
using CW = CommonWindowsUtilities;
using Language = CommonWindowsUtilities.Language;

namespace EDMD30
{
    public class NamespacesV30
    {
        /// <summary>
        /// idx, xsi and xsd are the same here as in the 2.0 set, and the other members differ from
        /// 2.0 only in the version segment.
        /// </summary>
        public const string idx = "http://www.ptc.com/edmd/1.0/idx";
        public const string ws = "http://www.prostep.org/ecad-mcad/edmd/3.0/ws";
        public const string xsi = "http://www.w3.org/2001/XMLSchema-instance";
        public const string xsd = "http://www.w3.org/2001/XMLSchema";
        public const string administration = "http://www.prostep.org/ecad-mcad/edmd/3.0/administration";
        public const string annotation = "http://www.prostep.org/ecad-mcad/edmd/3.0/annotation";
        public const string computational = "http://www.prostep.org/ecad-mcad/edmd/3.0/computational";
        public const string d2 = "http://www.prostep.org/ecad-mcad/edmd/3.0/geometry.d2";
        public const string external = "http://www.prostep.org/ecad-mcad/edmd/3.0/external";
        public const string foundation = "http://www.prostep.org/ecad-mcad/edmd/3.0/foundation";
        public const string grouping = "http://www.prostep.org/ecad-mcad/edmd/3.0/grouping";
        public const string material = "http://www.prostep.org/ecad-mcad/edmd/3.0/material";
        public const string pdm = "http://www.prostep.org/ecad-mcad/edmd/3.0/pdm";
        public const string prop = "http://www.prostep.org/ecad-mcad/edmd/3.0/property";
        public const string text = "http://www.prostep.org/ecad-mcad/edmd/3.0/text";
    }
}
