/*
 * Supplies the XML namespace URIs used for EDMD documents through two independent schemes, both
 * held in process-wide static state. Namespaces keeps one URI per prefix in private static fields.
 * Writing SchemaNo overwrites all of those fields with the set for the chosen EDMDSchemaVersion,
 * and every static getter then returns the new value to all callers. SwapVersion picks a new
 * version from the current one and applies it through SchemaNo. Namespaces2 keeps no URI state: it
 * stores two constant sets, and each getter picks one by comparing its own integer mSchemaNo with
 * 1, so changing one class's version never affects the other.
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
    public class Namespaces
    {
        /// <summary>
        /// Schema versions known to the Namespaces setter. Each member carries a StringValue
        /// attribute with its version text, and only these three members have a case in the
        /// SchemaNo switch.
        /// </summary>
        public enum EDMDSchemaVersion
        {
            [StringValue("1.2")]
            v12,
            [StringValue("2.0")]
            v20,
            [StringValue("3.0")]
            v30,
        }
        
        /// <summary>
        /// Current version behind SchemaNo. It starts at v12, which matches the initial values of
        /// the fields below, so the getters return a consistent v12 set before SchemaNo is ever
        /// assigned.
        /// </summary>
        private static EDMDSchemaVersion mSchemaNo = EDMDSchemaVersion.v12;
        /// <summary>
        /// These fields start with the same strings that the v12 case of the SchemaNo setter
        /// writes. If one is edited here, the matching line in that case must change too, or reads
        /// before and after an assignment of v12 will give different URIs.
        /// </summary>
        private static string midx = "http://www.ptc.com/edmd/1.0/idx";

        private static string mws = "http://www.prostep.org/edmd/1.2.0/ws";


        private static string mxsi = "http://www.w3.org/2001/XMLSchema-instance";


        private static string mxsd = "http://www.w3.org/2001/XMLSchema";


        private static string madministration = "http://www.prostep.org/edmd/1.2.0/administration";


        private static string mannotation = "http://www.prostep.org/edmd/1.2.0/annotation";


        private static string mcomputational = "http://www.prostep.org/edmd/1.2.0/computational";


        private static string md2 = "http://www.prostep.org/edmd/1.2.0/geometry.d2";


        private static string mexternal = "http://www.prostep.org/edmd/1.2.0/external";


        private static string mfoundation = "http://www.prostep.org/edmd/1.2.0/foundation";


        private static string mgrouping = "http://www.prostep.org/edmd/1.2.0/grouping";


        private static string mmaterial = "http://www.prostep.org/edmd/1.2.0/material";


        private static string mpdm = "http://www.prostep.org/edmd/1.2.0/pdm";


        private static string mprop = "http://www.prostep.org/edmd/1.2.0/property";


        /// <summary>
        /// The v12 text URI carries the ecad-mcad path segment while the other v12 URIs do not, and
        /// the setter's v12 case keeps that same value.
        /// </summary>
        private static string mtext = "http://www.prostep.org/ecad-mcad/edmd/1.2.0/text";

        /// <summary>
        /// Public, separate from mSchemaNo and defaulting to v12; neither SchemaNo nor SwapVersion
        /// reads or writes it.
        /// </summary>
        public static EDMDSchemaVersion mPrevSchemaNo = EDMDSchemaVersion.v12;

        /// <summary>
        /// Assigns the current version back through the SchemaNo setter, which rewrites every
        /// static URI field with the set for that version. The instance holds no state of its own,
        /// so constructing one only refreshes the shared fields.
        /// </summary>
        public Namespaces()
        {
            SchemaNo = mSchemaNo;
        }

        /// <summary>
        /// Chooses the next version from the current one, not only from the argument. From v20 it
        /// always goes to v30 and ignores version. From v30 it goes to version, because both
        /// branches of the inner test assign that value: SwapVersion() yields v12 and
        /// SwapVersion(v20) yields v20. From v12 nothing happens, so SwapVersion(v30) while at v12
        /// leaves v12 in place. Every change goes through SchemaNo, so the URI fields follow it.
        /// </summary>
        public static void SwapVersion(EDMDSchemaVersion version = EDMDSchemaVersion.v12)
        {
            if (mSchemaNo == EDMDSchemaVersion.v20)
            {
                SchemaNo = EDMDSchemaVersion.v30;
                return;
            }
            if (mSchemaNo == EDMDSchemaVersion.v30)
            {
                if (version != EDMDSchemaVersion.v20)
                    SchemaNo = version;
                else
                    SchemaNo = EDMDSchemaVersion.v20;
            }
        }

        /// <summary>
        /// idx is the same string in every case of the SchemaNo setter, so it does not change with
        /// the version.
        /// </summary>
        public static string idx
        {
            get { return midx; }
        }

        /// <summary>
        /// Returns the text URI for the version last set through SchemaNo, or the v12 initial value
        /// if SchemaNo has never been set.
        /// </summary>
        public static string text
        {
            get { return mtext; }
        }

        /// <summary>
        /// The setter stores the version first and then overwrites all fifteen URI fields in one
        /// switch, so every getter reflects the new version once the assignment returns.
        /// </summary>
        public static EDMDSchemaVersion SchemaNo
        {
            get { return mSchemaNo; }
            set
            {
                mSchemaNo = value;
                // An integer cast to EDMDSchemaVersion outside the three members matches no case.
                // mSchemaNo takes the value, but every URI field keeps the previous version's
                // string, and SwapVersion then does nothing for that value.
                switch (mSchemaNo)
                {
                    // For v12 the prefixes use the 1.2.0 path form without the ecad-mcad segment.
                    // These are the same strings as Namespaces2's second constant set.
                    case EDMDSchemaVersion.v12:

                        midx = "http://www.ptc.com/edmd/1.0/idx";

                        mws = "http://www.prostep.org/edmd/1.2.0/ws";
                        // xsi and xsd are the standard XML Schema instance and schema namespaces,
                        // identical in all three cases.
                        mxsi = "http://www.w3.org/2001/XMLSchema-instance";
                        mxsd = "http://www.w3.org/2001/XMLSchema";
                        madministration = "http://www.prostep.org/edmd/1.2.0/administration";
                        mannotation = "http://www.prostep.org/edmd/1.2.0/annotation";
                        mcomputational = "http://www.prostep.org/edmd/1.2.0/computational";
                        md2 = "http://www.prostep.org/edmd/1.2.0/geometry.d2";
                        mexternal = "http://www.prostep.org/edmd/1.2.0/external";
                        mfoundation = "http://www.prostep.org/edmd/1.2.0/foundation";
                        mgrouping = "http://www.prostep.org/edmd/1.2.0/grouping";
                        mmaterial = "http://www.prostep.org/edmd/1.2.0/material";
                        mpdm = "http://www.prostep.org/edmd/1.2.0/pdm";
                        mprop = "http://www.prostep.org/edmd/1.2.0/property";
                        mtext = "http://www.prostep.org/ecad-mcad/edmd/1.2.0/text";
                        break;

                    // v20 and v30 differ only in the version segment of the ecad-mcad paths. These
                    // values equal the constants in NamespacesV20.
                    case EDMDSchemaVersion.v20:
                        midx = "http://www.ptc.com/edmd/1.0/idx";

                        mws = "http://www.prostep.org/ecad-mcad/edmd/2.0/ws";
                        mxsi = "http://www.w3.org/2001/XMLSchema-instance";
                        mxsd = "http://www.w3.org/2001/XMLSchema";
                        madministration = "http://www.prostep.org/ecad-mcad/edmd/2.0/administration";
                        mannotation = "http://www.prostep.org/ecad-mcad/edmd/2.0/annotation";
                        mcomputational = "http://www.prostep.org/ecad-mcad/edmd/2.0/computational";
                        md2 = "http://www.prostep.org/ecad-mcad/edmd/2.0/geometry.d2";
                        mexternal = "http://www.prostep.org/ecad-mcad/edmd/2.0/external";
                        mfoundation = "http://www.prostep.org/ecad-mcad/edmd/2.0/foundation";
                        mgrouping = "http://www.prostep.org/ecad-mcad/edmd/2.0/grouping";
                        mmaterial = "http://www.prostep.org/ecad-mcad/edmd/2.0/material";
                        mpdm = "http://www.prostep.org/ecad-mcad/edmd/2.0/pdm";
                        mprop = "http://www.prostep.org/ecad-mcad/edmd/2.0/property";
                        mtext = "http://www.prostep.org/ecad-mcad/edmd/2.0/text";
                        break;

                    // These values equal the constants in NamespacesV30.
                    case EDMDSchemaVersion.v30:
                        midx = "http://www.ptc.com/edmd/1.0/idx";

                        mws = "http://www.prostep.org/ecad-mcad/edmd/3.0/ws";
                        mxsi = "http://www.w3.org/2001/XMLSchema-instance";
                        mxsd = "http://www.w3.org/2001/XMLSchema";
                        madministration = "http://www.prostep.org/ecad-mcad/edmd/3.0/administration";
                        mannotation = "http://www.prostep.org/ecad-mcad/edmd/3.0/annotation";
                        mcomputational = "http://www.prostep.org/ecad-mcad/edmd/3.0/computational";
                        md2 = "http://www.prostep.org/ecad-mcad/edmd/3.0/geometry.d2";
                        mexternal = "http://www.prostep.org/ecad-mcad/edmd/3.0/external";
                        mfoundation = "http://www.prostep.org/ecad-mcad/edmd/3.0/foundation";
                        mgrouping = "http://www.prostep.org/ecad-mcad/edmd/3.0/grouping";
                        mmaterial = "http://www.prostep.org/ecad-mcad/edmd/3.0/material";
                        mpdm = "http://www.prostep.org/ecad-mcad/edmd/3.0/pdm";
                        mprop = "http://www.prostep.org/ecad-mcad/edmd/3.0/property";
                        mtext = "http://www.prostep.org/ecad-mcad/edmd/3.0/text";
                        break;
                }

            }
        }

        /// <summary>
        /// Like the other getters below, this returns the field exactly as SchemaNo last wrote it,
        /// with no lookup of its own.
        /// </summary>
        public static string ws
        {
            get { return mws; }
        }

        public static string xsi
        {
            get { return mxsi; }
        }

        public static string xsd
        {
            get { return mxsd; }
        }

        public static string administration
        {
            get { return madministration; }
        }

        public static string annotation
        {
            get { return mannotation; }
        }

        public static string computational
        {
            get { return mcomputational; }
        }

        public static string d2
        {
            get { return md2; }
        }

        public static string external
        {
            get { return mexternal; }
        }

        public static string foundation
        {
            get { return mfoundation; }
        }

        public static string grouping
        {
            get { return mgrouping; }
        }

        public static string material
        {
            get { return mmaterial; }
        }

        public static string pdm
        {
            get { return mpdm; }
        }

        public static string prop
        {
            get { return mprop; }
        }
    }


    /// <summary>
    /// Holds two fixed URI sets as constants and selects between them on every read using its own
    /// integer mSchemaNo, independent of Namespaces.SchemaNo. Set 1 uses ecad-mcad 1.2 paths, and
    /// set 2 uses the 1.2.0 paths that Namespaces writes for v12.
    /// </summary>
    public class Namespaces2
    {
        public const string ws1 = "http://www.prostep.org/ecad-mcad/edmd/1.2/ws";
        /// <summary>
        /// xsi1 and xsi2 are the same string, as are xsd1 and xsd2, so those getters return the
        /// same value whichever set is chosen.
        /// </summary>
        public const string xsi1 = "http://www.w3.org/2001/XMLSchema-instance";
        public const string xsd1 = "http://www.w3.org/2001/XMLSchema";
        public const string administration1 = "http://www.prostep.org/ecad-mcad/edmd/1.2/administration";
        public const string annotation1 = "http://www.prostep.org/ecad-mcad/edmd/1.2/annotation";
        public const string computational1 = "http://www.prostep.org/ecad-mcad/edmd/1.2/computational";
        public const string d21 = "http://www.prostep.org/ecad-mcad/edmd/1.2/geometry.d2";
        public const string external1 = "http://www.prostep.org/ecad-mcad/edmd/1.2/external";
        public const string foundation1 = "http://www.prostep.org/ecad-mcad/edmd/1.2/foundation";
        public const string grouping1 = "http://www.prostep.org/ecad-mcad/edmd/1.2/grouping";
        public const string material1 = "http://www.prostep.org/ecad-mcad/edmd/1.2/material";
        public const string pdm1 = "http://www.prostep.org/ecad-mcad/edmd/1.2/pdm";
        public const string prop1 = "http://www.prostep.org/ecad-mcad/edmd/1.2/property";
        /// <summary>
        /// idx is the only constant with no numbered pair and no selecting getter, so callers read
        /// it directly.
        /// </summary>
        public const string idx = "http://www.ptc.com/edmd/1.0/idx";
        public const string text1 = "http://www.prostep.org/ecad-mcad/edmd/1.2/text";

        public const string ws2 = "http://www.prostep.org/edmd/1.2.0/ws";
        public const string xsi2 = "http://www.w3.org/2001/XMLSchema-instance";
        public const string xsd2 = "http://www.w3.org/2001/XMLSchema";
        public const string administration2 = "http://www.prostep.org/edmd/1.2.0/administration";
        public const string annotation2 = "http://www.prostep.org/edmd/1.2.0/annotation";
        public const string computational2 = "http://www.prostep.org/edmd/1.2.0/computational";
        public const string d22 = "http://www.prostep.org/edmd/1.2.0/geometry.d2";
        public const string external2 = "http://www.prostep.org/edmd/1.2.0/external"; 
        public const string foundation2 = "http://www.prostep.org/edmd/1.2.0/foundation";
        public const string grouping2 = "http://www.prostep.org/edmd/1.2.0/grouping";
        public const string material2 = "http://www.prostep.org/edmd/1.2.0/material";
        public const string pdm2 = "http://www.prostep.org/edmd/1.2.0/pdm";
        public const string prop2 = "http://www.prostep.org/edmd/1.2.0/property";
        /// <summary>
        /// text2 keeps the ecad-mcad segment, like the v12 text URI in Namespaces, unlike the rest
        /// of set 2.
        /// </summary>
        public const string text2 = "http://www.prostep.org/ecad-mcad/edmd/1.2.0/text";

        /// <summary>
        /// Selector for the getters below: exactly 1 picks set 1, and every other value, including
        /// 0, 2 or negative numbers, picks set 2. It is public, so it can be written directly as
        /// well as through SchemaNo.
        /// </summary>
        public static int mSchemaNo = 1;


        /// <summary>
        /// Empty, because all members are static and an instance carries nothing.
        /// </summary>
        public Namespaces2()
        {
        }

        public static string text
        {
            // Example: with mSchemaNo at 1 this returns text1, and with 2 or 3 it returns text2.
            get { if (mSchemaNo == 1) return text1; else return text2; }
        }

        /// <summary>
        /// The setter stores any integer without checking it and triggers no other change, because
        /// the getters decide at each read.
        /// </summary>
        public static int SchemaNo
        {
            get { return mSchemaNo; }
            set { mSchemaNo = value; }
        }

        public static string ws
        {
            get { if (mSchemaNo == 1) return ws1; else return ws2; }
        }

        public static string xsi
        {
            get { if (mSchemaNo == 1) return xsi1; else return xsi2; }
        }

        public static string xsd
        {
            get { if (mSchemaNo == 1) return xsd1; else return xsd2; }
        }

        public static string administration
        {
            get { if (mSchemaNo == 1) return administration1; else return administration2; }
        }

        public static string annotation
        {
            get { if (mSchemaNo == 1) return annotation1; else return annotation2; }
        }

        public static string computational 
        {
            get { if (mSchemaNo == 1) return computational1; else return computational2; }
        }

        public static string d2
        {
            get { if (mSchemaNo == 1) return d21; else return d22; }
        }

        public static string external
        {
            get { if (mSchemaNo == 1) return external1; else return external2; }
        }

        public static string foundation
        {
            get { if (mSchemaNo == 1) return foundation1; else return foundation2; }
        }

        public static string grouping
        {
            get { if (mSchemaNo == 1) return grouping1; else return grouping2; }
        }

        public static string material
        {
            get { if (mSchemaNo == 1) return material1; else return material2; }
        }

        public static string pdm
        {
            get { if (mSchemaNo == 1) return pdm1; else return pdm2; }
        }

        public static string prop
        {
            get { if (mSchemaNo == 1) return prop1; else return prop2; }
        }
    }
}
