/*
 * Keeps a single set of XML namespace URIs for the EDMD schema and switches them together when the
 * schema version changes. All state is static, so a version set through the SchemaNo property,
 * SwapVersion or the constructor applies to every later reader of the URI properties in the
 * process. The SchemaNo setter is the only code that rewrites the URI fields after start-up, and
 * the read-only properties just return those fields. The field initializers describe the same
 * default state as the v12 branch of the setter.
 */
namespace EDMD {
    /// <summary>
    /// Holds the current namespace URIs for the selected schema version in static fields. The
    /// SchemaNo setter rewrites them all at once, so every reader sees the change.
    /// </summary>
    public class Namespaces {
        /// <summary>
        /// v12, v20 and v30 take the implicit values 0, 1 and 2. The aliases below are assigned
        /// those same values, so at run time an alias cannot be told apart from its base member,
        /// and comparisons or switch cases on the base member also catch it.
        /// </summary>
        public enum EDMDSchemaVersion {
            [StringValue("1.2")]
            v12,
            [StringValue("2.0")]
            v20,
            [StringValue("3.0")]
            v30,
            // No version given: nothing version-specific (process instruction) is written.
            NotSpecified = -1,
            // Other spellings used by the files.
            [StringValue("2.0")]
            Version2 = v20,
            /// <summary>
            /// Equal to v30, so the setter gives it the 3.0 URIs.
            /// </summary>
            [StringValue("3.0")]
            EDMD30 = v30,
            /// <summary>
            /// Equal to v12, so it selects the 1.2.0 URIs even though its name differs.
            /// </summary>
            [StringValue("1.2")]
            EDMD52 = v12,
            [StringValue("1.2")]
            v5 = v12,
            [StringValue("1.2")]
            ISO10303_442_2_Edition_1 = v12
        }
        /// <summary>
        /// Starts at v12 so that the initial field values below and the current version agree
        /// before anything sets SchemaNo.
        /// </summary>
        private static EDMDSchemaVersion mSchemaNo = EDMDSchemaVersion.v12;

        /// <summary>
        /// The same idx URI is written by every branch of the setter, so it never changes with the
        /// version.
        /// </summary>
        static string midx = "http://www.ptc.com/edmd/1.0/idx";
        /// <summary>
        /// These initial values must match the v12 case in the SchemaNo setter, since both describe
        /// the default version.
        /// </summary>
        static string mtext = "http://www.prostep.org/ecad-mcad/edmd/1.2.0/text";
        /// <summary>
        /// Each of these fields keeps its initial value until SchemaNo is assigned a value that one
        /// of the three switch cases handles.
        /// </summary>
        static string mws = "http://www.prostep.org/edmd/1.2.0/ws";
        /// <summary>
        /// The standard W3C schema-instance namespace, which is identical in every version.
        /// </summary>
        static string mxsi = "http://www.w3.org/2001/XMLSchema-instance";
        static string mxsd = "http://www.w3.org/2001/XMLSchema";
        static string madministration = "http://www.prostep.org/edmd/1.2.0/administration";
        static string mannotation = "http://www.prostep.org/edmd/1.2.0/annotation";
        static string mcomputational = "http://www.prostep.org/edmd/1.2.0/computational";
        static string md2 = "http://www.prostep.org/edmd/1.2.0/geometry.d2";
        static string mexternal = "http://www.prostep.org/edmd/1.2.0/external";
        static string mfoundation = "http://www.prostep.org/edmd/1.2.0/foundation";
        static string mgrouping = "http://www.prostep.org/edmd/1.2.0/grouping";
        static string mmaterial = "http://www.prostep.org/edmd/1.2.0/material";
        static string mpdm = "http://www.prostep.org/edmd/1.2.0/pdm";
        static string mprop = "http://www.prostep.org/edmd/1.2.0/property";
        /// <summary>
        /// Constructing an instance re-applies the current version, which only rewrites the same
        /// URIs.
        /// </summary>
        public Namespaces() {
            // Assigning through the property rather than the field runs the setter's switch.
            SchemaNo = Namespaces.mSchemaNo;
        }
        public static EDMDSchemaVersion mPrevSchemaNo = EDMDSchemaVersion.v12;
        /// <summary>
        /// Toggles between v20 and v30. From v30, any argument other than v20 becomes the new
        /// version, so the default moves to v12. From v12 the call does nothing, and version is
        /// ignored.
        /// </summary>
        public static void SwapVersion(EDMDSchemaVersion version=EDMDSchemaVersion.v12) {
            // Tests the backing field directly, so an alias of v20 or v30 behaves like its base
            // member. Any other version, including NotSpecified, matches neither test and leaves
            // everything unchanged.
            if(mSchemaNo==EDMDSchemaVersion.v20)
                SchemaNo = EDMDSchemaVersion.v30;
            else if(mSchemaNo == EDMDSchemaVersion.v30) {
                // Both branches end up assigning the argument as the new version. For example,
                // from v30, SwapVersion() sets v12, SwapVersion(v20) sets v20 and SwapVersion(v30)
                // keeps v30. SwapVersion(NotSpecified) stores -1 but leaves the 3.0 URIs in place.
                if (version != EDMDSchemaVersion.v20)
                    SchemaNo=version;
                else
                    SchemaNo = EDMDSchemaVersion.v20;
            }
        }
        /// <summary>
        /// These URI properties have getters only, so the sole way to change what they return is to
        /// set SchemaNo.
        /// </summary>
        public static string idx {
            get { return midx; }
        }
        public static string text {
            get { return mtext; }
        }

        /// <summary>
        /// Setting the version replaces every URI field together. A value outside the three enum
        /// members leaves the previous URIs in place while mSchemaNo changes.
        /// </summary>
        public static EDMDSchemaVersion SchemaNo {
            get { return mSchemaNo; }
            set {
                // The field is stored before the switch, so SchemaNo reports the new value even
                // when no case matches.
                mSchemaNo = value;
                // No default case exists, so NotSpecified (-1) or any undefined cast value leaves
                // the previous version's URIs in place.
                switch (mSchemaNo) {
                    // For v12, text keeps the "ecad-mcad" path while the other namespaces use
                    // "edmd/1.2.0".
                    case EDMDSchemaVersion.v12:
                        // These assignments repeat the field initializers, so switching back to
                        // v12 after v20 or v30 restores the start-up state.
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
                    // For v20, every prostep namespace, including text, moves under the
                    // ecad-mcad/edmd/2.0 path, while idx, xsi and xsd keep their fixed values.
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
                    // Same layout as v20, with 3.0 in place of 2.0 in each path.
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
        /// Like the other getters, this returns whatever the most recent handled SchemaNo
        /// assignment stored, so its value depends on the order of version changes.
        /// </summary>
        public static string ws {
            get { return mws; }
        }
        public static string xsi {
            get { return mxsi; }
        }
        public static string xsd {
            get { return mxsd; }
        }
        public static string administration {
            get { return madministration; }
        }
        public static string annotation {
            get { return mannotation; }
        }
        public static string computational {
            get { return mcomputational; }
        }
        public static string d2 {
            get { return md2; }
        }
        public static string external {
            get { return mexternal; }
        }
        public static string foundation {
            get { return mfoundation; }
        }
        public static string grouping {
            get { return mgrouping; }
        }
        public static string material {
            get { return mmaterial; }
        }
        public static string pdm {
            get { return mpdm; }
        }
        public static string prop {
            get { return mprop; }
        }
    }
}
