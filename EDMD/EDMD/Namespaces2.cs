/*
 * Maps each schema namespace name to one of two parallel sets of URI constants, chosen by one
 * static schema number. Each switching property reads mSchemaNo on every access, so the value set
 * last decides what every caller gets. The number must therefore be set before XML that uses these
 * namespaces is read or written. Changing it midway would mix URIs from both sets in one document.
 */
namespace EDMD {
    public class Namespaces2 {
        /// <summary>
        /// These are the first set, returned by the switching properties while mSchemaNo is 1.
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
        /// idx has a single URI and no switching property, so it reads the same whatever the schema
        /// number.
        /// </summary>
        public const string idx = "http://www.ptc.com/edmd/1.0/idx";
        public const string text1 = "http://www.prostep.org/ecad-mcad/edmd/1.2/text";
        /// <summary>
        /// These are the second set, returned for any schema number other than 1, including 0 or
        /// negative values.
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

        /// <summary>
        /// It is public and static, so it is shared across the whole process and can be written
        /// directly as well as through SchemaNo. No range check is made on it.
        /// </summary>
        public static int mSchemaNo = 1;

        /// <summary>
        /// Example: with SchemaNo set to 2, text returns text2 and ws returns ws2. With the default
        /// of 1 they return text1 and ws1.
        /// </summary>
        public static string text {
            get {
                if (mSchemaNo == 1)
                    return text1;
                else
                    return text2;
            }
        }
        /// <summary>
        /// The setter accepts any integer, but the getters only tell 1 apart from everything else.
        /// </summary>
        public static int SchemaNo {
            set { mSchemaNo = value; }
            get { return mSchemaNo; }
        }

        public static string ws {
            get {
                if (mSchemaNo == 1)
                    return ws1;
                else
                    return ws2;
            }
        }
        /// <summary>
        /// The switch has only a default branch, so xsi and xsd give the same URI for every schema
        /// number, matching the identical xsi1/xsi2 and xsd1/xsd2 pairs.
        /// </summary>
        public static string xsi {
            get {
                switch (mSchemaNo) {
                    default:
                        return "http://www.w3.org/2001/XMLSchema-instance";
                }
            }
        }
        /// <summary>
        /// Like xsi, this property ignores mSchemaNo entirely.
        /// </summary>
        public static string xsd {
            get {
                switch (mSchemaNo) {
                    default:
                        return "http://www.w3.org/2001/XMLSchema";
                }
            }
        }
        public static string administration {
            get {
                if (mSchemaNo == 1)
                    return administration1;
                else
                    return administration2;
            }
        }
        public static string annotation {
            get {
                if (mSchemaNo == 1)
                    return annotation1;
                else
                    return annotation2;
            }
        }
        public static string computational {
            get {
                if (mSchemaNo == 1)
                    return computational1;
                else
                    return computational2;
            }
        }
        public static string d2 {
            get {
                if (mSchemaNo == 1)
                    return d21;
                else
                    return d22;
            }
        }
        public static string external {
            get {
                if (mSchemaNo == 1)
                    return external1;
                else
                    return external2;
            }
        }
        public static string foundation {
            get {
                if (mSchemaNo == 1)
                    return foundation1;
                else
                    return foundation2;
            }
        }
        public static string grouping {
            get {
                if (mSchemaNo == 1)
                    return grouping1;
                else
                    return grouping2;
            }
        }
        public static string material {
            get {
                if (mSchemaNo == 1)
                    return material1;
                else
                    return material2;
            }
        }
        public static string pdm {
            get {
                if (mSchemaNo == 1)
                    return pdm1;
                else
                    return pdm2;
            }
        }
        public static string prop {
            get {
                if (mSchemaNo == 1)
                    return prop1;
                else
                    return prop2;
            }
        }
    }
}
