/*
 * Static helpers used by the serialization code: array appends that grow by reallocation and can
 * stamp a public id field, conversions between objects, XmlNodes and streams through
 * XmlSerializer, a deep copy built on a serialize-then-deserialize round trip, and reflection
 * helpers that set or gather public fields. SetFieldByName relies on ConvertToType, and CopyObject
 * relies on SerializeObject, whose stream it rewinds before reading. No state is kept between
 * calls.
 */
using System;
using System.IO;
using System.Reflection;
using System.Xml;
using System.Xml.Serialization;

namespace EDMD {
    class Common {
        /// <summary>
        /// Adds item only when Array.IndexOf finds no equal element, which uses Equals and so means
        /// reference equality for classes that don't override it. An item already present leaves
        /// the array untouched and returns 0 instead of a length. With the check off, or with a
        /// null array, it falls through to the plain append.
        /// </summary>
        public static int AddItem<T>(ref T[] objects, T item, string idname, bool appendIdWithIdx, bool checkElementExists) {
            if (checkElementExists == false) return AddItem<T>(ref objects, item, idname, appendIdWithIdx);
            if (objects == null) return AddItem<T>(ref objects, item, idname, appendIdWithIdx);
            if (Array.IndexOf(objects, item) == -1) return AddItem<T>(ref objects, item, idname, appendIdWithIdx);
            return 0; // Already in Array, so return 0
        }

        /// <summary>
        /// Grows the array by one and puts item last, returning the new length, or -1 for a null
        /// item. Each call reallocates, so adding n items one by one copies O(n²) elements.
        /// </summary>
        /// <summary>
        /// Adds item last without setting an id; returns the new length.
        /// </summary>
        public static int AddItem<T>(ref T[] objects, T item) {
            return AddItem<T>(ref objects, item, "", false);
        }

        /// <summary>
        /// Adds item last and sets its id to idname (when not empty) followed by its index, so each
        /// id stays unique in the file; returns the new length.
        /// </summary>
        public static int AddItem<T>(ref T[] objects, T item, string idname) {
            return AddItem<T>(ref objects, item, idname, true);
        }

        public static int AddItem<T>(ref T[] objects, T item, string idname, bool appendIdWithIdx) {
            // A null item is rejected before any resize, so the array is left as it was.
            if (item == null) return -1;
            if (objects != null)
                Array.Resize(ref objects, objects.Length + 1);
            else
                Array.Resize(ref objects, 1);
            // The suffix is the length after growing, which is the item's 1-based position:
            // appending to a two-element array with idname "Shape" sets id to "Shape3". The id
            // must be a public field named exactly id that can hold a string. Types without such a
            // field are added unchanged.
            if (idname != "") {
                FieldInfo idField = item.GetType().GetField("id");
                if (idField != null) {
                    if (appendIdWithIdx)
                        idField.SetValue(item, idname + objects.Length.ToString());
                    else
                        idField.SetValue(item, idname);
                }
            }
            objects[objects.Length - 1] = item;
            return objects.Length;
        }
        /// <summary>
        /// Appends srcArray to dstArray in place and returns the new length. When srcArray is null,
        /// dstArray is left alone and 0 is returned, not the existing length.
        /// </summary>
        /// <summary>
        /// Reads a number written with either decimal mark, whatever the current culture.
        /// </summary>
        public static double ParseEitherMark(string value) {
            // Commas become dots before an invariant-culture parse, so "1,5" and "1.5" both give
            // 1.5. A value with grouping marks, such as "1,234.5", becomes "1.234.5", and
            // double.Parse throws FormatException.
            return double.Parse(value.Replace(',', '.'), System.Globalization.CultureInfo.InvariantCulture);
        }
        /// <summary>
        /// A null dstArray counts as empty and is created by Array.Resize. Example: a dst of 3 and
        /// a src of 2 give nextidx 3 and a 5-slot array with src in slots 3 and 4, and the method
        /// returns 5.
        /// </summary>
        public static int AddToArray<T>(T[] srcArray, ref T[] dstArray) {
            int newmemsize = 0;
            int nextidx = 0;
            if (srcArray != null) {
                if (dstArray != null)
                    nextidx = dstArray.Length;
                newmemsize = srcArray.Length + nextidx;
                Array.Resize(ref dstArray, newmemsize);
                Array.Copy(srcArray, 0, dstArray, nextidx, srcArray.Length);
            }
            return newmemsize;
        }
        /// <summary>
        /// The node's root element must match what XmlSerializer expects for T, or Deserialize
        /// throws InvalidOperationException. The as-cast yields null if the result is not a T.
        /// </summary>
        public static T ConvertNode<T>(XmlNode node) where T : class {
            MemoryStream stm = new MemoryStream();
            StreamWriter stw = new StreamWriter(stm);
            stw.Write(node.OuterXml);
            // Flush moves the StreamWriter's buffered text into the stream before it is rewound
            // and read.
            stw.Flush();
            stm.Position = 0;
            XmlSerializer ser = new XmlSerializer(typeof(T));
            return ser.Deserialize(stm) as T;
        }

        public static XmlNode DeserializeObject(object obj) {
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            System.Text.StringBuilder output = new System.Text.StringBuilder();
            XmlWriter w = XmlWriter.Create(output, settings);
            XmlSerializer xser = new XmlSerializer(obj.GetType());
            xser.Serialize(w, obj);
            // Closing the writer flushes its buffered output into the StringBuilder before the
            // text is parsed back.
            w.Close();
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(output.ToString());
            // The element belongs to a new XmlDocument, so another document must call ImportNode
            // before inserting it.
            return doc.DocumentElement;
        }

        public static Stream SerializeObject(object obj) {
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            MemoryStream output = new MemoryStream();
            XmlWriter w = XmlWriter.Create(output, settings);
            XmlSerializer xser = new XmlSerializer(obj.GetType());
            xser.Serialize(w, obj);
            // The stream is returned without rewinding, so callers seek to the start before
            // reading, as CopyObject does.
            return output;
        }

        public static T CopyObject<T>(T obj) {
            T ret = default(T);
            Stream s = SerializeObject(obj);
            if (s != null) {
                s.Seek(0, SeekOrigin.Begin);
                // The runtime type is used, so a derived instance passed as a base T comes back as
                // the derived type.
                XmlSerializer xser = new XmlSerializer(obj.GetType());
                ret = (T)xser.Deserialize(s);
                s.Close();
            }
            return ret;
        }
        /// <summary>
        /// Compares exact types first and then, when checkParents is set, walks the BaseType chain.
        /// Interfaces are never matched. Example: a string tested against typeof(object) gives
        /// false without checkParents and true with it.
        /// </summary>
        public static bool ObjectIsOfType(object o, Type t, bool checkParents) {
            bool retVal = false;
            Type bType = null;
            if (o == null || t == null) return false;
            retVal = (o.GetType() == t);
            if(checkParents)
            {
                bType = o.GetType().BaseType;
                while (!retVal && bType != null) {
                    retVal = (t == bType);
                    bType = bType.BaseType;
                }
            }
            return retVal;
        }
        /// <summary>
        /// Parses the input's ToString() with TryParse, so unlike ParseEitherMark the decimal mark
        /// depends on the current culture. A failed parse, such as "300" for byte, returns null
        /// instead of throwing, and so does any target type other than the six handled here.
        /// </summary>
        public static object ConvertToType(object objIn, Type type) {
            if (objIn == null) return null;
            if (type == typeof(string))
                return objIn.ToString();
            if (type == typeof(int)) {
                int retInt = 0;
                if (int.TryParse(objIn.ToString(), out retInt))
                    return retInt;
            }
            if (type == typeof(long)) {
                long retLong = 0;
                if (long.TryParse(objIn.ToString(), out retLong))
                    return retLong;
            }
            if (type == typeof(byte)) {
                byte retByte = 0;
                if (byte.TryParse(objIn.ToString(), out retByte))
                    return retByte;
            }
            if (type == typeof(double)) {
                double retDbl = 0;
                if (double.TryParse(objIn.ToString(), out retDbl))
                    return retDbl;
            }
            if (type == typeof(bool)) {
                bool retBool = false;
                if (bool.TryParse(objIn.ToString(), out retBool))
                    return retBool;
            }
            return null;
        }
        /// <summary>
        /// Matches public fields by name, ignoring case through ToUpper. The first match whose
        /// value converts is set and returns true. A null conversion keeps the loop going, so false
        /// means that no field matched or none could take the value.
        /// </summary>
        public static bool SetFieldByName(object o, string fieldName, object fieldVal) {
            object val = 0;
            FieldInfo[] fields = o.GetType().GetFields();
            if (fields != null) {
                foreach (FieldInfo fi in fields) {
                    if (fi.Name.ToUpper() == fieldName.ToUpper()) {
                        val = ConvertToType(fieldVal, fi.FieldType);
                        if (val != null) {
                            fi.SetValue(o, val);
                            return true;
                        }
                    }
                }
            }
            return false;
        }
        /// <summary>
        /// Collects the values of public fields whose declared type equals testType exactly. Array
        /// fields are flattened, and the cast to object[] needs reference-type elements. Example:
        /// two Foo[] fields with 2 and 3 elements give a 5-element result. Null means nothing
        /// matched, and a null non-array field adds a null entry.
        /// </summary>
        public static object[] GetObjectsOfType(Type testType, object o) {
            object[] retVal = null;
            FieldInfo[] fields = null;
            int j = 0;
            fields = o.GetType().GetFields();
            if (fields != null) {
                foreach (FieldInfo fi in fields) {
                    if (fi.MemberType == MemberTypes.Field && fi.FieldType == testType) {
                        if (fi.FieldType.IsArray) {
                            object[] os = (object[])fi.GetValue(o);
                            if (os != null) {
                                Array.Resize(ref retVal, j + os.Length);
                                Array.Copy(os, 0, retVal, j, os.Length);
                                j += os.Length;
                            }
                        }
                        else {
                            j++;
                            Array.Resize(ref retVal, j);
                            retVal[j - 1] = fi.GetValue(o);
                        }
                    }
                }
            }
            return retVal;
        }
    }
}
