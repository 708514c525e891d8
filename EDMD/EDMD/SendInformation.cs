/*
 * Reads and writes EDMD instances as XML, either as a plain file or as an .idz archive holding an
 * .idx entry. Version 1.2 content maps to the SendInformation wrapper as the XML root, while 2.0
 * and 3.0 content maps directly to its EDMDDataSet. Save, version detection and both Load
 * overloads share the static Namespaces.SchemaNo setting: detection writes the found version into
 * it, Save writes the requested version into it, and every table of namespace strings is read
 * under whatever version it holds at that moment. Loading a file first detects the version from
 * path segments in the text. It may then rewrite the file on disk for one foundation-URI pattern,
 * and it sends files whose SendInformation line carries the Namespaces2 administration URI through
 * a text rewrite and XmlDocument cleanup. Otherwise it deserializes directly, and if that fails
 * for a data set, it retries on a copy whose first 2.0/3.0 marker line has been swapped.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Serialization;
using cwOPTDEF;

namespace EDMD
{
    /// <summary>
    /// Container object for a complete EDMD instance.  Consists of a single DataSet object containing details of all
    /// data objects in the EDMD instance.
    /// </summary>
    [EDMDRoot("ws")]
    public class SendInformation
    {
        /// <summary>
        /// Static, so shared by every load in the process: Serializer_UnknownNode overwrites it
        /// with the object being filled when the serializer met an unknown node, so together with
        /// LastUnknownName it keeps only the most recent such event.
        /// </summary>
        private static object LastUnknownObject = null;
        /// <summary>
        /// Local name of the most recent unknown node reported during deserialization, paired with
        /// LastUnknownObject; it stays empty until the first such event.
        /// </summary>
        private static string LastUnknownName = "";

        /// <summary>
        /// Represents the EDMD instance model.
        /// </summary>
        [EDMDElement("foundation")]
        public EDMDDataSet DataSet;

        /// <summary>
        /// Starts with an empty EDMDDataSet so DataSet can be used at once; both Load overloads
        /// replace it with the deserialized set when the version is not 1.2.
        /// </summary>
        public SendInformation()
        {
            DataSet = new EDMDDataSet();
        }

        /// <summary>
        /// Returns all namespace strings from current object (e.g., namespaces prior to calling Save())
        /// </summary>
        /// <param name="obj">EDMDDataSet object</param>
        /// <returns>String array containing namespaces</returns>
        public string[] GetAllNamespaces(object obj)
        {
            // Collects the Namespace of each XmlTypeAttribute on the object's runtime type,
            // including inherited ones since GetCustomAttributes is called with true; the array
            // starts null and stays null when the type has no such attribute, so callers receive
            // null rather than an empty array.
            string[] NS = null;
            int nNMax = 0;

            foreach (Attribute attr in obj.GetType().GetCustomAttributes(true))
            {
                // Exact type comparison, so an attribute whose class derives from XmlTypeAttribute
                // is not counted.
                if (typeof(System.Xml.Serialization.XmlTypeAttribute) == attr.GetType())
                {
                    // Array.Resize on a null array allocates a new one, so the first match yields
                    // a one-element array and each later match grows it by one, e.g. two
                    // attributes end with length 2 and nNMax 2.
                    Array.Resize(ref NS, nNMax + 1);
                    NS[nNMax] = ((System.Xml.Serialization.XmlTypeAttribute)(attr)).Namespace;
                    nNMax++;
                }
            }
            return NS;
        }

        /// <summary>
        /// Retrieves namespace using either v2.0 or v3.0 namespace, based on selection in Options.
        /// Given a specifically defined instance version, this will return the alternative namespaces,
        /// used to serialize data into the alternate version.
        /// </summary>
        /// <param name="ns">XML Serializer namespaces</param>
        /// <returns>Set of namespace QNames</returns>
        /// 
        private System.Xml.Serialization.XmlSerializerNamespaces GetAlternativeNamespace(XmlSerializerNamespaces ns)
        {
            // Builds the prefix set for the other of 2.0 and 3.0 by switching the shared SchemaNo,
            // reading each Namespaces value while it is switched, then putting the saved value
            // back, so the caller's setting is unchanged on return.
            System.Xml.Serialization.XmlSerializerNamespaces queue =
                new System.Xml.Serialization.XmlSerializerNamespaces();
            // Saved so the global setting can be restored after the reads below.
            Namespaces.EDMDSchemaVersion swap = Namespaces.SchemaNo;

            //Set alternative
            if (Namespaces.SchemaNo == Namespaces.EDMDSchemaVersion.v20)
            {
                Namespaces.SchemaNo = Namespaces.EDMDSchemaVersion.v30;
            }
            else
            {
                // Any value other than v20, v30 and v12 alike, switches to v20; e.g. SchemaNo v30
                // yields the set read under v20, and so does v12.
                Namespaces.SchemaNo = Namespaces.EDMDSchemaVersion.v20;
            }

            //Get alternative
            queue.Add("administration", Namespaces.administration);
            // The same fifteen prefixes in the same order as Save registers, so the result has the
            // same shape as Save's set, only for the other version.
            queue.Add("annotation", Namespaces.annotation);
            queue.Add("computational", Namespaces.computational);
            queue.Add("external", Namespaces.external);
            queue.Add("foundation", Namespaces.foundation);
            queue.Add("d2", Namespaces.d2);
            queue.Add("grouping", Namespaces.grouping);
            queue.Add("material", Namespaces.material);
            queue.Add("pdm", Namespaces.pdm);
            // The XML prefix is property while the Namespaces member is prop;
            // GetAndReplaceNamespaces and LoadFromProE use the same pairing.
            queue.Add("property", Namespaces.prop);
            queue.Add("text", Namespaces.text);
            queue.Add("ws", Namespaces.ws);
            queue.Add("xsi", Namespaces.xsi);
            queue.Add("xsd", Namespaces.xsd);
            queue.Add("idx", Namespaces.idx);

            //Reset to original
            Namespaces.SchemaNo = swap;
            return queue;
        }

        /// <summary>
        /// Serializes EDMD instance to file.
        /// </summary>
        /// <param name="FilenameIn">Path to output file</param>
        /// <param name="version">Version of namespaces for data serialization.</param>
        /// <param name="ignoreOptions">Ignore the file save options in this call</param>
        /// <returns>TRUE=Successful file save</returns>
        /// 
        public bool Save(string FilenameIn, Namespaces.EDMDSchemaVersion version, bool ignoreOptions)
        {
            // Filled only when output goes to an .idz archive: the entry name inside the archive
            // and the archive's own path.
            string zipEntryName = "";
            string zipFileName = "";
            // Defaults to the whole SendInformation object; for every version except 1.2 it is
            // replaced by DataSet below, which decides the XML root element.
            object container = this;

            try
            {
                //Correct namespace
                System.Xml.Serialization.XmlSerializerNamespaces ns =
                    new System.Xml.Serialization.XmlSerializerNamespaces();
                // Writes the requested version into the shared SchemaNo before the namespace
                // strings are read; it is not restored, so SchemaNo still holds this version after
                // Save returns.
                Namespaces.SchemaNo = version;
                // Registering each prefix makes XmlSerializer emit these declarations on the root
                // element and use these prefixes instead of generated ones.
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

                Stream file = null;

                // With ignoreOptions the file name alone decides the format; otherwise
                // EDMDMain.SaveAsIDZ decides, and the archive path comes from
                // EDMDMain.GetFilenameFromOptions.
                if (ignoreOptions)
                {
                    // Case-insensitive through ToUpper; a name not ending in IDZ, e.g. board.idx
                    // or board.xml, is written straight to disk, and FileMode.Create overwrites an
                    // existing file.
                    if (!FilenameIn.ToUpper().EndsWith("IDZ"))
                    {
                        file = new FileStream(FilenameIn, FileMode.Create);
                    }
                    else
                    {
                        // Archive output is built in memory first and handed to
                        // Zip.CreateZipFromStream once serialization is done.
                        file = new MemoryStream();
                        if (zipFileName == "")
                            zipFileName = FilenameIn;
                        // The entry keeps the base name with an .idx extension, e.g. saving
                        // board.idz gives the entry board.idx inside the archive board.idz.
                        zipEntryName = Path.GetFileNameWithoutExtension(FilenameIn) + ".idx";
                    }
                }
                else
                {
                    bool bSaveIDZ = EDMDMain.SaveAsIDZ();

                    if (!bSaveIDZ)
                    {
                        file = new FileStream(FilenameIn, FileMode.Create);
                    }
                    else
                    {
                        file = new MemoryStream();
                        if (zipFileName == "")
                            zipFileName = EDMDMain.GetFilenameFromOptions(FilenameIn);
                        // The entry name is taken from FilenameIn even though the archive path
                        // comes from the options helper, so the two base names can differ.
                        zipEntryName = Path.GetFileNameWithoutExtension(FilenameIn) + ".idx";
                    }
                }

                StreamWriter sw = new StreamWriter(file);
                XmlTextWriter writer = new XmlTextWriter(sw);
                writer.Formatting = Formatting.Indented;
                // Writes the XML declaration with standalone set to no.
                writer.WriteStartDocument(false);

                // Version 1.2 keeps SendInformation as root while 2.0 and 3.0 serialize DataSet
                // directly, which is the same split Load uses when choosing a serializer type.
                if (version != Namespaces.EDMDSchemaVersion.v12)
                {
                    container = this.DataSet;
                }

                XmlSerializer xmlS = new XmlSerializer(container.GetType());
                try
                {
                    // Passing ns here is what gives the output the prefixes registered above.
                    xmlS.Serialize(writer, container, ns);
                }
                catch
                {
                    // On any failure of the first attempt, retries with an override that places
                    // the root element in the foundation namespace of the current SchemaNo; a
                    // failure of this second attempt reaches the outer catch.
                    System.Xml.Serialization.XmlAttributeOverrides overRide =
                        new System.Xml.Serialization.XmlAttributeOverrides();

                    System.Xml.Serialization.XmlRootAttribute RootAttrSpecify = new System.Xml.Serialization.XmlRootAttribute();
                    System.Xml.Serialization.XmlAttributes xmlAttr = new System.Xml.Serialization.XmlAttributes();
                    RootAttrSpecify.Namespace = Namespaces.foundation;
                    xmlAttr.XmlRoot = RootAttrSpecify;
                    overRide.Add(container.GetType(), xmlAttr);
                    xmlS = new XmlSerializer(container.GetType(), overRide);
                    xmlS.Serialize(writer, container, ns);
                }

                // Only the archive branches create a MemoryStream, so this type test picks out
                // .idz output.
                if (file.GetType() == typeof(MemoryStream))
                {
                    Zip.CreateZipFromStream(zipEntryName, zipFileName, true, file);
                }

                // Closing the StreamWriter also closes the FileStream or MemoryStream beneath it.
                sw.Close();
            }
            catch (Exception e)
            {
                // Any exception, from file creation, serialization or zipping, is shown in a
                // message box and turned into a false result rather than rethrown.
                MessageBox.Show("Save error: " + e.ToString());
                return (false);
            }

            return (true);
        }

        /// <summary>
        /// Corrects UserProperty nodes that may contain unsupported data.
        /// </summary>
        /// <param name="xmlD">XML doc</param>
        /// 
        public static void RemoveUnsupportedNodes(XmlDocument xmlD)
        {
            // Matches are gathered first and replaced in a second loop because
            // GetElementsByTagName returns a live list, and removing nodes while enumerating it
            // would disturb the enumeration.
            ArrayList replaceNodes = new ArrayList();
            XmlNode replacementNode = null;

            // Matches by qualified name, so only elements written with the foundation prefix are
            // found; the same element under another prefix is not.
            XmlNodeList Nodes = xmlD.GetElementsByTagName("foundation:UserProperty");

            if (Nodes != null)
            {
                foreach (XmlNode n in Nodes)
                {
                    // A matched node without an xsi:type attribute is left as it is.
                    if ((n.Attributes["xsi:type"] != null) && (n.Attributes["xsi:type"].Value == "property:EDMDUserAnyProperty"))
                    {
                        replaceNodes.Add(n);
                    }
                }

                foreach (XmlNode rn in replaceNodes)
                {
                    XmlNode parentNode = rn.ParentNode;
                    // The new element keeps the old node's namespace URI but takes the name
                    // UserProperty2; only InnerXml is copied, so the old node's attributes,
                    // xsi:type included, are not carried over.
                    replacementNode = xmlD.CreateNode(rn.NodeType, "foundation:UserProperty2", rn.NamespaceURI);
                    replacementNode.InnerXml = rn.InnerXml;
                    parentNode.RemoveChild(rn);
                    // AppendChild places the replacement after all other children, so it moves to
                    // the end of its parent instead of keeping the old position.
                    parentNode.AppendChild(replacementNode);
                }
            }
        }

        /// <summary>
        /// Scans XML node for all namespaces and creates hashtable with prefix and values.
        /// </summary>
        /// <param name="n">XML node</param>
        /// <returns>Hashtable</returns>
        /// 
        private static Hashtable GetAndReplaceNamespaces(XmlNode n)
        {
            // Maps each namespace URI declared on the node to the standard URI for the same
            // prefix, e.g. a node declaring xmlns:pdm with some other URI gives the entry from
            // that URI to Namespaces.pdm, and the declaration itself is rewritten to
            // Namespaces.pdm.
            Hashtable nodeList = new Hashtable();

            if (n != null)
            {
                if (n.Attributes.GetNamedItem("xmlns:ws") != null)
                {
                    // The old URI is the key, so Hashtable.Add throws ArgumentException when two
                    // of the listed prefixes on the node carry the same URI.
                    nodeList.Add(n.Attributes["xmlns:ws"].Value, Namespaces.ws);
                    n.Attributes["xmlns:ws"].Value = Namespaces.ws;
                }

                if (n.Attributes.GetNamedItem("xmlns:xsi") != null)
                {
                    nodeList.Add(n.Attributes["xmlns:xsi"].Value, Namespaces.xsi);
                    n.Attributes["xmlns:xsi"].Value = Namespaces.xsi;
                }

                if (n.Attributes.GetNamedItem("xmlns:xsd") != null)
                {
                    nodeList.Add(n.Attributes["xmlns:xsd"].Value, Namespaces.xsd);
                    n.Attributes["xmlns:xsd"].Value = Namespaces.xsd;
                }

                if (n.Attributes.GetNamedItem("xmlns:administration") != null)
                {
                    nodeList.Add(n.Attributes["xmlns:administration"].Value, Namespaces.administration);
                    n.Attributes["xmlns:administration"].Value = Namespaces.administration;
                }

                if (n.Attributes.GetNamedItem("xmlns:annotation") != null)
                {
                    nodeList.Add(n.Attributes["xmlns:annotation"].Value, Namespaces.annotation);
                    n.Attributes["xmlns:annotation"].Value = Namespaces.annotation;
                }

                if (n.Attributes.GetNamedItem("xmlns:computational") != null)
                {
                    nodeList.Add(n.Attributes["xmlns:computational"].Value, Namespaces.computational);
                    n.Attributes["xmlns:computational"].Value = Namespaces.computational;
                }

                if (n.Attributes.GetNamedItem("xmlns:d2") != null)
                {
                    nodeList.Add(n.Attributes["xmlns:d2"].Value, Namespaces.d2);
                    n.Attributes["xmlns:d2"].Value = Namespaces.d2;
                }

                if (n.Attributes.GetNamedItem("xmlns:external") != null)
                {
                    nodeList.Add(n.Attributes["xmlns:external"].Value, Namespaces.external);
                    n.Attributes["xmlns:external"].Value = Namespaces.external;
                }

                if (n.Attributes.GetNamedItem("xmlns:foundation") != null)
                {
                    nodeList.Add(n.Attributes["xmlns:foundation"].Value, Namespaces.foundation);
                    n.Attributes["xmlns:foundation"].Value = Namespaces.foundation;
                }

                if (n.Attributes.GetNamedItem("xmlns:grouping") != null)
                {
                    nodeList.Add(n.Attributes["xmlns:grouping"].Value, Namespaces.grouping);
                    n.Attributes["xmlns:grouping"].Value = Namespaces.grouping;
                }

                if (n.Attributes.GetNamedItem("xmlns:material") != null)
                {
                    nodeList.Add(n.Attributes["xmlns:material"].Value, Namespaces.material);
                    n.Attributes["xmlns:material"].Value = Namespaces.material;
                }

                if (n.Attributes.GetNamedItem("xmlns:pdm") != null)
                {
                    nodeList.Add(n.Attributes["xmlns:pdm"].Value, Namespaces.pdm);
                    n.Attributes["xmlns:pdm"].Value = Namespaces.pdm;
                }

                if (n.Attributes.GetNamedItem("xmlns:property") != null)
                {
                    nodeList.Add(n.Attributes["xmlns:property"].Value, Namespaces.prop);
                    n.Attributes["xmlns:property"].Value = Namespaces.prop;
                }

                if (n.Attributes.GetNamedItem("xmlns:text") != null)
                {
                    nodeList.Add(n.Attributes["xmlns:text"].Value, Namespaces.text);
                    n.Attributes["xmlns:text"].Value = Namespaces.text;
                }

                // After the declarations are rewritten, the walk removes every attribute whose
                // name starts with xmlns from this node and from all its descendants.
                ReplaceNodeNamespace(n, nodeList);
            }

            // Empty when n is null or declares none of the listed prefixes.
            return (nodeList);
        }

        /// <summary>
        /// Determines if an EDMD file is a ProE instance, meaning its namespace prefixes are different from those
        /// specified by the standard.
        /// </summary>
        /// <param name="FilenameIn">ProE file</param>
        /// <param name="className">Class name</param>
        /// <returns>True=File is a ProE file</returns>
        public static bool IsProEFile(string FilenameIn, string className)
        {
            //Read line-by-line until found
            StreamReader sr = new StreamReader(FilenameIn);
            // bFound ends the scan at the first non-empty line containing className; only that
            // line is tested, and a file without such a line gives false.
            bool bFound = false;
            bool bProE = false;

	        string line = "";

            while (!sr.EndOfStream && (!bFound))
            {
                line = sr.ReadLine();

                if ((line != "") && (line.Contains(className)))
                {
                    // Judged by the Namespaces2 administration URI alone; the other Namespaces2
                    // entries are not checked here.
                    bProE = line.Contains(Namespaces2.administration);
                    bFound = true;
                }
            }

            sr.Close();
            sr.Dispose();

            return (bProE);
        }

        /// <summary>
        /// Determines version of EDMD instance based on instance contents.
        /// </summary>
        /// <param name="fileNameIn">File to determine version</param>
        /// <returns>Version</returns>
        /// 
        public static Namespaces.EDMDSchemaVersion GetEDMDVersion(string fileNameIn)
        {
            // An archive (.idz) is judged by its first .idx, as Load reads it.
            if (fileNameIn.ToUpper().EndsWith("IDZ"))
            {
                // Only the first extracted .idx stream is examined; when extraction yields null,
                // the stream overload returns v12.
                DateTime[] dates = null;
                string[] names = null;
                Stream[] streams = Zip.ExtractZipToStreams(fileNameIn, "idx", true, ref dates, ref names);
                return GetEDMDVersion(streams == null ? null : streams[0]);
            }
            // Passing true makes the reader close afterwards, so the file is released before Load
            // opens it again.
            return (GetEDMDVersion(new StreamReader(fileNameIn), true));
        }

        /// <summary>
        /// Determines version of EDMD instance in stream, based on instance contents.
        /// </summary>
        /// <param name="streamIn">Stream to determine version</param>
        /// <returns>Version</returns>
        /// 
        public static Namespaces.EDMDSchemaVersion GetEDMDVersion(System.IO.Stream streamIn)
        {
            // A missing stream counts as 1.2, the same default used when no version marker is
            // found.
            if (streamIn == null)
            {
                return (Namespaces.EDMDSchemaVersion.v12);
            }

            // Rewinds first so detection starts at the top whatever position the caller left; the
            // stream must be seekable.
            streamIn.Seek(0, SeekOrigin.Begin);

            // closeStream false keeps the caller's stream open and rewound for deserialization
            // after detection.
            return (GetEDMDVersion(new StreamReader(streamIn), false));
        }

        /// <summary>
        /// Replaces the namespaces in a stream with the opposite namespace versions, v20 if incoming is v30, and vice versa.
        /// </summary>
        /// <param name="streamIn">Stream to replace namespaces for.</param>
        /// <returns>Stream with namespaces changed</returns>
        /// 
        public static System.IO.Stream ReplaceNamespacesInStream(System.IO.Stream streamIn)
        {
            // Pre-sized to the input length, which must fit in an int; the result is a new stream
            // and the input is not closed here.
            MemoryStream streamOut = new MemoryStream((int)streamIn.Length);

            StreamReader sr = new StreamReader(streamIn);
            StreamWriter sw = new StreamWriter(streamOut);
            string line = "";
            bool bChanged = false;
            // Path segments used as version markers; only the first non-empty line containing
            // either one is changed, and every later line is copied unchanged.
            string oldNs = "/2.0/";
            string newNs = "/3.0/";

            streamIn.Seek(0, SeekOrigin.Begin);

            while (!sr.EndOfStream)
            {
                line = sr.ReadLine();

                if ((!bChanged) && (line != ""))
                {
                    // 3.0 is tested first, and Replace changes every occurrence on the matched
                    // line, so a root element that declares all its namespaces on one line is
                    // switched as a whole, e.g. each /3.0/ on it becomes /2.0/.
                    if (line.ToUpper().Contains(newNs))
                    {
                        line = line.Replace(newNs, oldNs);
                        bChanged = true;
                    }
                    else if (line.ToUpper().Contains(oldNs))
                    {
                        line = line.Replace(oldNs, newNs);
                        bChanged = true;
                    }
                }

                // WriteLine ends each line with the platform newline, so the output's line endings
                // can differ from the input's.
                sw.WriteLine(line);
            }

            // Flush moves buffered text into streamOut before it is rewound, so the caller reads
            // the full content from the start.
            sw.Flush();
            sw.BaseStream.Seek(0, SeekOrigin.Begin);

            return (streamOut);
        }

        /// <summary>
        /// Determines version of EDMD instance based on instance contents from a stream interface instance.
        /// </summary>
        /// <param name="sr">Stream interface to determine the version from</param>
        /// <param name="closeStream">Close and dispose of stream reader after method call.</param>
        /// <returns>Version</returns>
        /// 
        private static Namespaces.EDMDSchemaVersion GetEDMDVersion(StreamReader sr, bool closeStream)
        {
            bool bFound = false;
            // Stays v12 when no line carries any of the three markers.
            Namespaces.EDMDSchemaVersion returnVersion = Namespaces.EDMDSchemaVersion.v12;

            //1.2
            Namespaces.SchemaNo = Namespaces.EDMDSchemaVersion.v12;
            // SchemaNo is set to v12 and then v20 here, and finally to the detected version at the
            // end.
            string V12 = "/1.2.0/";

            //2.0
            Namespaces.SchemaNo = Namespaces.EDMDSchemaVersion.v20;
            string V20 = "/2.0/";
            string V30 = "/3.0/";

            string line = "";

            while (!sr.EndOfStream && (!bFound))
            {
                line = sr.ReadLine();

                if (line != "")
                {
                    // Checks run from 3.0 down, and the first non-empty line with any marker
                    // decides, e.g. a root line containing /3.0/ gives v30 even if later lines
                    // mention /2.0/.
                    if (line.ToUpper().Contains(V30))
                    {
                        returnVersion = Namespaces.EDMDSchemaVersion.v30;
                        bFound = true;
                    }
                    else if (line.ToUpper().Contains(V20))
                    {
                        returnVersion = Namespaces.EDMDSchemaVersion.v20;
                        bFound = true;
                    }
                    else if (line.ToUpper().Contains(V12))
                    {
                        returnVersion = Namespaces.EDMDSchemaVersion.v12;
                        bFound = true;
                    }
                }
            }

            // File callers pass true so the file handle is released; stream callers pass false and
            // get their stream rewound for the next read.
            if (closeStream)
            {
                sr.Close();
                sr.Dispose();
            }
            else
            {
                sr.BaseStream.Seek(0, SeekOrigin.Begin);
            }

            // Every detection therefore leaves the shared SchemaNo equal to the version it
            // returns.
            Namespaces.SchemaNo = returnVersion;
            return (returnVersion);
        }

        /// <summary>
        /// Determines if EDMD input file is an Allegro ECAD file.
        /// </summary>
        /// <param name="FilenameIn">File to check</param>
        /// <returns>True=Allegro ECAD</returns>
        /// 
        public static bool IsAllegroChange(string FilenameIn)
        {
            //Read line-by-line until found
            StreamReader sr = new StreamReader(FilenameIn);
            // Stops at the first non-empty line that declares the foundation prefix, compared in
            // lower case; a file without such a line gives false.
            bool bFound = false;
            bool bAllegro = false;

	        string line = "";

            while (!sr.EndOfStream && (!bFound))
            {
                line = sr.ReadLine();

                if (line != "" && line.ToLower().Contains("xmlns:foundation"))
                {
                    // True only when that line binds the foundation prefix to the ws namespace URI
                    // of 2.0 or of 3.0.
                    bAllegro = line.ToLower().Contains("xmlns:foundation=\"http://www.prostep.org/ecad-mcad/edmd/2.0/ws\"");

                    if (!bAllegro)
                    {
                        bAllegro = line.ToLower().Contains("xmlns:foundation=\"http://www.prostep.org/ecad-mcad/edmd/3.0/ws\"");
                    }

                    bFound = true;
                }
            }

            sr.Close();
            sr.Dispose();

            return (bAllegro);
        }

        /// <summary>
        /// Replaces incorrect namespaces with the standards-compliant namespaces for Allegro ECAD.
        /// </summary>
        /// <param name="FilenameIn">File to correct</param>
        /// 
        public static void CorrectAllegroFile(string FilenameIn)
        {
            // Rewrites the file on disk in place: a foundation prefix bound to the ws URI is
            // rebound to the foundation URI of the same version, with 2.0 checked before 3.0.
            string text = System.IO.File.ReadAllText(FilenameIn);

            if (text.Contains("xmlns:foundation=\"http://www.prostep.org/ecad-mcad/edmd/2.0/ws\""))
            {
                text = text.Replace("xmlns:foundation=\"http://www.prostep.org/ecad-mcad/edmd/2.0/ws\"", "xmlns:foundation=\"http://www.prostep.org/ecad-mcad/edmd/2.0/foundation\"");
            }
            else if (text.Contains("xmlns:foundation=\"http://www.prostep.org/ecad-mcad/edmd/3.0/ws\""))
            {
                text = text.Replace("xmlns:foundation=\"http://www.prostep.org/ecad-mcad/edmd/3.0/ws\"", "xmlns:foundation=\"http://www.prostep.org/ecad-mcad/edmd/3.0/foundation\"");
            }

            // The file is written back even when neither pattern matched; the version segment is
            // kept, so GetEDMDVersion still finds the same version afterwards.
            System.IO.File.WriteAllText(FilenameIn, text);
        }

        /// <summary>
        /// Serializes designated file to object, correcting invalid portions of instances generated by Pro/E.
        /// </summary>
        /// <param name="FilenameIn">Path to EDMD instance</param>
        /// <param name="version">Namespace version.</param>
        /// <returns></returns>
        public static SendInformation LoadFromProE(string FilenameIn, Namespaces.EDMDSchemaVersion version)
        {
            //Setup stream
            MemoryStream ms = new MemoryStream();
            // The writer fills ms, which is handed to Load; Load closes ms in its finally block.
            StreamWriter sw = new StreamWriter(ms);
            XmlDocument baseDoc = new XmlDocument();
            string text = System.IO.File.ReadAllText(FilenameIn);

            // Plain text replacement of each Namespaces2 URI by the Namespaces URI for the current
            // SchemaNo, so occurrences anywhere in the text change, not only those in xmlns
            // declarations.
            text = text.Replace(Namespaces2.administration, Namespaces.administration);
            text = text.Replace(Namespaces2.annotation, Namespaces.annotation);
            text = text.Replace(Namespaces2.computational, Namespaces.computational);
            text = text.Replace(Namespaces2.d2, Namespaces.d2);
            text = text.Replace(Namespaces2.external, Namespaces.external);
            text = text.Replace(Namespaces2.foundation, Namespaces.foundation);
            text = text.Replace(Namespaces2.grouping, Namespaces.grouping);
            text = text.Replace(Namespaces2.material, Namespaces.material);
            text = text.Replace(Namespaces2.pdm, Namespaces.pdm);
            text = text.Replace(Namespaces2.prop, Namespaces.prop);
            text = text.Replace(Namespaces2.text, Namespaces.text);
            text = text.Replace(Namespaces2.ws, Namespaces.ws);
            text = text.Replace(Namespaces2.xsd, Namespaces.xsd);
            text = text.Replace(Namespaces2.xsi, Namespaces.xsi);
            // LoadXml throws on malformed text, and that exception leaves this method because
            // nothing here catches it.
            baseDoc.LoadXml(text);

            // Renames UserProperty elements typed as EDMDUserAnyProperty before the serializer
            // sees them.
            RemoveUnsupportedNodes(baseDoc);

            sw.Write(baseDoc.OuterXml);
            // Flush is required so ms holds the whole document before Load rewinds and reads it;
            // the version passed in is overwritten by Load's own detection.
            sw.Flush();

            //Load data
            return (Load(ms, ref version));
        }

        /// <summary>
        /// Normalizes namespaces in document so that they are all the same object.
        /// </summary>
        /// <param name="n">Root XML node</param>
        /// <param name="nodeList">Hash table containing names and values for namespaces.</param>
        /// 
        private static void ReplaceNodeNamespace(XmlNode n, Hashtable nodeList)
        {
            // Walks depth first, children before the node itself, removing from each node every
            // attribute whose name begins with xmlns, which covers prefixed declarations and a
            // default xmlns alike.
            if (n != null)
            {
                //Children
                if (n.ChildNodes != null)
                {
                    foreach (XmlNode cn in n.ChildNodes)
                    {
                        ReplaceNodeNamespace(cn, nodeList);
                    }
                }

                //Attributes
                if (n.Attributes != null)
                {
                    //See if standard namespace already in tag
                    foreach (XmlAttribute att in n.Attributes)
                    {
                        if (att.Name.StartsWith("xmlns"))
                        {
                            n.Attributes.Remove(att);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Attached as the UnknownElement handler in Load: a Value element that the serializer
        /// cannot map onto an EDMDAccept has its text copied into EDMDAccept.Value, and other
        /// unknown elements are ignored.
        /// </summary>
        public static void Serializer_UnknownElement(object sender, XmlElementEventArgs e)
        {
            if (!String.IsNullOrEmpty(e.Element.LocalName))
            {
                if ((e.ObjectBeingDeserialized != null) &&
                    (e.ObjectBeingDeserialized.GetType() == typeof(EDMDAccept)) && (e.Element.LocalName == "Value"))
                {
                    ((EDMDAccept)e.ObjectBeingDeserialized).Value = e.Element.InnerText;
                }
            }
        }

        /// <summary>
        /// Stores the object and local name of the latest unknown node in the static fields,
        /// replacing the previous pair.
        /// </summary>
        private static void Serializer_UnknownNode(object sender, XmlNodeEventArgs e)
        {
            LastUnknownObject = e.ObjectBeingDeserialized;
            LastUnknownName = e.LocalName;
            string lineNo = e.LineNumber.ToString();
        }

        private static void Serializer_UnknownAttribute(object sender, XmlAttributeEventArgs e)
        {
            string lineNo = e.LineNumber.ToString();
        }

        private static void Serializer_UnreferencedObject(object sender, UnreferencedObjectEventArgs e)
        {
            string lineNo = e.UnreferencedId.ToString();
        }

        /// <summary>
        /// Deserializes an XML document into the object.
        /// </summary>
        /// <param name="FilenameIn">File containing EDMD instance.</param>
        /// <param name="version">Namespace version of file.</param>
        /// <returns></returns>
        ///
        public static SendInformation Load(string FilenameIn, ref Namespaces.EDMDSchemaVersion version)
        {
            // Filled by Zip.ExtractZipToStreams with the entries' names and times; this method
            // uses only the returned streams.
            string[] fileNames = null;
            DateTime[] dtTimes = null;

            // For an archive only the first .idx entry is loaded and every extracted stream is
            // closed afterwards; if extraction yields null, the code below treats the archive path
            // as a plain XML file.
            if (FilenameIn.ToUpper().EndsWith("IDZ"))
            {
                Stream[] streamOut = Zip.ExtractZipToStreams(FilenameIn, "idx", true, ref dtTimes, ref fileNames);
                if (streamOut != null)
                {
                    // The stream overload detects the version itself and writes it back through
                    // version.
                    SendInformation returnObj = Load(streamOut[0], ref version);

                    foreach (Stream foo in streamOut)
                    {
                        foo.Close();
                    }

                    return (returnObj);
                }
            }

            // Detection runs before the Allegro rewrite below, which keeps the version segment, so
            // the result still holds afterwards.
            version = GetEDMDVersion(FilenameIn);
            Namespaces.SchemaNo = version;

            SendInformation data = new SendInformation();

            // A matching file is modified on disk before it is read, so the caller's file changes.
            if (IsAllegroChange(FilenameIn))
            {
                CorrectAllegroFile(FilenameIn);
            }

            // Such files go through the text rewrite path and never reach the FileStream below.
            if (IsProEFile(FilenameIn, "SendInformation"))
            {
                return (LoadFromProE(FilenameIn, version));
            }

            FileStream fs = new FileStream(FilenameIn, FileMode.Open, FileAccess.Read);

            try
            {
                // 1.2 files have SendInformation as root and the others EDMDDataSet, matching the
                // split in Save.
                if (version == Namespaces.EDMDSchemaVersion.v12)
                {
                    XmlSerializer xmlS = new XmlSerializer(data.GetType());
                    xmlS.UnknownAttribute += new XmlAttributeEventHandler(Serializer_UnknownAttribute);
                    xmlS.UnknownElement += new XmlElementEventHandler(Serializer_UnknownElement);
                    xmlS.UnknownNode += new XmlNodeEventHandler(Serializer_UnknownNode);
                    xmlS.UnreferencedObject += new UnreferencedObjectEventHandler(Serializer_UnreferencedObject);
                    data = (SendInformation)xmlS.Deserialize(fs);
                }
                else
                {
                    EDMDDataSet dataIn = new EDMDDataSet();
                    XmlSerializer xmlS = new XmlSerializer(dataIn.GetType());
                    xmlS.UnknownAttribute += new XmlAttributeEventHandler(Serializer_UnknownAttribute);
                    xmlS.UnknownElement += new XmlElementEventHandler(Serializer_UnknownElement);
                    xmlS.UnknownNode += new XmlNodeEventHandler(Serializer_UnknownNode);
                    xmlS.UnreferencedObject += new UnreferencedObjectEventHandler(Serializer_UnreferencedObject);

                    try
                    {
                        dataIn = (EDMDDataSet)xmlS.Deserialize(fs);
                        // Stored here after a successful first attempt; the fallback below swaps
                        // based on whatever value mPrevSchemaNo holds at that time.
                        Namespaces.mPrevSchemaNo = version;
                    }
                    catch (Exception)
                    {
                        //Swap namespace
                        Namespaces.SwapVersion(Namespaces.mPrevSchemaNo);

                        //Create with wrong version
                        dataIn = new EDMDDataSet();
                        xmlS = new XmlSerializer(dataIn.GetType());
                        // ReplaceNamespacesInStream rewinds fs itself, so the partly read
                        // FileStream is read again from the start, with the markers on its first
                        // matching line swapped.
                        Stream streamTemp = SendInformation.ReplaceNamespacesInStream(fs);
                        dataIn = (EDMDDataSet)xmlS.Deserialize(streamTemp);

                        //Re-swap namespace
                        Namespaces.SwapVersion(version);
                    }

                    data.DataSet = dataIn;
                }

                //At this point, we need to indicate the EDMD file version of all objects for correct Vocuboid serialization.
                if (data.DataSet != null)
                {
                    // Applied after either path so that the objects in the data set carry the
                    // detected version.
                    data.DataSet.SetVersion(version);
                }

                return (data);

            }
            catch (Exception)
            {
                //Fall through
            }
            finally
            {
                // Runs on success and failure alike, releasing the file.
                fs.Close();
            }

            // Reached only after an exception, which was swallowed without a message, so callers
            // must treat null as a failed load.
            return (null);
        }

        /// <summary>
        /// Deserializes an XML document into the object.
        /// </summary>
        /// <param name="streamIn">Stream containing EDMD introduction.</param>
        /// <param name="version">Namespace version of stream.</param>
        /// <returns></returns>
        /// 
        public static SendInformation Load(Stream streamIn, ref Namespaces.EDMDSchemaVersion version)
        {
            // A null stream gives null without changing version.
            if (streamIn == null)
            {
                return (null);
            }

            try
            {
                // Detection also sets SchemaNo and rewinds the stream; the Seek after it puts the
                // stream at the start again before deserializing.
                version = GetEDMDVersion(streamIn);
                streamIn.Seek(0, SeekOrigin.Begin);

                SendInformation data = new SendInformation();

                // The 1.2 path attaches none of the unknown-node handlers that the data set path
                // uses.
                if (version == Namespaces.EDMDSchemaVersion.v12)
                {
                    XmlSerializer xmlS = new XmlSerializer(data.GetType());
                    data = (SendInformation)xmlS.Deserialize(streamIn);
                }
                else
                {
                    EDMDDataSet dataIn = new EDMDDataSet();
                    XmlSerializer xmlS = new XmlSerializer(dataIn.GetType());
                    xmlS.UnknownAttribute += new XmlAttributeEventHandler(Serializer_UnknownAttribute);
                    xmlS.UnknownElement += new XmlElementEventHandler(Serializer_UnknownElement);
                    xmlS.UnknownNode += new XmlNodeEventHandler(Serializer_UnknownNode);
                    xmlS.UnreferencedObject += new UnreferencedObjectEventHandler(Serializer_UnreferencedObject);

                    try
                    {
                        dataIn = (EDMDDataSet)xmlS.Deserialize(streamIn);
                    }
                    catch
                    {
                        //Swap to the other of 2.0 and 3.0, as the namespaces in the stream are swapped below
                        Namespaces.SwapVersion(Namespaces.EDMDSchemaVersion.v20);

                        dataIn = new EDMDDataSet();
                        xmlS = new XmlSerializer(dataIn.GetType());
                        // ReplaceNamespacesInStream rewinds streamIn, so the failed first read
                        // does not affect the copy it builds.
                        Stream streamTemp = SendInformation.ReplaceNamespacesInStream(streamIn);
                        dataIn = (EDMDDataSet)xmlS.Deserialize(streamTemp);

                        //Re-set version
                        Namespaces.SwapVersion(version);
                    }

                    data.DataSet = dataIn;
                }

                //At this point, we need to indicate the EDMD file version of all objects for correct Vocuboid serialization.
                if (data.DataSet != null)
                {
                    // Applied after either path so that the objects in the data set carry the
                    // detected version.
                    data.DataSet.SetVersion(version);
                }

                return (data);
            }
            catch (Exception e)
            {
                // Unlike the file overload, a failure here is shown in a message box before null
                // is returned.
                MessageBox.Show("Load error: " + e.ToString());
                //Fall through
            }
            finally
            {
                // The caller's stream is closed in every case, so it cannot be reused after Load
                // returns; this also closes the MemoryStream built by LoadFromProE.
                streamIn.Close();
            }

            return (null);
        }
    }
}
