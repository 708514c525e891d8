/*
 * Supplies the XML namespace URIs for an exchange format in several schema versions. Namespaces
 * keeps one process-wide set of URI strings in static fields and rewrites them all whenever its
 * SchemaNo setter runs. Callers must therefore set SchemaNo or call SwapVersion before reading
 * idx, ws, foundation and the other getters, and every reader sees the same set until the next
 * switch. Namespaces2 holds two constant sets and picks one on each read from an integer flag, so
 * nothing is copied when it switches. NamespacesV20 and NamespacesV30 are fixed constant sets that
 * match what Namespaces switches to for v20 and v30.
 */
namespace EDMD3X
{

    /// <summary>
    /// The constructor is the only instance member, and it exists for its side effect on the shared
    /// static state. An instance carries no state of its own.
    /// </summary>
    public class Namespaces
    {
        /// <summary>
        /// Reassigning SchemaNo to its own current value re-runs the setter, which rewrites every
        /// URI field for that version. Creating an instance therefore refreshes the strings without
        /// changing the version.
        /// </summary>
        public Namespaces()
        {
            //Needed to get the displayed properties to repaint & compare correctly.
            SchemaNo = mSchemaNo;
        }

        /// <summary>
        /// Only v12, v20 and v30 have distinct underlying values. Each later member is an alias of
        /// one of them, so comparisons and the switch in SchemaNo treat an alias exactly like its
        /// target.
        /// </summary>
        public enum EDMDSchemaVersion
        {
            [StringValue("1.2")]
            v12,
            [StringValue("2.0")]
           v20,
            [StringValue("3.0")]
            v30,
            // Other spellings used by the files.
            [StringValue("2.0")]
            X_2_1 = v20,
            /// <summary>
            /// These aliases share a value with v12 or v20, so parsing one of these names yields
            /// that value. Converting such a value back to a name may give any of the names that
            /// share it, because .NET does not fix which one is returned. Each alias carries the
            /// same StringValue tag as its target.
            /// </summary>
            [StringValue("2.0")]
            V32 = v20,
            [StringValue("1.2")]
            IDX32 = v12,
            [StringValue("1.2")]
            IDX3_4x = v12,
            [StringValue("1.2")]
            Version_3_0_0 = v12,
            [StringValue("1.2")]
            version1 = v12,
        }

        /// <summary>
        /// Starts at v12, and the URI field initializers below hold the v12 strings. Reads made
        /// before any switch therefore already give a consistent v12 set.
        /// </summary>
        static private EDMDSchemaVersion mSchemaNo = EDMDSchemaVersion.v12;
        // '/ <summary>
        // '/ Forces an update of the schema numbers that store whether we are dealing with
        // '/ ..v1.2, v2.0 or v3.0
        // '/ </summary>
        static public void SwapVersion(EDMDSchemaVersion version = EDMDSchemaVersion.v12)
        {
            // From v20 it always moves to v30, whatever version is passed.
            if (mSchemaNo == EDMDSchemaVersion.v20)
            {
                SchemaNo = EDMDSchemaVersion.v30;
            }
            else
            {
                // From v30 it moves to the passed version, and both inner branches end there,
                // since passing v20 also ends at v20. From v12, or from a value outside these
                // three, nothing changes. For example, two calls with no argument starting at v20
                // give v30 and then v12 (the default), and a third call leaves v12 in place.
                if (mSchemaNo == EDMDSchemaVersion.v30)
                {
                    if (version != EDMDSchemaVersion.v20)
                    {
                        SchemaNo = version;
                    }
                    else
                    {
                        SchemaNo = EDMDSchemaVersion.v20;
                    }
                }
            }
        }

        /// <summary>
        /// These initial values are the same strings the v12 case writes. Every SchemaNo set
        /// overwrites them in place.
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
        private static string mtext = "http://www.prostep.org/ecad-mcad/edmd/1.2.0/text";


        public static EDMDSchemaVersion mPrevSchemaNo = EDMDSchemaVersion.v12;

        /// <summary>
        /// The getter only returns the stored version. Apart from the initializers, the setter is
        /// the single place the URI fields change.
        /// </summary>
        public static EDMDSchemaVersion SchemaNo
        {
            get
            {
                return mSchemaNo;
            }
            set
            {
                // The field is stored before the switch. A value none of the cases matches, such
                // as an integer cast to the enum, therefore changes SchemaNo while the URI strings
                // stay as the previous version left them.
                mSchemaNo = value;
                // Aliases such as IDX32 or V32 land in the v12 or v20 case because they share
                // those values. idx, xsi and xsd get the same strings in every case, while ws and
                // the eleven domain URIs carry the version in their path.
                switch (mSchemaNo)
                {
                    // Restores exactly the initial field values, so switching back to v12 after
                    // v20 or v30 leaves no strings from the other versions.
                    case EDMDSchemaVersion.v12:
                        midx = "http://www.ptc.com/edmd/1.0/idx";
                        mws = "http://www.prostep.org/edmd/1.2.0/ws";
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

                    // Writes the same strings that NamespacesV20 holds as constants.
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
                    // Writes the same strings that NamespacesV30 holds as constants.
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
        /// Read-only view of the backing field. For idx all three versions give the same string, so
        /// the result does not depend on the last SchemaNo set.
        /// </summary>
        public static string idx
        {
            get
            {
                return midx;
            }
        }

        /// <summary>
        /// Like the getters below, this returns whatever the last SchemaNo set left in the backing
        /// field. A caller that caches the result keeps the old version's URI after a switch.
        /// </summary>
        public static string ws
        {
            get
            {
                return mws;
            }
        }

        /// <summary>
        /// Gives the same string in every version.
        /// </summary>
        public static string xsi
        {
            get
            {
                return mxsi;
            }
        }

        /// <summary>
        /// Gives the same string in every version.
        /// </summary>
        public static string xsd
        {
            get
            {
                return mxsd;
            }
        }

        public static string administration
        {
            get
            {
                return madministration;
            }
        }

        public static string annotation
        {
            get
            {
                return mannotation;
            }
        }

        public static string computational
        {
            get
            {
                return mcomputational;
            }
        }

        public static string d2
        {
            get
            {
                return md2;
            }
        }

        public static string external
        {
            get
            {
                return mexternal;
            }
        }

        public static string foundation
        {
            get
            {
                return mfoundation;
            }
        }

        public static string grouping
        {
            get
            {
                return mgrouping;
            }
        }

        public static string material
        {
            get
            {
                return mmaterial;
            }
        }

        public static string pdm
        {
            get
            {
                return mpdm;
            }
        }

        public static string prop
        {
            get
            {
                return mprop;
            }
        }

        public static string text
        {
            get
            {
                return mtext;
            }
        }
    }

    /// <summary>
    /// Keeps two constant URI sets and selects between them on every read from an integer. Unlike
    /// in Namespaces, nothing is copied when the version changes, and a new value takes effect for
    /// the next read.
    /// </summary>
    public class Namespaces2
    {
        /// <summary>
        /// Public, and also reachable through SchemaNo. A value of 1 selects the constants ending
        /// in 1; any other value, including 0 or a negative number, selects those ending in 2.
        /// </summary>
        public static int mSchemaNo = 1;

        /// <summary>
        /// This set uses the ecad-mcad path with a 1.2 segment.
        /// </summary>
        public const string ws1 = "http://www.prostep.org/ecad-mcad/edmd/1.2/ws";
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
        /// idx has no second variant, so it is a plain constant rather than a switching getter.
        /// </summary>
        public const string idx = "http://www.ptc.com/edmd/1.0/idx";
        public const string text1 = "http://www.prostep.org/ecad-mcad/edmd/1.2/text";

        //V2
        public const string ws2 = "http://www.prostep.org/edmd/1.2.0/ws";
        /// <summary>
        /// Together with ws2 above, this set matches, string for string, the URIs that Namespaces
        /// uses for v12.
        /// </summary>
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
        public const string text2 = "http://www.prostep.org/ecad-mcad/edmd/1.2.0/text";

        /// <summary>
        /// Each getter below follows the same rule: it returns the 1 constant when mSchemaNo is
        /// exactly 1, and the 2 constant otherwise.
        /// </summary>
        public static string text
        {
            get
            {
                if (mSchemaNo == 1) return text1;
                return text2;
            }
        }

        /// <summary>
        /// Any integer is accepted and stored unchanged. Only the value 1 is told apart by the
        /// getters.
        /// </summary>
        public static int SchemaNo
        {
            get
            {
                return mSchemaNo;
            }
            set
            {
                mSchemaNo = value;
            }
        }
        public static string ws
        {
            get
            {
                if (mSchemaNo == 1) return ws1;
                return ws2;
            }
        }

        /// <summary>
        /// Both constants are the same string, so the flag does not affect the result here.
        /// </summary>
        public static string xsi
        {
            get
            {
                if (mSchemaNo == 1) return xsi1;
                return xsi2;
            }
        }

        /// <summary>
        /// Both constants are the same string, so the flag does not affect the result here.
        /// </summary>
        public static string xsd
        {
            get
            {
                if (mSchemaNo == 1) return xsd1;
                return xsd2;
            }
        }

        public static string administration
        {
            get
            {
                if (mSchemaNo == 1) return administration1;
                return administration2;
            }
        }
        public static string annotation
        {
            get
            {
                if (mSchemaNo == 1) return annotation1;
                return annotation2;
            }
        }
        public static string computational
        {
            get
            {
                if (mSchemaNo == 1) return computational1;
                return computational2;
            }
        }

        public static string d2
        {
            get
            {
                if (mSchemaNo == 1) return d21;
                return d22;
            }
        }

        public static string external
        {
            get
            {
                if (mSchemaNo == 1) return external1;
                return external2;
            }
        }

        public static string foundation
        {
            get
            {
                if (mSchemaNo == 1) return foundation1;
                return foundation2;
            }
        }
        public static string grouping
        {
            get
            {
                if (mSchemaNo == 1) return grouping1;
                return grouping2;
            }
        }

        public static string material
        {
            get
            {
                if (mSchemaNo == 1) return material1;
                return material2;
            }
        }

        public static string pdm
        {
            get
            {
                if (mSchemaNo == 1) return pdm1;
                return pdm2;
            }
        }

        public static string prop
        {
            get
            {
                if (mSchemaNo == 1) return prop1;
                return prop2;
            }
        }


    }

    /// <summary>
    /// Compile-time constants for v20. As const values they are copied into calling code at build
    /// time and do not follow Namespaces.SchemaNo.
    /// </summary>
    public class NamespacesV20
    {
        public const string idx = "http://www.ptc.com/edmd/1.0/idx";

        public const string ws = "http://www.prostep.org/ecad-mcad/edmd/2.0/ws";
        public const string xsi = "http://www.w3.org/2001/XMLSchema-instance";
        public const string xsd = "http://www.w3.org/2001/XMLSchema";
        public const string administration = "http://www.prostep.org/ecad-mcad/edmd/2.0/administration";
        public const string annotation = "http://www.prostep.org/ecad-mcad/edmd/2.0/annotation";
        public const string computational = "http://www.prostep.org/ecad-mcad/edmd/2.0/computational";
        public const string d2 = "http://www.prostep.org/ecad-mcad/edmd/2.0/geometry.d2";
        public const string external = "http://www.prostep.org/ecad-mcad/edmd/2.0/external";
        public const string foundation = "http://www.prostep.org/ecad-mcad/edmd/2.0/foundation";
        public const string grouping = "http://www.prostep.org/ecad-mcad/edmd/2.0/grouping";
        public const string material = "http://www.prostep.org/ecad-mcad/edmd/2.0/material";
        public const string pdm = "http://www.prostep.org/ecad-mcad/edmd/2.0/pdm";
        public const string prop = "http://www.prostep.org/ecad-mcad/edmd/2.0/property";
        public const string text = "http://www.prostep.org/ecad-mcad/edmd/2.0/text";
    }

    /// <summary>
    /// Same layout as NamespacesV20, with 3.0 in each versioned path. idx, xsi and xsd match the
    /// other sets.
    /// </summary>
    public class NamespacesV30
    {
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
