/*
 * Loads and saves an EDMD exchange as XML through XmlSerializer, using the SendInformation wrapper
 * as the document root for schema v12 and the bare EDMDDataSet for every other version. Loading
 * first detects the schema version from the first line that contains a version path segment and
 * stores it in the shared static Namespaces.SchemaNo. It may then rewrite the file on disk
 * (CorrectAllegroFile) or hand it to LoadFromProE before deserializing, and if a dataset fails to
 * deserialize it retries once after swapping the /2.0/ and /3.0/ segments in the text. Saving sets
 * Namespaces.SchemaNo to the requested version before reading the namespace URIs for the prefix
 * map, then writes indented XML, zipped when an IDZ target is chosen.
 */
using System;
using System.Collections;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Serialization;
using System.Collections.Generic;
using System.Linq;
using EDMD;

namespace EDMD3X
{
	/// <summary>
	/// Root-Tag eines EDMD-Datenaustauschs.
	/// Hier werden auch die Daten geladen und gespeichert (mit (De-)Serialisierung).
	/// </summary>
	[EDMDRoot("ws")]
	public class SendInformation
	{
		/// <summary>
		/// Creates an empty DataSet up front, so callers can fill DataSet or call Save without
		/// checking it for null.
		/// </summary>
		public SendInformation()
		{
			this.DataSet = new EDMD3X.EDMDDataSet();
		}

        /// <summary>
        /// public variable
        /// </summary>
        [EDMDElement("foundation")]
		public EDMDDataSet DataSet;

        /// <summary>
        /// sucht alle Namespace-Definitions der Klasse.
        /// </summary>
        public string[] GetAllNamespaces(object obj)
        {
            // Stays null when the type carries no XmlTypeAttribute, so callers get null rather
            // than an empty array.
            string[] nodeNamespace = null;

            // GetCustomAttributes(true) also returns inherited attributes, but the exact type
            // comparison below skips subclasses of XmlTypeAttribute; each match grows the array by
            // one, e.g. two matches give length 2.
            foreach (object att in obj.GetType().GetCustomAttributes(true))
            {
                if (typeof(XmlTypeAttribute) == att.GetType())
                {
                    Array.Resize(ref nodeNamespace, (nodeNamespace == null ? 0 : nodeNamespace.Length) + 1);
                    nodeNamespace[nodeNamespace.Length - 1] = ((XmlTypeAttribute)att).Namespace;
                }
            }
            return nodeNamespace;
        }

        /// <summary>
        /// Builds the prefix map for the other schema version: v20 maps to v30, and any other
        /// value, v12 included, maps to v20. It does this by flipping the global SchemaNo, reading
        /// the Namespaces URIs, then restoring the old value.
        /// </summary>
        private XmlSerializerNamespaces GetAlternativeNamespace(XmlSerializerNamespaces ns)
        {
	        XmlSerializerNamespaces n = new XmlSerializerNamespaces();
            // Remembered so the global SchemaNo can be put back once the alternative URIs have
            // been read.
            Namespaces.EDMDSchemaVersion oldSchemaVersion = Namespaces.SchemaNo;
            if (oldSchemaVersion == Namespaces.EDMDSchemaVersion.v20)
                Namespaces.SchemaNo = Namespaces.EDMDSchemaVersion.v30;
            else
                Namespaces.SchemaNo = Namespaces.EDMDSchemaVersion.v20;

            // Each Namespaces member is read while SchemaNo holds the flipped version.
            n.Add("administration", Namespaces.administration);
            n.Add("annotation", Namespaces.annotation);
            n.Add("computational", Namespaces.computational);
            n.Add("external", Namespaces.external);
            n.Add("foundation", Namespaces.foundation);
            n.Add("d2", Namespaces.d2);
            n.Add("grouping", Namespaces.grouping);
            n.Add("material", Namespaces.material);
            n.Add("pdm", Namespaces.pdm);
            n.Add("property", Namespaces.prop);
            n.Add("text", Namespaces.text);
            n.Add("ws", Namespaces.ws);
            n.Add("xsi", Namespaces.xsi);
            n.Add("xsd", Namespaces.xsd);
            n.Add("idx", Namespaces.idx);

            // Restored before returning, so callers see SchemaNo unchanged.
            Namespaces.SchemaNo = oldSchemaVersion;
	        return n;
        }

        //save with default namespaces
        public bool Save(string FilenameIn, Namespaces.EDMDSchemaVersion version, bool ignoreOptions)
        {
            // The v12 default: serialize the whole SendInformation; for other versions this is
            // swapped for DataSet further down.
            object o = this;
            // fn becomes the entry name inside the zip and ln the zip file path; both are used
            // only on the IDZ branch.
            string fn = "";
            string ln = "";
            try
            {
                XmlSerializerNamespaces ns = new XmlSerializerNamespaces();
                // Must come before the prefix map is built, because the Namespaces URIs are read
                // after this assignment; the value also stays set after Save returns.
                Namespaces.SchemaNo = version;
                ns.Add("administration", Namespaces.administration);
                ns.Add("annotation", Namespaces.annotation);
                ns.Add("computational", Namespaces.computational);
                ns.Add("external", Namespaces.external);
                ns.Add("foundation", Namespaces.foundation);
                ns.Add("d2", Namespaces.d2);
                ns.Add("grouping", Namespaces.grouping);
                ns.Add("material", Namespaces.material);
                ns.Add("pdm", Namespaces.pdm);
                ns.Add("property", Namespaces.prop);
                ns.Add("text", Namespaces.text);
                ns.Add("ws", Namespaces.ws);
                ns.Add("xsi", Namespaces.xsi);
                ns.Add("xsd", Namespaces.xsd);
                ns.Add("idx", Namespaces.idx);


                // The target is either the file itself or a MemoryStream whose content is zipped
                // after serialization.
                Stream fs = null;
                if (ignoreOptions)
                {
                    // With ignoreOptions the extension alone decides, case-insensitively via
                    // ToUpper. For example, "out\board.idz" gives a MemoryStream, the entry name
                    // "board.idx" and the zip path "out\board.idz".
                    if (!FilenameIn.ToUpper().EndsWith("IDZ"))
                        fs = new FileStream(FilenameIn, System.IO.FileMode.Create);
                    else
                    {
                        fs = new MemoryStream();

                        if (ln == "")
                        {
                            ln = FilenameIn;
                        }
                        // Only the bare name plus ".idx" is used, so the entry carries no
                        // directory.
                        fn = Path.GetFileNameWithoutExtension(FilenameIn) + ".idx";
                    }
                }
                else
                {
                    // Without ignoreOptions, EDMDMain.SaveAsIDZ picks the format, and the zip path
                    // comes from EDMDMain.GetFilenameFromOptions.
                    if (!EDMDMain.SaveAsIDZ())
                        fs = new FileStream(FilenameIn, System.IO.FileMode.Create);
                    else
                    {
                        fs = new MemoryStream();

                        if (ln == "")
                        {
                            ln = EDMDMain.GetFilenameFromOptions(FilenameIn);
                        }
                        fn = Path.GetFileNameWithoutExtension(FilenameIn) + ".idx";
                    }

                }



                StreamWriter sw = new StreamWriter(fs);
                XmlTextWriter xmltw = new XmlTextWriter(sw);
                xmltw.Formatting = Formatting.Indented;
                // Passing false writes an XML declaration with standalone="no".
                xmltw.WriteStartDocument(false);


                // Every version except v12 writes the EDMDDataSet as the document root.
                if (version != Namespaces.EDMDSchemaVersion.v12)
                    o = this.DataSet;

                XmlSerializer xmls = new XmlSerializer(o.GetType());
                try
                {
                    xmls.Serialize(xmltw, o, ns);

                }
                catch
                {
                    //try replacing namespaces
                    XmlAttributeOverrides xao = new XmlAttributeOverrides();
                    // Retry path: an override puts the root element into the foundation namespace
                    // of the current SchemaNo, and serialization runs again with the same prefix
                    // map.
                    XmlRootAttribute r = new XmlRootAttribute();
                    XmlAttributes at = new XmlAttributes();
                    r.Namespace = Namespaces.foundation;
                    at.XmlRoot = r;
                    xao.Add(o.GetType(), at);

                    xmls = new XmlSerializer(o.GetType(), xao);
                    xmls.Serialize(xmltw, o, ns);
                }

                // Only the IDZ branch uses a MemoryStream, so only that case is zipped; this runs
                // before sw.Close, which also closes the underlying stream.
                if (fs.GetType() == typeof(MemoryStream))
                {
                    Zip.CreateZipFromStream(fn, ln, true, fs);
                }
                sw.Close();
            }
            catch (Exception ex)
            {
                // Every failure, including opening the file, is reported in a message box and
                // returned as false rather than rethrown.
                MessageBox.Show("Save error: " + ex.ToString());
                return false;
            }
            return true;
        }

        /// <summary>
        /// Replaces each foundation:UserProperty element whose xsi:type is
        /// property:EDMDUserAnyProperty with a foundation:UserProperty2 element in the same
        /// namespace. Only the inner XML is copied, so the original's attributes, xsi:type
        /// included, are not carried over.
        /// </summary>
        public static void RemoveUnsupportedNodes(XmlDocument xmlD)
        {
            // Matches are collected first because removing nodes while walking the live
            // XmlNodeList would change the list mid-loop.
            ArrayList al = new ArrayList();
            XmlNode x = null;
            // GetElementsByTagName compares the qualified name, so the match depends on the
            // literal "foundation" prefix.
            XmlNodeList xnl = xmlD.GetElementsByTagName("foundation:UserProperty");
            if (xnl != null)
            {
                foreach (XmlNode xn in xnl)
                {
                    if (xn.Attributes["xsi:type"] != null && xn.Attributes["xsi:type"].Value == "property:EDMDUserAnyProperty")
                    {
                        al.Add(xn);
                    }
                }
                foreach (XmlNode xn in al)
                {
                    XmlNode parentX = xn.ParentNode;
                    x = xmlD.CreateNode(xn.NodeType, "foundation:UserProperty2", xn.NamespaceURI);
                    x.InnerXml = xn.InnerXml;
                    parentX.RemoveChild(xn);
                    // The replacement is appended as the last child, so its position among its
                    // siblings can change.
                    parentX.AppendChild(x);
                }
            }
        }

        /// <summary>
        /// For each known prefix declared on n, maps the old URI to the current Namespaces URI and
        /// overwrites the declaration; Hashtable.Add throws if two prefixes declare the same old
        /// URI.
        /// </summary>
        private static Hashtable GetAndReplaceNamespaces(XmlNode n)
        {
            Hashtable ht = new Hashtable();
            if (n != null)
            {
                if (n.Attributes.GetNamedItem("xmlns:ws") != null)
                {
                    ht.Add(n.Attributes["xmlns:ws"].Value, Namespaces.ws);
                    n.Attributes["xmlns:ws"].Value = Namespaces.ws;
                }
                if (n.Attributes.GetNamedItem("xmlns:xsi") != null)
                {
                    ht.Add(n.Attributes["xmlns:xsi"].Value, Namespaces.xsi);
                    n.Attributes["xmlns:xsi"].Value = Namespaces.xsi;
                }
                if (n.Attributes.GetNamedItem("xmlns:xsd") != null)
                {
                    ht.Add(n.Attributes["xmlns:xsd"].Value, Namespaces.xsd);
                    n.Attributes["xmlns:xsd"].Value = Namespaces.xsd;
                }
                if (n.Attributes.GetNamedItem("xmlns:administration") != null)
                {
                    ht.Add(n.Attributes["xmlns:administration"].Value, Namespaces.administration);
                    n.Attributes["xmlns:administration"].Value = Namespaces.administration;
                }
                if (n.Attributes.GetNamedItem("xmlns:annotation") != null)
                {
                    ht.Add(n.Attributes["xmlns:annotation"].Value, Namespaces.annotation);
                    n.Attributes["xmlns:annotation"].Value = Namespaces.annotation;
                }
                if (n.Attributes.GetNamedItem("xmlns:computational") != null)
                {
                    ht.Add(n.Attributes["xmlns:computational"].Value, Namespaces.computational);
                    n.Attributes["xmlns:computational"].Value = Namespaces.computational;
                }
                if (n.Attributes.GetNamedItem("xmlns:d2") != null)
                {
                    ht.Add(n.Attributes["xmlns:d2"].Value, Namespaces.d2);
                    n.Attributes["xmlns:d2"].Value = Namespaces.d2;
                }
                if (n.Attributes.GetNamedItem("xmlns:external") != null)
                {
                    ht.Add(n.Attributes["xmlns:external"].Value, Namespaces.external);
                    n.Attributes["xmlns:external"].Value = Namespaces.external;
                }
                if (n.Attributes.GetNamedItem("xmlns:foundation") != null)
                {
                    ht.Add(n.Attributes["xmlns:foundation"].Value, Namespaces.foundation);
                    n.Attributes["xmlns:foundation"].Value = Namespaces.foundation;
                }
                if (n.Attributes.GetNamedItem("xmlns:grouping") != null)
                {
                    ht.Add(n.Attributes["xmlns:grouping"].Value, Namespaces.grouping);
                    n.Attributes["xmlns:grouping"].Value = Namespaces.grouping;
                }
                if (n.Attributes.GetNamedItem("xmlns:material") != null)
                {
                    ht.Add(n.Attributes["xmlns:material"].Value, Namespaces.material);
                    n.Attributes["xmlns:material"].Value = Namespaces.material;
                }
                if (n.Attributes.GetNamedItem("xmlns:pdm") != null)
                {
                    ht.Add(n.Attributes["xmlns:pdm"].Value, Namespaces.pdm);
                    n.Attributes["xmlns:pdm"].Value = Namespaces.pdm;
                }
                if (n.Attributes.GetNamedItem("xmlns:property") != null)
                {
                    ht.Add(n.Attributes["xmlns:property"].Value, Namespaces.prop);
                    n.Attributes["xmlns:property"].Value = Namespaces.prop;
                }
                if (n.Attributes.GetNamedItem("xmlns:text") != null)
                {
                    ht.Add(n.Attributes["xmlns:text"].Value, Namespaces.text);
                    n.Attributes["xmlns:text"].Value = Namespaces.text;
                }

                // The recursive pass then strips every xmlns attribute from n and its descendants,
                // including the declarations just rewritten.
                ReplaceNodeNamespace(n, ht);
            }
            return ht;
        }


        /// <summary>
        /// Reads lines up to the first one containing className and returns whether that same line
        /// also contains the Namespaces2 administration URI. It returns false when no line contains
        /// className.
        /// </summary>
        public static bool IsProEFile(string FilenameIn, string className)
        {
            StreamReader sr = new StreamReader(FilenameIn);
            bool bfound = false;
            bool bp = false;
            string line = "";

            while (!sr.EndOfStream && !bfound)
            {
                line = sr.ReadLine();

                if (line != "")
                {
                    if (line.Contains(className))
                    {
                        bp = line.Contains(Namespaces2.administration);
                        bfound = true;
                    }
                }
            }
            sr.Close();
            sr.Dispose();
            return bp;
        }

        /// <summary>
        /// File overload: passes true so the reader, and with it the file, is closed once the
        /// version is known.
        /// </summary>
        public static Namespaces.EDMDSchemaVersion GetEDMDVersion(string fileNameIn)
        {
            return GetEDMDVersion(new StreamReader(fileNameIn), true);
        }

        /// <summary>
        /// A null stream yields v12. The stream is rewound before reading, and the private overload
        /// rewinds it again afterwards, so the caller can read it from the start.
        /// </summary>
        public static Namespaces.EDMDSchemaVersion GetEDMDVersion(Stream streamIn)
        {
            if (streamIn == null) return Namespaces.EDMDSchemaVersion.v12;

            streamIn.Seek(0, System.IO.SeekOrigin.Begin);
            return GetEDMDVersion(new StreamReader(streamIn), false);
        }

        /// <summary>
        /// Copies the text line by line into a new MemoryStream, swapping the version segment only
        /// on the first line that contains one: "/3.0/" becomes "/2.0/", otherwise "/2.0/" becomes
        /// "/3.0/". For example, a line containing ".../3.0/foundation" becomes
        /// ".../2.0/foundation", and later lines are copied unchanged.
        /// </summary>
        public static Stream ReplaceNamespacesInStream(Stream streamIn)
        {
            // Length is used as the initial capacity, so the input stream must support Length.
            MemoryStream retStream = new MemoryStream((int)streamIn.Length);
            StreamReader sr = new StreamReader(streamIn);
            StreamWriter sw = new StreamWriter(retStream);
            string line = "";
            bool bfound = false;
            string s12 = "/2.0/";
            string s20 = "/3.0/";

            // Rewinds first, because a failed Deserialize may already have consumed part of the
            // input.
            streamIn.Seek(0, System.IO.SeekOrigin.Begin);
            while (!sr.EndOfStream)
            {
                line = sr.ReadLine();

                if (!bfound && line != "")
                {
                    // The segments hold only digits, dots and slashes, so ToUpper does not affect
                    // the match.
                    if (line.ToUpper().Contains(s20))
                    {
                        line = line.Replace(s20, s12);
                        bfound = true;
                    }
                    else
                        if (line.ToUpper().Contains(s12))
                        {
                            line = line.Replace(s12, s20);
                            bfound = true;

                        }
                }
                // WriteLine ends each copied line with Environment.NewLine, whatever the input
                // used.
                sw.WriteLine(line);
            }


            // Flushing pushes the buffered text into retStream before it is rewound for the
            // caller; the input reader is not closed, so streamIn stays open.
            sw.Flush();
            sw.BaseStream.Seek(0, System.IO.SeekOrigin.Begin);

            return retStream;
        }

        /// <summary>
        /// Returns the version of the first non-empty line that contains "/3.0/", "/2.0/" or
        /// "/1.2.0/", checked in that order, and v12 when no line matches. For example, a line with
        /// ".../edmd/2.0/foundation" yields v20. The result is also stored in Namespaces.SchemaNo
        /// before returning.
        /// </summary>
        private static Namespaces.EDMDSchemaVersion GetEDMDVersion(StreamReader sr, bool closeStream)
        {
            bool bfound = false;
            Namespaces.EDMDSchemaVersion version = Namespaces.EDMDSchemaVersion.v12;

            Namespaces.SchemaNo = Namespaces.EDMDSchemaVersion.v12;
            string s12 = "/1.2.0/";

            Namespaces.SchemaNo = Namespaces.EDMDSchemaVersion.v20;
            string s20 = "/2.0/";

	        string s30 = "/3.0/";

            string line = "";

            while (!sr.EndOfStream && !bfound)
            {
                line = sr.ReadLine();

                if (line != "")
                {
                    if (line.ToUpper().Contains(s30))
                    {
                        version = Namespaces.EDMDSchemaVersion.v30;
                        bfound = true;
                    }
                    else if (line.ToUpper().Contains(s20))
                    {
                        version = Namespaces.EDMDSchemaVersion.v20;
                        bfound = true;
                    }
                    else if (line.ToUpper().Contains(s12))
                    {
                        version = Namespaces.EDMDSchemaVersion.v12;
                        bfound = true;
                    }

                }
            }
            // closeStream disposes the reader and the file it opened; otherwise the reader is left
            // undisposed so the caller's stream stays open, and the stream is rewound.
            if (closeStream)
            {
                sr.Close();
                sr.Dispose();
            }
            else
            {
                sr.BaseStream.Seek(0, System.IO.SeekOrigin.Begin);
            }
            Namespaces.SchemaNo = version;

            return version;
        }

        /// <summary>
        /// Looks only at the first line containing "xmlns:foundation" and returns true when that
        /// line binds the foundation prefix to the version 2.0 or 3.0 ws URI. It returns false when
        /// no such line exists.
        /// </summary>
        public static bool IsAllegroChange(string FilenameIn)
        {
            StreamReader sr = new StreamReader(FilenameIn);
            bool bfound = false;
            bool bAl = false;
            string line = "";

            while (!sr.EndOfStream && !bfound)
            {
                line = sr.ReadLine();

                if (line != "")
                {
                    // Lower-casing the line makes the attribute match case-insensitive.
                    if (line.ToLower().Contains("xmlns:foundation"))
                    {
                        bAl = line.ToLower().Contains(@"xmlns:foundation=""http://www.prostep.org/ecad-mcad/edmd/2.0/ws""");
						if (!bAl)
							bAl = line.ToLower().Contains(@"xmlns:foundation=""http://www.prostep.org/ecad-mcad/edmd/3.0/ws""");

                        bfound = true;
                    }
                }
            }
            sr.Close();
            sr.Dispose();

            return bAl;
        }

        /// <summary>
        /// change the wrong namespace with the correct namespace:
        /// xmlns:foundation="http://www.prostep.org/ecad-mcad/edmd/2.0/ws"
        /// to
        /// xmlns:foundation="http://www.prostep.org/ecad-mcad/edmd/2.0/foundation"
        /// </summary>
        public static void CorrectAllegroFile(string FilenameIn)
        {
            // Rewrites the file in place, pointing the foundation prefix at the foundation URI
            // instead of the ws URI; the 2.0 form is checked first, and the file is written back
            // even when nothing was replaced.
            string txt = File.ReadAllText(FilenameIn);

            if(txt.Contains(@"xmlns:foundation=""http://www.prostep.org/ecad-mcad/edmd/2.0/ws"""))
                txt = txt.Replace(@"xmlns:foundation=""http://www.prostep.org/ecad-mcad/edmd/2.0/ws""", @"xmlns:foundation=""http://www.prostep.org/ecad-mcad/edmd/2.0/foundation""");
			else if (txt.Contains(@"xmlns:foundation=""http://www.prostep.org/ecad-mcad/edmd/3.0/ws"""))
				txt = txt.Replace(@"xmlns:foundation=""http://www.prostep.org/ecad-mcad/edmd/3.0/ws""", @"xmlns:foundation=""http://www.prostep.org/ecad-mcad/edmd/3.0/foundation""");

			// File.WriteAllText writes UTF-8 without a byte order mark.
			File.WriteAllText(FilenameIn, txt);
        }

        /// <summary>
        /// Maps every Namespaces2 URI to its Namespaces counterpart by plain text replacement,
        /// parses the result and applies RemoveUnsupportedNodes. The document text is then loaded
        /// through Load(Stream), which overwrites only this method's local copy of version.
        /// </summary>
        public static SendInformation LoadFromProE(string FilenameIn, Namespaces.EDMDSchemaVersion version)
        {
            MemoryStream ms = new MemoryStream();
            StreamWriter sw = new StreamWriter(ms);
            XmlDocument doc = new XmlDocument();

            string txt = File.ReadAllText(FilenameIn);

            txt = txt.Replace(Namespaces2.administration, Namespaces.administration);
            txt = txt.Replace(Namespaces2.annotation, Namespaces.annotation);
            txt = txt.Replace(Namespaces2.computational, Namespaces.computational);
            txt = txt.Replace(Namespaces2.d2, Namespaces.d2);
            txt = txt.Replace(Namespaces2.external, Namespaces.external);
            txt = txt.Replace(Namespaces2.foundation, Namespaces.foundation);
            txt = txt.Replace(Namespaces2.grouping, Namespaces.grouping);
            txt = txt.Replace(Namespaces2.material, Namespaces.material);
            txt = txt.Replace(Namespaces2.pdm, Namespaces.pdm);
            txt = txt.Replace(Namespaces2.prop, Namespaces.prop);
            txt = txt.Replace(Namespaces2.text, Namespaces.text);
            txt = txt.Replace(Namespaces2.ws, Namespaces.ws);
            txt = txt.Replace(Namespaces2.xsd, Namespaces.xsd);
            txt = txt.Replace(Namespaces2.xsi, Namespaces.xsi);

            doc.LoadXml(txt);
            RemoveUnsupportedNodes(doc);
            // ms is not rewound here; Load(Stream) seeks to the start through GetEDMDVersion and
            // closes ms when it finishes.
            sw.Write(doc.OuterXml);
            sw.Flush();

            return Load(ms, ref version);
        }

        /// <summary>
        /// Depth-first: children are handled before the node's own attributes, and every attribute
        /// whose name starts with "xmlns" is removed, covering both the default and the prefixed
        /// declarations.
        /// </summary>
        private static void ReplaceNodeNamespace(XmlNode n, Hashtable nodeList)
        {

            if (n != null)
            {
                if (n.ChildNodes != null)
                {
                    foreach (XmlNode x in n.ChildNodes)
                    {
                        ReplaceNodeNamespace(x, nodeList);
                    }
                }
                if (n.Attributes != null)
                {
                    // Walking backwards keeps the indexes of attributes not yet visited stable
                    // while removing.
                    for (int i = n.Attributes.Count - 1; i >= 0; i--)
                    {
                        XmlAttribute x = n.Attributes[i];
                        if (x.Name.StartsWith("xmlns"))
                            n.Attributes.Remove(x);
                    }
                }
            }
        }

        /// <summary>
        /// Unknown-element hook: when an EDMDAccept meets a "Value" element that the serializer
        /// does not map, its inner text is copied into Value. All other unknown elements are left
        /// alone.
        /// </summary>
        public static void Serializer_UnknownElement(object sender, XmlElementEventArgs e)
        {
            if (!(String.IsNullOrEmpty(e.Element.LocalName))
                && null != e.ObjectBeingDeserialized)
            {
                if (e.ObjectBeingDeserialized.GetType() == typeof(EDMDAccept) &&
                    e.Element.LocalName == "Value")
                {
                    ((EDMDAccept)e.ObjectBeingDeserialized).Value = e.Element.InnerText;
                }
            }

        }
        /// <summary>
        /// Static, so it is shared by every load and holds only the most recent unknown node; each
        /// event overwrites it.
        /// </summary>
        static object LastUnknownObject = null;
        static string LastUnknownName = "";

        /// <summary>
        /// Records the object being filled and the local name of the unknown node in the static
        /// fields above.
        /// </summary>
        private static void Serializer_UnknownNode(object sender, XmlNodeEventArgs e)
        {
            LastUnknownObject = e.ObjectBeingDeserialized;
            LastUnknownName = e.LocalName;
            string s1 = e.LineNumber.ToString();

        }

        private static void Serializer_UnknownAttribute(object sender, XmlAttributeEventArgs e)
        {
            string s1 = e.LineNumber.ToString();
        }

        private static void Serializer_UnreferencedObject(object sender, UnreferencedObjectEventArgs e)
        {
            string s1 = e.UnreferencedId.ToString();
        }

        /// <summary>
        /// liest eine Datei in und gibt ein Object zurück
        /// </summary>
        /// <param name="FilenameIn">Name inklusive Pfad</param>
        /// <returns>Object zur Klasse SendInformation</returns>
        public static SendInformation Load(string FilenameIn, ref Namespaces.EDMDSchemaVersion version)
        {
            string[] ofilenames = null;
            DateTime[] ofiledates = null;

            // For ".idz" files, the "idx" entries are extracted to streams, the first one is
            // loaded and all of them are closed. If extraction returns null, the file falls
            // through and is read as plain XML.
            if (FilenameIn.ToUpper().EndsWith("IDZ"))
            {
                Stream[] s = Zip.ExtractZipToStreams(FilenameIn, "idx", true, ref ofiledates, ref ofilenames);
                if (s != null)
                {
                    SendInformation retD = Load(s[0], ref version);
                    foreach (Stream str in s)
                    {
                        str.Close();
                    }
                    return retD;
                }
            }
                
            version = GetEDMDVersion(FilenameIn);
            Namespaces.SchemaNo = version;


            FileStream fsIn = null;
            SendInformation retInfo = new SendInformation();

            //special call for Allegro:
            if (IsAllegroChange(FilenameIn))
            {
                // Changes the file on disk before it is read below.
                CorrectAllegroFile(FilenameIn);
            }

            // The whole load is delegated; this happens before fsIn is opened, so the file is not
            // held open here.
            if (IsProEFile(FilenameIn, "SendInformation"))
                return LoadFromProE(FilenameIn, version);

            fsIn = new FileStream(FilenameIn, FileMode.Open, FileAccess.Read);

            try
            {
                // v12 files deserialize the SendInformation wrapper itself; the event hooks are
                // attached for both branches.
                if (version == Namespaces.EDMDSchemaVersion.v12)
                {
                    XmlSerializer xmls = new XmlSerializer(retInfo.GetType());
                    xmls.UnknownAttribute += new XmlAttributeEventHandler(Serializer_UnknownAttribute);
                    xmls.UnknownElement += new XmlElementEventHandler(Serializer_UnknownElement);
                    xmls.UnknownNode += new XmlNodeEventHandler(Serializer_UnknownNode);


                    xmls.UnreferencedObject += new UnreferencedObjectEventHandler(Serializer_UnreferencedObject);
                    retInfo = (SendInformation)xmls.Deserialize(fsIn);
                }
                else
                {
                    EDMDDataSet dataset = new EDMDDataSet();
                    XmlSerializer xmls = new XmlSerializer(dataset.GetType());
                    xmls.UnknownAttribute += new XmlAttributeEventHandler(Serializer_UnknownAttribute);
                    xmls.UnknownElement += new XmlElementEventHandler(Serializer_UnknownElement);
                    xmls.UnknownNode += new XmlNodeEventHandler(Serializer_UnknownNode);

                    
                    xmls.UnreferencedObject += new UnreferencedObjectEventHandler(Serializer_UnreferencedObject);
                    try
                    {
                        dataset = (EDMDDataSet)xmls.Deserialize(fsIn);
                        // Remembers the last version that deserialized successfully; the fallback
                        // below starts from it.
                        Namespaces.mPrevSchemaNo = version;
                    }
                    catch (Exception)
                    {
                        // Fallback: calls SwapVersion with the remembered version, deserializes a
                        // copy whose first version segment is swapped, then calls SwapVersion with
                        // the detected version. A second failure reaches the outer catch.
                        Namespaces.SwapVersion(Namespaces.mPrevSchemaNo);
                        dataset = new EDMDDataSet();
                        xmls = new XmlSerializer(dataset.GetType());
                        Stream s1 = ReplaceNamespacesInStream(fsIn);
                        dataset = (EDMDDataSet)xmls.Deserialize(s1);
                        Namespaces.SwapVersion(version);

                    }

                    retInfo.DataSet = dataset;
                    // The file overload records the source path on the loaded body.
                    retInfo.DataSet.Body.iBaselineFile = FilenameIn;

                }
                // Tells the dataset which version was detected, for both branches.
                if (retInfo.DataSet != null)
                {
                    retInfo.DataSet.SetVersion(version);
                }

                return retInfo;
            }
            catch (Exception)
            {
                // Any failure returns null silently; unlike the stream overload, no message box is
                // shown.
                return null;
            }
            finally
            {
                // Runs on every path once the file is open, including the null return.
                fsIn.Close();
            }
        }

        /// <summary>
        /// Null input returns null. Otherwise the caller's stream is always closed by the time this
        /// returns.
        /// </summary>
        public static SendInformation Load(Stream streamIn, ref Namespaces.EDMDSchemaVersion version)
        {
            if (streamIn == null) return null;
            try
            {
                // GetEDMDVersion already rewinds; the explicit seek that follows makes the start
                // position explicit before deserializing.
                version = GetEDMDVersion(streamIn);
                streamIn.Seek(0, SeekOrigin.Begin);
                SendInformation retInfo = new SendInformation();

                // The v12 branch attaches no unknown-node hooks, unlike the dataset branch.
                if (version == Namespaces.EDMDSchemaVersion.v12)
                {
                    XmlSerializer xmls = new XmlSerializer(retInfo.GetType());
                    retInfo = (SendInformation)xmls.Deserialize(streamIn);
                }
                else
                {
                    EDMDDataSet dataset = new EDMDDataSet();
                    XmlSerializer xmls = new XmlSerializer(dataset.GetType());
                    xmls.UnknownAttribute += new XmlAttributeEventHandler(Serializer_UnknownAttribute);
                    xmls.UnknownElement += new XmlElementEventHandler(Serializer_UnknownElement);
                    xmls.UnknownNode += new XmlNodeEventHandler(Serializer_UnknownNode);


                    xmls.UnreferencedObject += new UnreferencedObjectEventHandler(Serializer_UnreferencedObject);
                    try
                    {
                        dataset = (EDMDDataSet)xmls.Deserialize(streamIn);
                    }
                    catch
                    {
                        // Unlike the file overload, the fallback always calls SwapVersion with v12
                        // before retrying, then with the detected version afterwards.
                        Namespaces.SwapVersion(Namespaces.EDMDSchemaVersion.v12);
                        dataset = new EDMDDataSet();
                        xmls = new XmlSerializer(dataset.GetType());
                        // ReplaceNamespacesInStream seeks streamIn back to the start itself, so
                        // the partly read input is copied in full.
                        Stream s1 = ReplaceNamespacesInStream(streamIn);
                        dataset = (EDMDDataSet)xmls.Deserialize(s1);
                        Namespaces.SwapVersion(version);

                    }

                    retInfo.DataSet = dataset;
                    // The entry's text is recorded on the loaded body, as the file overload records its path.
                    streamIn.Seek(0, SeekOrigin.Begin);
                    // The stream is read from the start again, and its text is kept only when a
                    // Body was deserialized.
                    if (retInfo.DataSet.Body != null)
                        retInfo.DataSet.Body.iBaselineXml = new StreamReader(streamIn).ReadToEnd();
                }
                if (retInfo.DataSet != null)
                {
                    retInfo.DataSet.SetVersion(version);
                }

                return retInfo;
            }
            catch (Exception ex)
            {
                // Failures are shown in a message box and returned as null.
                MessageBox.Show("Load error: " + ex.ToString());
                return null;
            }
            finally
            {
                // Closes the caller's stream on every path, including errors.
                streamIn.Close();
            }
        }




    }
}
