/*
 * Writes this object graph to an XML file or to a zipped package, and reads such files back after
 * working out which schema version they use and patching known namespace problems in the text. The
 * static Namespaces.SchemaNo is shared state: the code sets it before reading Namespaces
 * properties, so the URIs it gets follow the active version. Save and the Load methods leave it
 * set to the version they used. Load(string) detects the version, may rewrite the file on disk,
 * and then deserializes either the whole SendInformation (v12) or only an EDMDDataSet, with a
 * second attempt after one marker in the text is rewritten. Load(Stream) follows the same steps
 * for data from a package or from LoadFromProE.
 */
using System;
using System.IO;

using System.Collections;
using System.Collections.Generic;
using System.Xml;
using System.Xml.Serialization;
using System.Windows.Forms;


namespace EDMD30
{

    /// <summary>
    /// For v12 this whole instance is the serialized root; for any other version only DataSet is
    /// written and read, and it becomes the document root.
    /// </summary>
    [EDMDRoot("ws")]
    public class SendInformation
    {
        /// <summary>
        /// The constructor fills this with an empty set, and the Load methods replace it with the
        /// deserialized data and stamp the detected version on it.
        /// </summary>
        [EDMDElement("foundation")] 
        public EDMDDataSet DataSet; 

        /// <summary>
        /// Collects the Namespace of each XmlTypeAttribute found on the runtime type of obj,
        /// including inherited ones. The array starts null and grows by one per match, so a type
        /// with no such attribute gives null, not an empty array, and a type with two gives a
        /// length-2 array.
        /// </summary>
        public string[] GetAllNamespaces(object obj)
        {
            string[] Tempstr = null;
            int i = 0;
            foreach (Attribute a in obj.GetType().GetCustomAttributes(true)) {
                if (typeof(XmlTypeAttribute) == a.GetType()) {
                    Array.Resize(ref Tempstr, i + 1);
                    Tempstr[i] = ((XmlTypeAttribute)a).Namespace;
                    i += 1;
                }
            }
            return Tempstr;
        }

        /// <summary>
        /// Builds the same prefix map that Save builds, but with SchemaNo switched to the other
        /// version while the URIs are read. v20 maps to v30, and any other value, v12 included,
        /// maps to v20. The old version is restored before returning, so the shared state is
        /// unchanged afterwards.
        /// </summary>
        private XmlSerializerNamespaces GetAlternativeNamespace(XmlSerializerNamespaces ns)
        {
            XmlSerializerNamespaces newns = new XmlSerializerNamespaces();

            // Save the existing Version
            Namespaces.EDMDSchemaVersion version = Namespaces.SchemaNo;

            // Switch the version to get the alternative namespaces
            if (version == Namespaces.EDMDSchemaVersion.v20) {
                // The switch must come before the Add calls, because each Namespaces property is
                // read under whichever SchemaNo is active at that moment.
                Namespaces.SchemaNo = Namespaces.EDMDSchemaVersion.v30;
            }
            else {
                Namespaces.SchemaNo = Namespaces.EDMDSchemaVersion.v20;
            }
            newns.Add("administration", Namespaces.administration);
            newns.Add("annotation", Namespaces.annotation);
            newns.Add("computational", Namespaces.computational);
            newns.Add("external", Namespaces.external);
            newns.Add("foundation", Namespaces.foundation);
            newns.Add("d2", Namespaces.d2);
            newns.Add("grouping", Namespaces.grouping);
            newns.Add("material", Namespaces.material);
            newns.Add("pdm", Namespaces.pdm);
            newns.Add("property", Namespaces.prop);
            newns.Add("text", Namespaces.text);
            newns.Add("ws", Namespaces.ws);
            newns.Add("xsi", Namespaces.xsi);
            newns.Add("xsd", Namespaces.xsd);
            newns.Add("idx", Namespaces.idx);
            // Restore the version
            Namespaces.SchemaNo = version;
            return newns;
        }


        /// ***************************************************** 
        /// <summary> 
        /// Saves the xml contents of this (the current instance of the class) to a stream. 
        /// </summary> 
        /// <returns>False when an error occurred; it is shown in a message box.</returns> 
        /// ***************************************************** 
        public bool Save(string FilenameIn, Namespaces.EDMDSchemaVersion version, bool ignoreOptions)

        {
            // Defaults to the whole instance, which is what v12 writes; it is replaced by DataSet
            // below for newer versions.
            object saveObj = this;
            string idxFilename = "";
            string idzFilename = "";

            try
            {
                XmlSerializerNamespaces ns = new XmlSerializerNamespaces();
                // This sets the shared version for the rest of the program and does not restore
                // it, so later reads of Namespaces properties return the URIs of the version just
                // saved.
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

                Stream s = null;

                // With ignoreOptions the file extension alone decides between plain XML and a
                // zipped package; otherwise EDMDMain.SaveAsIDZ decides. A package is first written
                // to memory and zipped at the end.
                if (ignoreOptions) {
                    if (!FilenameIn.ToUpper().EndsWith("IDZ")) {
                        s = new FileStream(FilenameIn, FileMode.Create);
                    }
                    else {
                        s = new MemoryStream();
                        if (idzFilename == "") {
                            idzFilename = FilenameIn;
                        }
                        // The entry inside the package is the base name plus ".idx"; for example,
                        // saving to "board.idz" creates an entry named "board.idx".
                        idxFilename = Path.GetFileNameWithoutExtension(FilenameIn) + ".idx";
                    }
                }
                else {
                    if (!EDMDMain.SaveAsIDZ()) {
                        s = new FileStream(FilenameIn, FileMode.Create);
                    }
                    else {
                        s = new MemoryStream();
                        if (idzFilename == "") {
                            // When options choose the package format, the archive path comes from
                            // EDMDMain.GetFilenameFromOptions rather than directly from
                            // FilenameIn.
                            idzFilename = EDMDMain.GetFilenameFromOptions(FilenameIn);
                        }
                        idxFilename = Path.GetFileNameWithoutExtension(FilenameIn) + ".idx";
                    }
                }

                StreamWriter sw = new StreamWriter(s);

                XmlTextWriter tw = new XmlTextWriter(sw); //StreamWriter object 
                tw.Formatting = System.Xml.Formatting.Indented;
                // Passing false writes an XML declaration marked standalone="no".
                tw.WriteStartDocument(false);

                if (version != Namespaces.EDMDSchemaVersion.v12) {
                    saveObj =DataSet;
                }

                XmlSerializer xmlT = new XmlSerializer(saveObj.GetType());
                // The first attempt uses the type's own serialization attributes. If it throws,
                // the type is serialized again with an override that puts the root element in the
                // foundation namespace of the current version.
                try {
                    xmlT.Serialize(tw, saveObj, ns);
                }
                catch {
                    XmlAttributeOverrides xmlOver = new XmlAttributeOverrides();
                    XmlRootAttribute att = new XmlRootAttribute();
                    XmlAttributes newAttr = new XmlAttributes();
                    att.Namespace = Namespaces.foundation;
                    newAttr.XmlRoot = att;
                    xmlOver.Add(saveObj.GetType(), newAttr);
                    xmlT = new XmlSerializer(saveObj.GetType(), xmlOver);
                    xmlT.Serialize(tw, saveObj, ns); ;
                }

                // Zipping happens before sw.Close because closing the writer also closes the
                // MemoryStream that holds the XML.
                if (s.GetType() == typeof(MemoryStream)) {
                    EDMD.Zip.CreateZipFromStream(idxFilename, idzFilename, true, s);
                }

                sw.Close();

            }
            catch (Exception ex) {
                // Any failure, including file creation or zipping, is shown in a message box and
                // reported as false; no exception leaves Save.
                MessageBox.Show("Save error: " + ex.ToString());
                return false;
            }
            return true;
        }

        /// <summary>
        /// Replaces each foundation:UserProperty element whose xsi:type is exactly
        /// property:EDMDUserAnyProperty with a new foundation:UserProperty2 element in the same
        /// namespace. The new element takes the old inner XML but none of its attributes, and it is
        /// appended as the last child of the parent, so its position among its siblings can change.
        /// Matching uses the literal prefixes, so a document that binds those namespaces to other
        /// prefixes is left unchanged.
        /// </summary>
        public static void RemoveUnsupportedNodes(XmlDocument xmlD)
        {
            List<XmlNode> rem = new List<XmlNode>();
            XmlNode n = null;
            XmlNodeList nodeList = xmlD.GetElementsByTagName("foundation:UserProperty");

            if (nodeList != null) {
                // Matches are gathered first and changed in a second loop, because
                // GetElementsByTagName returns a live list that would change under the loop if
                // nodes were removed while it runs.
                foreach (XmlNode userNode in nodeList) {
                    if (userNode.Attributes["xsi:type"] != null && userNode.Attributes["xsi:type"].Value == "property:EDMDUserAnyProperty") {
                        rem.Add(userNode);
                    }
                }

                foreach (XmlNode userNode in rem) {
                    XmlNode parent = userNode.ParentNode;
                    n = xmlD.CreateNode(userNode.NodeType, "foundation:UserProperty2", userNode.NamespaceURI);
                    n.InnerXml = userNode.InnerXml;
                    parent.RemoveChild(userNode);
                    parent.AppendChild(n);
                }
            }
        }

        /// <summary>
        /// For each known prefix declared on n, records the declared URI mapped to the current
        /// version's URI, then overwrites the declaration. Hashtable.Add throws if two of these
        /// prefixes were declared with the same URI, because the old URI is the key.
        /// </summary>
        private static Hashtable GetAndReplaceNamespaces(XmlNode n)
        {
            Hashtable nodeList = new Hashtable();

            if (n != null) {

                if (n.Attributes.GetNamedItem("xmlns:ws") != null) {
                    nodeList.Add(n.Attributes["xmlns:ws"].Value, Namespaces.ws);
                    n.Attributes["xmlns:ws"].Value = Namespaces.ws;
                }
                if (n.Attributes.GetNamedItem("xmlns:xsi") != null) {
                    nodeList.Add(n.Attributes["xmlns:xsi"].Value, Namespaces.xsi);
                    n.Attributes["xmlns:xsi"].Value = Namespaces.xsi;
                }
                if (n.Attributes.GetNamedItem("xmlns:xsd") != null) {
                    nodeList.Add(n.Attributes["xmlns:xsd"].Value, Namespaces.xsd);
                    n.Attributes["xmlns:xsd"].Value = Namespaces.xsd;
                }

                if (n.Attributes.GetNamedItem("xmlns:administration") != null) {
                    nodeList.Add(n.Attributes["xmlns:administration"].Value, Namespaces.administration);
                    n.Attributes["xmlns:administration"].Value = Namespaces.administration;
                }
                if (n.Attributes.GetNamedItem("xmlns:annotation") != null) {
                    nodeList.Add(n.Attributes["xmlns:annotation"].Value, Namespaces.annotation);
                    n.Attributes["xmlns:annotation"].Value = Namespaces.annotation;
                }
                if (n.Attributes.GetNamedItem("xmlns:computational") != null) {
                    nodeList.Add(n.Attributes["xmlns:computational"].Value, Namespaces.computational);
                    n.Attributes["xmlns:computational"].Value = Namespaces.computational;
                }
                if (n.Attributes.GetNamedItem("xmlns:d2") != null) {
                    nodeList.Add(n.Attributes["xmlns:d2"].Value, Namespaces.d2);
                    n.Attributes["xmlns:d2"].Value = Namespaces.d2;
                }
                if (n.Attributes.GetNamedItem("xmlns:external") != null) {
                    nodeList.Add(n.Attributes["xmlns:external"].Value, Namespaces.external);
                    n.Attributes["xmlns:external"].Value = Namespaces.external;
                }
                if (n.Attributes.GetNamedItem("xmlns:foundation") != null) {
                    nodeList.Add(n.Attributes["xmlns:foundation"].Value, Namespaces.foundation);
                    n.Attributes["xmlns:foundation"].Value = Namespaces.foundation;
                }
                if (n.Attributes.GetNamedItem("xmlns:grouping") != null) {
                    nodeList.Add(n.Attributes["xmlns:grouping"].Value, Namespaces.grouping);
                    n.Attributes["xmlns:grouping"].Value = Namespaces.grouping;
                }
                if (n.Attributes.GetNamedItem("xmlns:material") != null) {
                    nodeList.Add(n.Attributes["xmlns:material"].Value, Namespaces.material);
                    n.Attributes["xmlns:material"].Value = Namespaces.material;
                }
                if (n.Attributes.GetNamedItem("xmlns:pdm") != null) {
                    nodeList.Add(n.Attributes["xmlns:pdm"].Value, Namespaces.pdm);
                    n.Attributes["xmlns:pdm"].Value = Namespaces.pdm;
                }
                if (n.Attributes.GetNamedItem("xmlns:property") != null) {
                    nodeList.Add(n.Attributes["xmlns:property"].Value, Namespaces.prop);
                    n.Attributes["xmlns:property"].Value = Namespaces.prop;
                }
                if (n.Attributes.GetNamedItem("xmlns:text") != null) {
                    nodeList.Add(n.Attributes["xmlns:text"].Value, Namespaces.text);
                    n.Attributes["xmlns:text"].Value = Namespaces.text;
                }

                // This pass also runs on n itself, so the declarations just rewritten are removed
                // too, and the returned table is the only record of the mapping.
                ReplaceNodeNamespace(n, nodeList);
            }
            return nodeList;
        }

        // Allegro can save a node that has both attributes of the V2.0 and V3.0 namelist
        // This causes a problem for the parser. This detects that problem (cross reference the namespace to the schema)
        public static bool IsProEFile(string FilenameIn, string className)
        {
            // Reads lines only until the first one that contains className as a substring; the
            // result is whether that same line also contains the administration URI from
            // Namespaces2. If className never appears, the whole file is read and the result is
            // false.
            StreamReader sr = new StreamReader(FilenameIn);

            bool fnd = false;
            bool proE = false;
            string line = "";
            while (!sr.EndOfStream && !fnd) {
                line = sr.ReadLine();
                if (line != "") {
                    if (line.Contains(className)) {
                        proE = line.Contains(Namespaces2.administration);
                        fnd = true;
                    }
                }
            }
            sr.Close();

            sr.Dispose();
            return proE;
        }

        // Open the stream and look for the EDMD version. When version is found set it and close the stream
        public static Namespaces.EDMDSchemaVersion GetEDMDVersion(string fileNameIn)
        {
            // Passing true makes the shared helper close the reader and the file it opened.
            return GetEDMDVersion(new StreamReader(fileNameIn), true);
        }

        // Open the stream and look for the EDMD version.  Reset the stream's position
        public static Namespaces.EDMDSchemaVersion GetEDMDVersion(Stream streamIn)
        {
            // A null stream counts as v12 and leaves SchemaNo untouched.
            if (streamIn == null) {
                return Namespaces.EDMDSchemaVersion.v12;
            }

            streamIn.Seek(0, SeekOrigin.Begin);

            // Passing false keeps streamIn open; the helper rewinds it after the scan so the
            // caller can deserialize from the start.
            return GetEDMDVersion(new StreamReader(streamIn), false);
        }

        /// <summary>
        /// Copies the stream line by line into a new MemoryStream and swaps the version marker in
        /// only the first non-empty line that contains one: "/3.0/" becomes "/2.0/", or else
        /// "/2.0/" becomes "/3.0/". Every other line is copied as it is.
        /// </summary>
        public static Stream ReplaceNamespacesInStream(Stream streamIn)
        {
            MemoryStream ms = new MemoryStream((int)streamIn.Length);

            StreamReader sr = new StreamReader(streamIn);
            StreamWriter sw = new StreamWriter(ms);
            string line = "";
            bool fixit = false;
            string v2 = "/2.0/";
            string v3 = "/3.0/";


            // Rewinding here is enough because the reader has not buffered anything yet; a source
            // that a failed deserialization has already read through is still copied from its
            // first byte.
            streamIn.Seek(0, SeekOrigin.Begin);
            while (!sr.EndOfStream) {
                line = sr.ReadLine();

                if (!fixit && line != "") {
                    if (line.ToUpper().Contains(v3)) {
                        line = line.Replace(v3, v2);
                        fixit = true;
                    }
                    else if (line.ToUpper().Contains(v2)) {
                        line = line.Replace(v2, v3);
                        fixit = true;
                    }
                }

                sw.WriteLine(line);
            }

            // The writer is flushed but not closed, so the returned stream stays open and starts
            // at position 0 for the next Deserialize call.
            sw.Flush();
            sw.BaseStream.Seek(0, SeekOrigin.Begin);

            return ms;
        }

        // Open the stream and look for the EDMD version.  
        private static Namespaces.EDMDSchemaVersion GetEDMDVersion(StreamReader sr, bool closeStream)
        {
            // The first non-empty line that contains any marker decides the version. "/3.0/" is
            // checked before "/2.0/", which is checked before "/1.2.0/", so a line with both
            // "/2.0/" and "/3.0/" counts as v30. A file with no marker counts as v12.
            bool fnd = false;
            Namespaces.EDMDSchemaVersion version = Namespaces.EDMDSchemaVersion.v12;

            Namespaces.SchemaNo = Namespaces.EDMDSchemaVersion.v12;
            string n12 = "/1.2.0/";
            Namespaces.SchemaNo = Namespaces.EDMDSchemaVersion.v20;
            string n20 = "/2.0/";
            string n30 = "/" + "3.0" + "/";
            string line = "";
            string searchval = "";
            while (!sr.EndOfStream && !fnd) {
                line = sr.ReadLine();

                if (line != "") {
                    searchval = line.ToUpper();
                    if (searchval.Contains(n30)) {
                        version = Namespaces.EDMDSchemaVersion.v30;
                        fnd = true;
                    }
                    else if (searchval.Contains(n20)) {
                        version = Namespaces.EDMDSchemaVersion.v20;
                        fnd = true;
                    }
                    else if (searchval.Contains(n12)) {
                        version = Namespaces.EDMDSchemaVersion.v12;
                        fnd = true;
                    }
                }
            }

            // Without closing, the base stream is rewound directly, because the reader has
            // buffered ahead and its own position does not match the base stream's.
            if (closeStream) {
                sr.Close();
                sr.Dispose();
            }
            else {
                sr.BaseStream.Seek(0, SeekOrigin.Begin);
            }

            // The detected version becomes the shared SchemaNo as a side effect of every
            // detection.
            Namespaces.SchemaNo = version;
            return version;
        }

        // This method reads the specified file and determines whether its foundation namespace wrongly points to the ws namespace
        public static bool IsAllegroChange(string FilenameIn)
        {
            // Only the first line that mentions "xmlns:foundation" is checked, ignoring case. It
            // returns true when that declaration points the foundation prefix at the ws URI of
            // version 2.0 or 3.0.
            StreamReader sr = new StreamReader(FilenameIn);

            bool fnd = false;
            bool isAllegro = false;
            string line = "";
            while (!sr.EndOfStream && !fnd) {
                line = sr.ReadLine();
                if (line != "") {
                    if (line.ToLower().Contains("xmlns:foundation")) {
                        isAllegro = line.ToLower().Contains("xmlns:foundation=\"http://www.prostep.org/ecad-mcad/edmd/2.0/ws\"");
                       
                        if (!isAllegro) { isAllegro = line.ToLower().Contains("xmlns:foundation=\"http://www.prostep.org/ecad-mcad/edmd/3.0/ws\""); }
                        fnd = true;
                    }
                }
            }
            sr.Close();

            sr.Dispose();
            return isAllegro;
        }

        /// <summary> 
        /// Allegro replaces the V3.0 namespace with an invalid namespace
        /// This corrects the issue 
        /// </summary> 
        /// ***************************************************** 
        public static void CorrectAllegroFile(string FilenameIn)
        {
            // Every occurrence of the 2.0 form is replaced, or, only if no 2.0 form is found,
            // every occurrence of the 3.0 form, with the foundation URI of the same version. The
            // file is written back even when nothing matched.
            string txt = File.ReadAllText(FilenameIn);

            if (txt.Contains("xmlns:foundation=\"http://www.prostep.org/ecad-mcad/edmd/2.0/ws\"")) {
                // Correxct the string
                txt = txt.Replace("xmlns:foundation=\"http://www.prostep.org/ecad-mcad/edmd/2.0/ws\"", "xmlns:foundation=\"http://www.prostep.org/ecad-mcad/edmd/2.0/foundation\"");
            }
            else if (txt.Contains("xmlns:foundation=\"http://www.prostep.org/ecad-mcad/edmd/3.0/ws\"")) {
                // Correxct the string
                txt = txt.Replace("xmlns:foundation=\"http://www.prostep.org/ecad-mcad/edmd/3.0/ws\"", "xmlns:foundation=\"http://www.prostep.org/ecad-mcad/edmd/3.0/foundation\"");
            }

            // Save the corrected txt to the file
            File.WriteAllText(FilenameIn, txt);
        }

        /// <summary>
        /// Rewrites every Namespaces2 URI in the raw text to the matching URI of the current
        /// SchemaNo, which Load(string) sets before calling this. It then parses the text, renames
        /// unsupported user properties, and passes the result to Load(Stream) as a memory stream.
        /// Load(Stream) detects the version again and overwrites the version argument.
        /// </summary>
        public static SendInformation LoadFromProE(string FilenameIn, Namespaces.EDMDSchemaVersion version)
        {
            Stream targetStream = new MemoryStream();
            StreamWriter sw = new StreamWriter(targetStream);
            XmlDocument xmlD = new XmlDocument();

            string fileString = File.ReadAllText(FilenameIn);

            // Replace the namespaces
            fileString = fileString.Replace(Namespaces2.administration, Namespaces.administration);
            fileString = fileString.Replace(Namespaces2.annotation, Namespaces.annotation);
            fileString = fileString.Replace(Namespaces2.computational, Namespaces.computational);
            fileString = fileString.Replace(Namespaces2.d2, Namespaces.d2);
            fileString = fileString.Replace(Namespaces2.external, Namespaces.external);
            fileString = fileString.Replace(Namespaces2.foundation, Namespaces.foundation);
            fileString = fileString.Replace(Namespaces2.grouping, Namespaces.grouping);
            fileString = fileString.Replace(Namespaces2.material, Namespaces.material);
            fileString = fileString.Replace(Namespaces2.pdm, Namespaces.pdm);
            fileString = fileString.Replace(Namespaces2.prop, Namespaces.prop);
            fileString = fileString.Replace(Namespaces2.text, Namespaces.text);
            fileString = fileString.Replace(Namespaces2.ws, Namespaces.ws);
            fileString = fileString.Replace(Namespaces2.xsd, Namespaces.xsd);
            fileString = fileString.Replace(Namespaces2.xsi, Namespaces.xsi);
            xmlD.LoadXml(fileString);

            RemoveUnsupportedNodes(xmlD);
            // The writer is left at the end of the data; Load(Stream) rewinds before reading, and
            // it closes the stream when done.
            sw.Write(xmlD.OuterXml);
            sw.Flush();

            return Load(targetStream, ref version);
        }

        // Clear unneeded attributes
        private static void ReplaceNodeNamespace(XmlNode n, Hashtable nodeList)
        {
            // Works depth first, clearing the children before the node's own attributes, and
            // removes every attribute whose name begins with "xmlns", so both default and prefixed
            // declarations are dropped.
            if (n != null) {

                if (n.ChildNodes != null) {
                    foreach (XmlNode ch in n.ChildNodes) {
                        ReplaceNodeNamespace(ch, nodeList);
                    }
                }

                // Put all the Attributes in a list because you can't modify a collection
                if (n.Attributes != null) {
                    // The attributes are copied to a list because removing from
                    // XmlAttributeCollection while enumerating it would invalidate the enumerator.
                    List<XmlAttribute> attributes = new List<XmlAttribute>();
                    foreach (XmlAttribute a in n.Attributes) {
                        attributes.Add(a);
                    }
                    foreach (XmlAttribute a in attributes) {
                        if (a.Name.StartsWith("xmlns")) {
                            n.Attributes.Remove(a);
                        }
                    }
                }
            }
        }


        /// <summary>
        /// Attached to the data-set serializers in both Load methods. When the object being read is
        /// an EDMDAccept, an unknown child element named "Value" has its text stored in that
        /// object's Value; any other unknown element is ignored.
        /// </summary>
        public static void Serializer_UnknownElement(object sender, XmlElementEventArgs e)
        {
            if (!string.IsNullOrEmpty(e.Element.LocalName)) {
                // This is an existing bug within out solution.  When a value is specified (other than "indicated") it is appended
                // to the EDMDAccept element as an "Element" not an attribute or an element
                if (e.ObjectBeingDeserialized != null && e.ObjectBeingDeserialized.GetType() == typeof(EDMDAccept)) {
                    if (e.Element.LocalName == "Value") {
                        ((EDMDAccept)e.ObjectBeingDeserialized).Value = e.Element.InnerText;
                    }
                }
            }
        }

        /// <summary>
        /// Static, so these hold the last unknown node seen across all loads, not just the current
        /// one; they are overwritten on each event.
        /// </summary>
        static object LastUnknownObject = null;
        static string LastUnknownName = "";
        private static void Serializer_UnknownNode(object sender, XmlNodeEventArgs e)
        {
            LastUnknownObject = e.ObjectBeingDeserialized; 
            LastUnknownName = e.LocalName;
            string s = e.LineNumber.ToString();
        }

        private static void Serializer_UnknownAttribute(object sender, XmlAttributeEventArgs e)
        {
            // Reads only the line number into a local, so deserialization goes on as if the
            // handler were not attached.
            string s = e.LineNumber.ToString();
        }

        private static void Serializer_UnreferencedObject(object sender, UnreferencedObjectEventArgs e)
        {
            string s = e.UnreferencedId.ToString();
        }


        /// ***************************************************** 
        /// <summary> 
        /// Load a file of the specified file name
        /// </summary> 
        /// <returns>The the object instance or null if error.</returns> 
        /// ***************************************************** 
        public static SendInformation Load(string FilenameIn, ref Namespaces.EDMDSchemaVersion version)
        {
            // For a package, the ".idx" entries are extracted to streams, only the first is
            // deserialized, and every stream is closed afterwards. If extraction returns null, the
            // method goes on and treats the path as a plain XML file.
            if (FilenameIn.ToUpper().EndsWith("IDZ")) {
                string[] files = null;
                DateTime[] creation = null;
                Stream[] streams = EDMD.Zip.ExtractZipToStreams(FilenameIn, "idx", true, ref creation, ref files);
                if (streams != null) {
                    SendInformation aa = Load(streams[0], ref version);
                    foreach (Stream s1 in streams) { s1.Close(); }
                    return aa;
                }
            }


            // Get the schema from the file that we're loading
            version = GetEDMDVersion(FilenameIn);
            // SchemaNo must match the file's version before the text fixes below, because they
            // compare against Namespaces URIs.
            Namespaces.SchemaNo = version;

            // When you save in V3.0 Allegro duplicates the namespace "xmlns:foundation" but leaves out the "/foundation".
            // That is causing a problem loading the file, so this function replaces that errant node with the expected
            // namespace "xmlns:foundation". 
            if (IsAllegroChange(FilenameIn)) {
                // This rewrites the file on disk before any parsing, so the caller's file changes
                // even if loading later fails.
                CorrectAllegroFile(FilenameIn);
            }

            SendInformation innerClass = new SendInformation();
            // Checked after the correction, so the namespace rewrite in LoadFromProE sees the
            // corrected text; the instance created just above is discarded on this path.
            if (IsProEFile(FilenameIn, "SendInformation")) {
                return LoadFromProE(FilenameIn, version);
            }

            // Opened read-only after any rewrite, and closed in the finally block whatever the
            // outcome.
            FileStream fs = new FileStream(FilenameIn, FileMode.Open, FileAccess.Read);
            try {
                if (version == Namespaces.EDMDSchemaVersion.v12) {
                    XmlSerializer xs = new XmlSerializer(innerClass.GetType());
                     xs.UnknownAttribute += new XmlAttributeEventHandler(Serializer_UnknownAttribute);
                     xs.UnknownElement += new XmlElementEventHandler(Serializer_UnknownElement);
                     xs.UnknownNode += new XmlNodeEventHandler(Serializer_UnknownNode);
                     xs.UnreferencedObject += new UnreferencedObjectEventHandler(Serializer_UnreferencedObject);
                     innerClass = (SendInformation)xs.Deserialize(fs);
                }
                else {
                    EDMDDataSet data = new EDMDDataSet();
                    XmlSerializer xs = new XmlSerializer(data.GetType());
                    xs.UnknownAttribute += new XmlAttributeEventHandler(Serializer_UnknownAttribute);
                    xs.UnknownElement += new XmlElementEventHandler(Serializer_UnknownElement);
                    xs.UnknownNode += new XmlNodeEventHandler(Serializer_UnknownNode);
                    xs.UnreferencedObject += new UnreferencedObjectEventHandler(Serializer_UnreferencedObject);
                    try {
                        data = (EDMDDataSet)xs.Deserialize(fs);
                        // The version that last loaded without error is remembered, so a later
                        // failure can retry with that version's namespaces.
                        Namespaces.mPrevSchemaNo = version;
                    }
                    catch (Exception) {
                        // There's something wrong with V3.0
                        // Retry with the 2.0 namespaces
                        Namespaces.SwapVersion(Namespaces.mPrevSchemaNo);
                        data = new EDMDDataSet();
                        xs = new XmlSerializer(data.GetType());
                        Stream newstream = ReplaceNamespacesInStream(fs);
                        data = (EDMDDataSet)xs.Deserialize(newstream);
                        Namespaces.SwapVersion(version);
                    }

                    innerClass.DataSet = data;
                }

                if (innerClass.DataSet != null) {
                    // The detected version is stamped onto the data set; for v12 this is the set
                    // deserialized as part of the whole object.
                    innerClass.DataSet.SetVersion(version);
                }


                return innerClass;
            }
            catch (Exception) {
                return null;
            }
            finally {
                fs.Close();
            }
        }

        public static SendInformation Load(Stream streamIn, ref Namespaces.EDMDSchemaVersion version)
        {
            // Whatever happens after this check, streamIn is closed in the finally block, so
            // callers must not reuse it.
            if (streamIn == null) {
                return null; ;
            }

            try {

                // Get the schema from the file that we're loading
                version = GetEDMDVersion(streamIn);
                // Deserializing must start from byte 0 because version detection read ahead into
                // the stream.
                streamIn.Seek(0, SeekOrigin.Begin);

                SendInformation innerClass = new SendInformation();

                if (version == Namespaces.EDMDSchemaVersion.v12)
                {
                    // The v12 path deserializes the whole object and attaches no unknown-node
                    // handlers.
                    XmlSerializer xs = new XmlSerializer(innerClass.GetType());
                    innerClass = (SendInformation)xs.Deserialize(streamIn); 
                }
                else {
                    EDMDDataSet data = new EDMDDataSet();
                    XmlSerializer xs = new XmlSerializer(data.GetType());
                    xs.UnknownAttribute += new XmlAttributeEventHandler(Serializer_UnknownAttribute);
                    xs.UnknownElement += new XmlElementEventHandler(Serializer_UnknownElement);
                    xs.UnknownNode += new XmlNodeEventHandler(Serializer_UnknownNode);
                    xs.UnreferencedObject += new UnreferencedObjectEventHandler(Serializer_UnreferencedObject);
                    try {
                        data = (EDMDDataSet)xs.Deserialize(streamIn);
                    }
                    catch {
                        // There's something wrong with V3.0
                        // Retry with the alternative namespaces
                        Namespaces.SwapVersion(Namespaces.EDMDSchemaVersion.v12);
                        data = new EDMDDataSet();
                        xs = new XmlSerializer(data.GetType());
                        Stream newstream = ReplaceNamespacesInStream(streamIn);
                        data = (EDMDDataSet)xs.Deserialize(newstream);
                        Namespaces.SwapVersion(version);
                    }

                    innerClass.DataSet = data;
                }

                if (innerClass.DataSet != null) {
                    innerClass.DataSet.SetVersion(version);
                }

                return innerClass;
            }
            catch (Exception ex) {
                // Errors are shown in a message box and the method falls through to return null.
                MessageBox.Show("Load error: " + ex.ToString());
            }
            finally {
                streamIn.Close();
            }
            return null;
        }

        /// <summary>
        /// A new instance always carries an empty data set, so Save can write it and Load can fill
        /// it.
        /// </summary>
        public SendInformation()
        {
            DataSet = new EDMDDataSet();
        }
    }
}
