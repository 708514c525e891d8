/*
 * Supplies the XML namespace URIs for each EDMD schema version, plus a lookup that reads string
 * labels off enum members. Namespaces keeps one static current version, and setting SchemaNo
 * rewrites every URI field from one case. Its properties only return those fields, so every reader
 * sees the version last set. SwapVersion moves that version between v20, v30 and a version the
 * caller passes. Namespaces2 picks between two fixed sets by an integer of its own. NamespacesV20
 * and NamespacesV30 are constant sets that no state changes.
 */
using System;
using System.Reflection;

namespace LORRELIO {
    /// <summary>
    /// Attribute carrying one string on an enum field; EDMDSchemaVersion uses it to label each
    /// member with its version text, and StringEnum reads it back.
    /// </summary>
    public class StringValue : System.Attribute {
        private string _value;

        public StringValue(string value) {
            _value = value;
        }

        public string Value {
            get { return _value; }
        }

    }

    public static class StringEnum {
        /// <summary>
        /// Finds the enum field by the name ToString gives and returns the first StringValue on it,
        /// or null when it has none. For aliased members ToString may give any of the names that
        /// share a value, so all aliases of a value carry the same label. For example, SC_2 equals
        /// v12, may print as v12 or as another alias, and every one of those fields yields "1.2".
        /// </summary>
        public static string GetStringValue(Enum value) {
            string output = null;
            Type type = value.GetType();


            //Look for our 'StringValue' attribute

            //in the field's custom attributes
            FieldInfo fi = type.GetField(value.ToString());
            StringValue[] attrs = fi.GetCustomAttributes(typeof(StringValue), false) as StringValue[];
            // When several labels are present, only the first is used.
            if (attrs.Length > 0) {
                output = attrs[0].Value;
            }

            return output;
        }

    }



    /// <summary>
    /// Instances hold no state of their own. The EDMD attributes create one only to pass to
    /// GetValue, which ignores the instance for these static properties.
    /// </summary>
    public class Namespaces {
        // Names of the namespace properties below, for the EDMDType/EDMDElement attributes.
        public const string NS_EXTERNAL = "external";
        /// <summary>
        /// Each constant must match a property name below exactly, since GetProperty matches names
        /// case-sensitively.
        /// </summary>
        public const string NS_FOUNDATION = "foundation";
        public const string NS_PDM = "pdm";
        public const string NS_PROP = "prop";


        /// <summary>
        /// v12, v20 and v30 take the values 0, 1 and 2. Every other member is an alias equal to one
        /// of them, so it compares equal to that member and selects the same URI set in SchemaNo.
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
            [StringValue("3.0")]
            V3_0 = v30,
            /// <summary>
            /// V32, IDX_3_0, SC_2 and VERSION_4 all equal v12, so setting any of them loads the v12
            /// URIs, and their label is "1.2".
            /// </summary>
            [StringValue("1.2")]
            V32 = v12,
            [StringValue("1.2")]
            IDX_3_0 = v12,
            [StringValue("1.2")]
            SC_2 = v12,
            [StringValue("1.2")]
            VERSION_4 = v12
        }


        /// <summary>
        /// Re-applies the current version, which rewrites the URI fields with the values they
        /// already hold. The static nSpace field of each EDMD attribute type triggers this once per
        /// type.
        /// </summary>
        public Namespaces() {
            SchemaNo = mSchemaNo;
        }

        /// <summary>
        /// From v20 it moves to v30 and ignores the argument. From v30 both branches assign the
        /// argument, so it moves to version, which is v12 when omitted. From v12 it does nothing.
        /// Example: starting at v20, two calls with no argument go v20 to v30 to v12, and further
        /// calls stay at v12.
        /// </summary>
        public static void SwapVersion(EDMDSchemaVersion version = EDMDSchemaVersion.v12)
        {
            if (mSchemaNo == EDMDSchemaVersion.v20)
            {
                SchemaNo = EDMDSchemaVersion.v30;
            }
            else if (mSchemaNo == EDMDSchemaVersion.v30)
            {
                // Passing v20 gives the same result as any other argument, because the else branch
                // also assigns v20.
                if (version != EDMDSchemaVersion.v20)
                {
                    SchemaNo = version;
                }
                else { SchemaNo = EDMDSchemaVersion.v20; }
            }
        }

        /// <summary>
        /// The process-wide current version. Static initializers run in textual order, so it and
        /// the URI fields below start with the v12 values and agree before SchemaNo is ever set.
        /// </summary>
        static EDMDSchemaVersion mSchemaNo = EDMDSchemaVersion.v12;
        /// <summary>
        /// idx, xsi and xsd hold the same strings in every case of the setter, so only the other
        /// twelve fields change with the version.
        /// </summary>
        static string midx = "http://www.ptc.com/edmd/1.0/idx";
        static string mws = "http://www.prostep.org/edmd/1.2.0/ws";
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
        /// Unlike the other v12 values here, text uses the longer path form, matching the v12 case
        /// of the setter and Namespaces2.text2.
        /// </summary>
        static string mtext = "http://www.prostep.org/ecad-mcad/edmd/1.2.0/text";

        /// <summary>
        /// This getter and the ones below only return their field, so the result depends on
        /// SchemaNo at the moment of the call. An EDMD attribute keeps the string it read when it
        /// was built, and a later version change does not alter it.
        /// </summary>
        public static string idx
        {
            get { return midx; }
        }
        public static string text
        {
            get { return mtext; }
        }

        public static EDMDSchemaVersion mPrevSchemaNo = EDMDSchemaVersion.v12;
        /// <summary>
        /// The setter stores the version first and then overwrites all fifteen URI fields from a
        /// single case. An alias lands in the case of the member it equals. A cast value that
        /// matches no case, such as 5, is stored but leaves the previous URIs in place.
        /// </summary>
        public static EDMDSchemaVersion SchemaNo
        {
            get { return mSchemaNo; }
            set
            {
                mSchemaNo = value;
                switch (mSchemaNo)
                {
                    // These strings repeat the field initializers, so setting v12 again restores
                    // the startup values exactly.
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
                    // The v20 and v30 cases load the same strings as NamespacesV20 and
                    // NamespacesV30, constant for constant.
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
    /// <summary>
    /// Independent of Namespaces, so changing either class's SchemaNo never affects the other. The
    /// integer chooses between the constants ending in 1 and those ending in 2.
    /// </summary>
    public class Namespaces2 {

        /// <summary>
        /// The public field and the property set the same value with no range check. It starts at
        /// 1, so set 1 is returned until something changes it.
        /// </summary>
        public static int mSchemaNo = 1;
        public static int SchemaNo
        {
            get { return mSchemaNo; }
            set { mSchemaNo = value; }
        }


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
        /// One idx constant serves both sets. It is the same URI as Namespaces.idx and is read
        /// directly, with no getter.
        /// </summary>
        public const string idx = "http://www.ptc.com/edmd/1.0/idx";
        public const string text1 = "http://www.prostep.org/ecad-mcad/edmd/1.2/text";

        /// <summary>
        /// Set 2 is chosen for any value other than 1, including 0, 2 and negatives. Its entries
        /// equal the v12 strings in Namespaces.
        /// </summary>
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
        public const string text2 = "http://www.prostep.org/ecad-mcad/edmd/1.2.0/text";
        public static string text {
            // Example: SchemaNo 1 gives text1, while SchemaNo 2 gives text2, the same string
            // Namespaces.text returns under v12.
            get { if (mSchemaNo == 1) { return text1; } else { return text2; } }
        }
        public static string ws {
            get { if (mSchemaNo == 1) { return ws1; } else { return ws2; } }
        }
        public static string xsi {
            // The switch has only a default branch, so xsi and xsd always return the set 1
            // strings, which equal those of set 2.
            get { switch (mSchemaNo) { default: return xsi1; } }
        }

        public static string xsd {
            get { switch (mSchemaNo) { default: return xsd1; } }
        }

        public static string administration {
            get { if (mSchemaNo == 1) { return administration1; } else { return administration2; } }
        }
        public static string annotation {
            get { if (mSchemaNo == 1) { return annotation1; } else { return annotation2; } }
        }
        public static string computational {
            get { if (mSchemaNo == 1) { return computational1; } else { return computational2; } }
        }
        public static string d2 {
            get { if (mSchemaNo == 1) { return d21; } else { return d22; } }
        }
        public static string external {
            get { if (mSchemaNo == 1) { return external1; } else { return external2; } }
        }
        public static string foundation {
            get { if (mSchemaNo == 1) { return foundation1; } else { return foundation2; } }
        }
        public static string grouping {
            get { if (mSchemaNo == 1) { return grouping1; } else { return grouping2; } }
        }
        public static string material {
            get { if (mSchemaNo == 1) { return material1; } else { return material2; } }
        }
        public static string pdm {
            get { if (mSchemaNo == 1) { return pdm1; } else { return pdm2; } }
        }
        public static string prop {
            get { if (mSchemaNo == 1) { return prop1; } else { return prop2; } }
        }
    }
    /// <summary>
    /// Being const, these values can appear directly in attribute arguments, which Namespaces'
    /// properties cannot. No SchemaNo setting ever changes them.
    /// </summary>
    public class NamespacesV20 {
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
    /// Same layout as NamespacesV20 with the 3.0 segment in each versioned URI. idx, xsi and xsd
    /// are identical across every set in this file.
    /// </summary>
    public class NamespacesV30 {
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
