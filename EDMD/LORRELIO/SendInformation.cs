/*
 * Saves and loads the document object to and from XML, as a plain file or inside a zip archive,
 * for three schema versions (v12, v20, v30). Save builds a prefix-to-namespace map from the static
 * Namespaces settings and serializes either the whole object (v12) or only its DataSet. Load first
 * detects the version by scanning lines for a version marker and may rewrite or pre-clean the
 * file. It then deserializes, retrying once with the version marker swapped if the first attempt
 * throws. Namespaces.SchemaNo is process-wide state that these methods set as they go, so it holds
 * whatever version was last detected or saved.
 */
using System;
using System.Xml;
using System.Collections;
using System.IO;
using System.Windows.Forms;
using System.Reflection;
using System.Xml.Serialization;

namespace LORRELIO
{
	// default root name (removes the "SendInformation" default name)...
	[EDMDRoot("ws")]
	public class SendInformation 
	{
		/// <summary>
		/// Written by Serializer_UnknownNode on every unknown node, so they hold only the most
		/// recent one; being static, they are shared by every load in the process.
		/// </summary>
		private  static Object LastUnknownObject = null;  
		private  static String LastUnknownName = "";
		//====================================================================
		//   INSTANCE VARIABLES
		//====================================================================
		[EDMDElement("foundation")]
		public EDMDDataSet  DataSet;		


		/// <summary>
		/// A new instance always starts with an empty DataSet; deserialization can later replace
		/// it.
		/// </summary>
		public SendInformation()
		{
			DataSet = new EDMDDataSet();
		}


		#region === Private methods ========================================================

		/// <summary>
		/// Collect the namespaces of all XmlType attributes on the supplied object. Return all matches
		/// as a string array.
		/// </summary>
		/// <param name="obj"></param>
		/// <returns></returns>
		public string[] GetAllNamespaces(Object obj)
		{
			// The array grows by one slot per matching attribute, so it stays null when the type
			// carries no XmlTypeAttribute; with two matches it ends with length 2.
			string[] nsStrList = null;
			int itemCount = 0;

			foreach(Attribute currentAttribute in obj.GetType().GetCustomAttributes(true))
			{
				if(typeof(XmlTypeAttribute) == currentAttribute.GetType())
				{
					// Array.Resize on a null array creates a new one of the given size, so the
					// first match needs no special case.
					Array.Resize(ref nsStrList, itemCount + 1);
					nsStrList[itemCount] = ((XmlTypeAttribute)currentAttribute).Namespace;
					itemCount++;
				}
			}

			return nsStrList;
		}


		/// <summary>
		/// Alternative namespaces...
		/// </summary>
		/// <param name="ns"></param>
		/// <returns></returns>
		private XmlSerializerNamespaces GetAlternativeNamespace(XmlSerializerNamespaces ns)
		{
			// NOTE: Assume root has been flagged correctly...
			XmlSerializerNamespaces ns2 = new XmlSerializerNamespaces();
			// The current version is saved so that it can be restored after the temporary switch
			// below, leaving the global setting as it was.
			Namespaces.EDMDSchemaVersion      prevVersion = Namespaces.SchemaNo;

			// v20 becomes v30, and any other value (v30 or v12) becomes v20.
			if(Namespaces.SchemaNo == Namespaces.EDMDSchemaVersion.v20)
			     Namespaces.SchemaNo = Namespaces.EDMDSchemaVersion.v30;
			else Namespaces.SchemaNo = Namespaces.EDMDSchemaVersion.v20;		
					
			ns2.Add("administration", EDMD.Namespaces.administration);
			ns2.Add("annotation",     EDMD.Namespaces.annotation     );
			ns2.Add("computational",  EDMD.Namespaces.computational  );
			ns2.Add("external",       EDMD.Namespaces.external       );
			ns2.Add("foundation",     EDMD.Namespaces.foundation     );
			ns2.Add("d2",	          EDMD.Namespaces.d2             );
			ns2.Add("grouping",       EDMD.Namespaces.grouping       );
			ns2.Add("material",       EDMD.Namespaces.material       );
			ns2.Add("pdm",            EDMD.Namespaces.pdm            );
			ns2.Add("property",       EDMD.Namespaces.prop);
			ns2.Add("text",           EDMD.Namespaces.text           );
			ns2.Add("ws",             EDMD.Namespaces.ws             );
			ns2.Add("xsi",            EDMD.Namespaces.xsi            );
			ns2.Add("xsd",            EDMD.Namespaces.xsd            );
			ns2.Add("idx",            EDMD.Namespaces.idx            );

			// Restored before returning, so callers see Namespaces.SchemaNo unchanged.
			Namespaces.SchemaNo = prevVersion;
			return ns2;
		}

		#endregion


		#region === Public Methods ========================================================

		// ignoreOptions is so that the options can be ignored on a per save basis, good for save as IDX, IDZ

		public bool Save(string FilenameIn, Namespaces.EDMDSchemaVersion version, bool ignoreOptions)
		{
			// Starts as the whole object; for every version except v12 it is swapped to the
			// DataSet further down.
			Object o = this;
			string idxFilename    = "";
			string zipArchivePath = "";

			try
			{
				XmlSerializerNamespaces ns;
				ns = new XmlSerializerNamespaces();
		
				Namespaces.SchemaNo = version;				
				// The change and transaction types take their namespaces from EDMD.Namespaces; the serializer
				// made below is kept for the type and reads later files too, so both are set to this version.
				EDMD.Namespaces.SchemaNo = (EDMD.Namespaces.EDMDSchemaVersion)version;
				ns.Add("administration", Namespaces.administration);
				ns.Add("annotation",     Namespaces.annotation);
				ns.Add("computational",  Namespaces.computational);
				ns.Add("external",       Namespaces.external);
				ns.Add("foundation",     Namespaces.foundation);
				ns.Add("d2",	         Namespaces.d2);
				ns.Add("grouping",       Namespaces.grouping);
				ns.Add("material",       Namespaces.material);
				ns.Add("pdm",            Namespaces.pdm);
				ns.Add("property",       Namespaces.prop);
				ns.Add("text",           Namespaces.text);
				ns.Add("ws",             Namespaces.ws);
				ns.Add("xsi",            Namespaces.xsi);
				ns.Add("xsd",            Namespaces.xsd);
				ns.Add("idx",            Namespaces.idx);

				Stream stream = null;

				// With ignoreOptions the file extension alone decides between plain XML and a zip;
				// otherwise the application option decides.
				if (ignoreOptions == true)
				{
					// The check ignores case, so "a.idz" and "A.IDZ" both go to the zip branch.
					if(FilenameIn.ToUpper().EndsWith("IDZ") == false)
					{
						stream = new FileStream(FilenameIn, FileMode.Create);
					}
					else
					{
						stream = new MemoryStream();

						// zipArchivePath is always empty here, so the archive is the requested
						// file itself; the XML entry inside it takes the file's base name plus
						// ".idx", e.g. "board.idz" holds "board.idx".
						if(zipArchivePath == "")
							zipArchivePath = FilenameIn;

						idxFilename = Path.GetFileNameWithoutExtension(FilenameIn) + ".idx";
					}
				}
				else if (!EDMDMain.SaveAsIDZ())
				{
					// FileMode.Create truncates any existing file of that name.
					stream = new FileStream(FilenameIn, FileMode.Create);
				}
				else
				{
					stream = new MemoryStream();

					// The archive path comes from the options helper rather than the given name,
					// while the entry name still comes from FilenameIn.
					if(zipArchivePath == "")
						zipArchivePath = EDMDMain.GetFilenameFromOptions( FilenameIn );

					idxFilename = Path.GetFileNameWithoutExtension(FilenameIn) + ".idx";
				}

				StreamWriter sw = new StreamWriter(stream);
				XmlTextWriter mainWriter = new XmlTextWriter(sw);

				mainWriter.Formatting = Formatting.Indented;
				mainWriter.WriteStartDocument(false);

				// Swap so namespaces add correctly to object...
				if(version != Namespaces.EDMDSchemaVersion.v12)
					o = this.DataSet;

				// The serializer is built for the runtime type chosen above, so the root element
				// is either this class or the data set.
				XmlSerializer mainSer = new XmlSerializer(o.GetType());
				// If the first Serialize throws, the save is retried once with the root element
				// forced into the foundation namespace; a second failure reaches the outer catch.
				try
				{
					mainSer.Serialize(mainWriter, o, ns);
				}
				catch (Exception)
				{
					// The overriding function...
					XmlAttributeOverrides xOver = new XmlAttributeOverrides();
					XmlRootAttribute      xRoot = new XmlRootAttribute();
					XmlAttributes         xAttr = new XmlAttributes();

					//attribute to be replace
					xRoot.Namespace = Namespaces.foundation;
					xAttr.XmlRoot   = xRoot;

					xOver.Add(o.GetType(), xAttr);
		
					mainSer = new XmlSerializer(o.GetType(), xOver);
					mainSer.Serialize(mainWriter, o, ns);
				}

				// Flushing pushes all XML into the stream before the zip step reads it; without it
				// the archive could receive partial content.
				mainWriter.Flush();

				// A MemoryStream here means one of the zip branches was taken, and its contents
				// become the archive entry.
				if(stream.GetType() == typeof(MemoryStream))
					EDMD.Zip.CreateZipFromStream(idxFilename, zipArchivePath, true, stream);

				// Closing the writer also closes the underlying stream, which for the plain branch
				// finishes writing the file.
				sw.Close();
			}
			catch (Exception ex)
			{
				// Any failure, including file access and both serialize attempts, ends here with
				// the full exception text shown to the user.
				System.Windows.Forms.MessageBox.Show("Save error: " + ex.ToString());
				return false;
			}

			// Reached only when the save succeeded; an error is shown in a message box and gives false.
			return true;
		}



		/// <summary>
		/// Replaces each foundation:UserProperty whose xsi:type is property:EDMDUserAnyProperty
		/// with a foundation:UserProperty2 node holding the same inner XML. Other UserProperty
		/// elements are left untouched.
		/// </summary>
		public static void RemoveUnsupportedNodes(XmlDocument xmlD)
		{
			ArrayList delNodes = new ArrayList();
			XmlNode insertNode = null;

			// GetElementsByTagName matches the qualified name text, so only elements written with
			// the "foundation" prefix are found.
			XmlNodeList upList = xmlD.GetElementsByTagName("foundation:UserProperty");

			if(upList != null)
			{
				// Collect list of XML nodes to be deleted...
				foreach(XmlNode n in upList)
				{
					// A UserProperty element without an xsi:type attribute is kept.
					if(n.Attributes["xsi:type"] != null && n.Attributes["xsi:type"].Value == "property:EDMDUserAnyProperty")
						delNodes.Add(n);
				}
			
				// Delete each one and replace with Any...
				foreach(XmlNode n in delNodes)
				{
					// Nodes are collected first and changed in a second loop because the list
					// returned by GetElementsByTagName follows changes to the document while it is
					// being walked.
					XmlNode parentNode = n.ParentNode;
					// The new node keeps the namespace URI but copies no attributes, so the
					// xsi:type is dropped. AppendChild puts it after the parent's other children,
					// not at the old position.
					insertNode = xmlD.CreateNode(n.NodeType, "foundation:UserProperty2", n.NamespaceURI);
					insertNode.InnerXml = n.InnerXml;
					parentNode.RemoveChild(n);
					parentNode.AppendChild(insertNode);
				}
			}
		}


		/// <summary>
		/// For each known prefix declared on the node, it maps the old URI to the current one in
		/// the table, rewrites the declaration, and then walks the subtree through
		/// ReplaceNodeNamespace. Hashtable.Add throws if two prefixes carry the same old URI.
		/// </summary>
		private static Hashtable GetAndReplaceNamespaces( XmlNode n )
		{
			Hashtable nHash = new Hashtable();

			if (n != null)
			{
				if(n.Attributes.GetNamedItem("xmlns:ws") != null)
				{
					// The key is the URI found in the file and the value is the current URI for
					// that prefix, e.g. an old ws URI maps to Namespaces.ws.
					nHash.Add(n.Attributes["xmlns:ws"].Value, Namespaces.ws);
					n.Attributes["xmlns:ws"].Value = Namespaces.ws;
				}
				if(n.Attributes.GetNamedItem("xmlns:xsi") != null)
				{
					nHash.Add(n.Attributes["xmlns:xsi"].Value, Namespaces.xsi);
					n.Attributes["xmlns:xsi"].Value = Namespaces.xsi;
				}
				if(n.Attributes.GetNamedItem("xmlns:xsd") != null)
				{
					nHash.Add(n.Attributes["xmlns:xsd"].Value, Namespaces.xsd);
					n.Attributes["xmlns:xsd"].Value = Namespaces.xsd;
				}
				if(n.Attributes.GetNamedItem("xmlns:administration") != null)
				{
					nHash.Add(n.Attributes["xmlns:administration"].Value, Namespaces.administration);
					n.Attributes["xmlns:administration"].Value = Namespaces.administration;
				}
				if(n.Attributes.GetNamedItem("xmlns:annotation") != null)
				{
					nHash.Add(n.Attributes["xmlns:annotation"].Value, Namespaces.annotation);
					n.Attributes["xmlns:annotation"].Value = Namespaces.annotation;
				}
				if(n.Attributes.GetNamedItem("xmlns:computational") != null)
				{
					nHash.Add(n.Attributes["xmlns:computational"].Value, Namespaces.computational);
					n.Attributes["xmlns:computational"].Value = Namespaces.computational;
				}
				if(n.Attributes.GetNamedItem("xmlns:d2") != null)
				{
					nHash.Add(n.Attributes["xmlns:d2"].Value, Namespaces.d2);
					n.Attributes["xmlns:d2"].Value = Namespaces.d2;
				}
				if(n.Attributes.GetNamedItem("xmlns:external") != null)
				{
					nHash.Add(n.Attributes["xmlns:external"].Value, Namespaces.external);
					n.Attributes["xmlns:external"].Value = Namespaces.external;
				}
				if(n.Attributes.GetNamedItem("xmlns:foundation") != null)
				{
					nHash.Add(n.Attributes["xmlns:foundation"].Value, Namespaces.foundation);
					n.Attributes["xmlns:foundation"].Value = Namespaces.foundation;
				}
				if(n.Attributes.GetNamedItem("xmlns:grouping") != null)
				{
					nHash.Add(n.Attributes["xmlns:grouping"].Value, Namespaces.grouping);
					n.Attributes["xmlns:grouping"].Value = Namespaces.grouping;
				}
				if(n.Attributes.GetNamedItem("xmlns:material") != null)
				{
					nHash.Add(n.Attributes["xmlns:material"].Value, Namespaces.material);
					n.Attributes["xmlns:material"].Value = Namespaces.material;
				}
				if(n.Attributes.GetNamedItem("xmlns:pdm") != null)
				{
					nHash.Add(n.Attributes["xmlns:pdm"].Value, Namespaces.pdm);
					n.Attributes["xmlns:pdm"].Value = Namespaces.pdm;
				}
				if(n.Attributes.GetNamedItem("xmlns:property") != null)
				{
					nHash.Add(n.Attributes["xmlns:property"].Value, Namespaces.prop);
					n.Attributes["xmlns:property"].Value = Namespaces.prop;
				}
				if(n.Attributes.GetNamedItem("xmlns:text") != null)
				{
					nHash.Add(n.Attributes["xmlns:text"].Value, Namespaces.text);
					n.Attributes["xmlns:text"].Value = Namespaces.text;
				}

				// Runs after all the declarations above have been rewritten, with the table built
				// from them.
				ReplaceNodeNamespace(n, nHash);
			}

			return nHash;
		}
			

		/// <summary>
		/// Reads lines until the first one containing className, then returns whether that same
		/// line contains the Namespaces2 administration URI. With no such line it returns false.
		/// </summary>
		public static bool IsProEFile(string FilenameIn, string className)
		{
			// check for certain code that causes Pro/E problems during Load...
			StreamReader sr = new StreamReader(FilenameIn);
			bool EOF = false;
			bool retVal = false;
			string tmp = "";

			while(!sr.EndOfStream && !EOF)
			{
				tmp = sr.ReadLine();
									
				if(tmp != "")
				{
					if(tmp.Contains(className))
					{
						// Only the first matching line is judged; later lines are never read.
						retVal = tmp.Contains(Namespaces2.administration);
						EOF = true;
					}
				}
			}
			sr.Close();
			sr.Dispose();

			return retVal;
		}
		
		
		/// <summary>
		/// The reader is opened here and closed by the private overload, because closeStream is
		/// true.
		/// </summary>
		public static Namespaces.EDMDSchemaVersion GetEDMDVersion(string fileNameIn)
		{
			return GetEDMDVersion(new StreamReader(fileNameIn), true);
		}

		/// <summary>
		/// A null stream is taken as v12 rather than raising an error.
		/// </summary>
		public static Namespaces.EDMDSchemaVersion GetEDMDVersion(Stream streamIn)
		{
			// Check stream is valid...
			if(streamIn == null)
				return Namespaces.EDMDSchemaVersion.v12;

			// Version detection must start at the first byte even if the caller has already read
			// part of the stream.
			streamIn.Seek(0, SeekOrigin.Begin);			
			return GetEDMDVersion(new StreamReader(streamIn), false);
		}

		/// <summary>
		/// Copies the stream line by line into a new MemoryStream, swapping the version marker only
		/// on the first non-empty line that has one: "/3.0/" becomes "/2.0/", or else "/2.0/"
		/// becomes "/3.0/". Load uses it for its second deserialization attempt.
		/// </summary>
		public static Stream ReplaceNamespacesInStream(Stream streamIn)
		{
			MemoryStream ms = new MemoryStream((int)streamIn.Length);
			StreamReader sr = new StreamReader(streamIn);
			StreamWriter sw = new StreamWriter(ms);

			string tmp = "";
			bool   replaced = false;
			string old_Ver_String = "/2.0/";
			string new_Ver_String = "/3.0/";

			streamIn.Seek(0, SeekOrigin.Begin);	
			while(!sr.EndOfStream)
			{
				tmp = sr.ReadLine();
									
				if(replaced == false && tmp != "")
				{
					// The markers are only digits, dots and slashes, so ToUpper does not change
					// the match.
					if(tmp.ToUpper().Contains(new_Ver_String))
					{
						tmp = tmp.Replace(new_Ver_String, old_Ver_String);
						replaced = true;
					}
					else if(tmp.ToUpper().Contains(old_Ver_String))
					{
						tmp = tmp.Replace(old_Ver_String, new_Ver_String);
						replaced = true;
					}
				}

				// Every line is written back with WriteLine, so line endings follow the platform
				// newline and a final newline is added.
				sw.WriteLine(tmp);
			}

			sw.Flush();			
			// Rewound so that the caller can deserialize from the start; the writer is not closed,
			// which keeps the MemoryStream open.
			sw.BaseStream.Seek(0, SeekOrigin.Begin);			
			return ms;
		}


		/// <summary>
		/// Returns the version from the first non-empty line that contains a version marker, trying
		/// "/3.0/", then "/2.0/", then "/1.2.0/". A line holding both "/2.0/" and "/3.0/" gives
		/// v30, and a stream with no marker gives v12.
		/// </summary>
		private static Namespaces.EDMDSchemaVersion GetEDMDVersion(StreamReader sr, bool closeStream)
		{
			bool EOF = false;
			Namespaces.EDMDSchemaVersion retVersion = Namespaces.EDMDSchemaVersion.v12;
			
			Namespaces.SchemaNo = Namespaces.EDMDSchemaVersion.v12;
			string version_1_2  = "/1.2.0/";

			Namespaces.SchemaNo = Namespaces.EDMDSchemaVersion.v20;
			string version_2_0  = "/2.0/";
			string version_3_0  = "/3.0/";

			string tmpString = "";

			while(sr.EndOfStream == false && EOF == false)
			{
				tmpString = sr.ReadLine();
									
				if(tmpString != "")
				{
					// Both sides are upper-cased, so the match ignores case.
					if(tmpString.ToUpper().Contains(version_3_0.ToUpper()))
					{
						retVersion = Namespaces.EDMDSchemaVersion.v30;
						EOF = true;
					}
					else if(tmpString.ToUpper().Contains(version_2_0.ToUpper()))
					{
						retVersion = Namespaces.EDMDSchemaVersion.v20;
						EOF = true;
					}
					else if(tmpString.ToUpper().Contains(version_1_2.ToUpper()))
					{
						retVersion = Namespaces.EDMDSchemaVersion.v12;
						EOF = true;
					}
				}
			}

			// File callers let this method close the reader; stream callers keep their stream,
			// which is rewound to the start for the deserializer.
			if(closeStream == true)
			{
				sr.Close();
				sr.Dispose();
			}
			else
				sr.BaseStream.Seek(0, SeekOrigin.Begin);

			// Detecting a version also sets it globally, so later namespace lookups use the
			// detected schema.
			Namespaces.SchemaNo = retVersion;

			return retVersion;
		}

		/// <summary>
		/// Finds the first line mentioning xmlns:foundation, ignoring case, and returns true only
		/// if that declaration binds the prefix to the 2.0 or 3.0 ws URI.
		/// </summary>
		public static bool IsAllegroChange(string FilenameIn)
		{
			StreamReader sr = new StreamReader(FilenameIn);
			bool EOF = false;
			bool retVal = false;
			string tmp = "";

			while(!sr.EndOfStream && !EOF)
			{
				tmp = sr.ReadLine();
									
				if(tmp != "")
				{
					if(tmp.ToLower().Contains("xmlns:foundation"))
					{
						// The first check covers 2.0 and the second is tried only when it fails,
						// so either version counts.
						retVal = tmp.ToLower().Contains("xmlns:foundation=\"http://www.prostep.org/ecad-mcad/edmd/2.0/ws\"");
						if(!retVal)
							retVal = tmp.ToLower().Contains("xmlns:foundation=\"http://www.prostep.org/ecad-mcad/edmd/3.0/ws\"");
						EOF = true;
					}
				}
			}
			sr.Close();
			sr.Dispose();

			return retVal;
		}

		/// <summary>
		/// Rewrites the file in place, rebinding the foundation prefix from the ws URI to the
		/// foundation URI of the same version. Any error, including a read-only file, is silently
		/// ignored.
		/// </summary>
		public static void CorrectAllegroFile(string FilenameIn)
		{
			// correct Allegro Namespace problem...
			try
			{
				// get file modified date to roll back after edit...
				DateTime modDate = File.GetLastWriteTime(FilenameIn);

				// Correct namespaces...
				string tmp = File.ReadAllText(FilenameIn);
				// Only one version is corrected, and 2.0 takes precedence; Replace changes every
				// occurrence of the matched declaration.
				if(tmp.Contains("xmlns:foundation=\"http://www.prostep.org/ecad-mcad/edmd/2.0/ws\""))
					tmp = tmp.Replace("xmlns:foundation=\"http://www.prostep.org/ecad-mcad/edmd/2.0/ws\"", "xmlns:foundation=\"http://www.prostep.org/ecad-mcad/edmd/2.0/foundation\"");
				else if(tmp.Contains("xmlns:foundation=\"http://www.prostep.org/ecad-mcad/edmd/3.0/ws\""))
					tmp = tmp.Replace("xmlns:foundation=\"http://www.prostep.org/ecad-mcad/edmd/3.0/ws\"", "xmlns:foundation=\"http://www.prostep.org/ecad-mcad/edmd/3.0/foundation\"");

				// write changes back to file...
				File.WriteAllText(FilenameIn, tmp);

				// Fix the date afterwards - if the CreatorSystem is Allegro...
				if(tmp.Contains("<foundation:CreatorSystem>CADENCE_ALLEGRO</foundation:CreatorSystem>"))
					File.SetLastWriteTime(FilenameIn, modDate);
			}
			catch(Exception)
			{
			}
		}

		/// <summary>
		/// Text-replaces every Namespaces2 URI with its Namespaces counterpart, rewrites the
		/// unsupported UserProperty nodes, and loads the result through Load(Stream). The version
		/// argument is overwritten by detection there and is not passed back to this caller.
		/// </summary>
		public static SendInformation LoadFromProE(string FilenameIn, Namespaces.EDMDSchemaVersion version)
		{
			// create in memory representation...
			MemoryStream ms = new MemoryStream();
			StreamWriter sw = new StreamWriter(ms);

			// Correct Pro/E error...
			// load and correct file, set prefixes...
			XmlDocument xD = new XmlDocument();
			string tmp     = File.ReadAllText(FilenameIn);	

			// The replacements run on raw text before parsing, so every occurrence changes,
			// whether in declarations, attribute values or content.
			tmp = tmp.Replace(Namespaces2.administration, Namespaces.administration);
			tmp = tmp.Replace(Namespaces2.annotation,     Namespaces.annotation);
			tmp = tmp.Replace(Namespaces2.computational,  Namespaces.computational);
			tmp = tmp.Replace(Namespaces2.d2,	          Namespaces.d2);
			tmp = tmp.Replace(Namespaces2.external,       Namespaces.external);
			tmp = tmp.Replace(Namespaces2.foundation,     Namespaces.foundation);
			tmp = tmp.Replace(Namespaces2.grouping,       Namespaces.grouping);
			tmp = tmp.Replace(Namespaces2.material,       Namespaces.material);
			tmp = tmp.Replace(Namespaces2.pdm,            Namespaces.pdm);
			tmp = tmp.Replace(Namespaces2.prop,           Namespaces.prop);
			tmp = tmp.Replace(Namespaces2.text,           Namespaces.text);
			tmp = tmp.Replace(Namespaces2.ws,             Namespaces.ws);
			tmp = tmp.Replace(Namespaces2.xsd,            Namespaces.xsd);
            tmp = tmp.Replace(Namespaces2.xsi,            Namespaces.xsi);

			// Load after replace to ensure
			// LOADING happens after the concatenations above...
			xD.LoadXml(tmp);

			// remove unsupported element/nodes...
			RemoveUnsupportedNodes(xD);
							
			// The memory stream is not rewound here; Load(Stream) seeks to the start itself before
			// reading.
			sw.Write(xD.OuterXml);
			sw.Flush();

			// Load as normal now...
			SendInformation retSI = Load(ms, ref version);

			return retSI;
		}
				

		// replace all namespaces...
		private static void ReplaceNodeNamespace(XmlNode n, Hashtable nodeList)
		{
			// *See SendInformation.GetAndReplaceNamespaces
			// Walks the node and its children and strips all
			// namespace declaration attributes...

			if (n != null)
			{
				// Children are visited first, so declarations are removed bottom-up across the
				// subtree. The node table is passed down but not consulted here.
				if (n.ChildNodes != null)
					foreach (XmlNode n2 in n.ChildNodes)
						ReplaceNodeNamespace(n2, nodeList);

				// check Attribute namespaces...
				if (n.Attributes != null) 
				{
					// Matches both default declarations ("xmlns") and prefixed ones ("xmlns:ws").
					foreach (XmlAttribute atr in n.Attributes)
						if (atr.Name.StartsWith("xmlns"))
							n.Attributes.Remove(atr);
				}
			}
		}
	


		#endregion


		#region === Events ================================================================

		/// <summary>
		/// When the object being filled is exactly an EDMDAccept (subclasses do not match), the
		/// text of an unrecognized "Value" child is copied into its Value property, so that value
		/// is not lost.
		/// </summary>
		public static void Serializer_UnknownElement(object sender, XmlElementEventArgs e)
		{
			if(string.IsNullOrEmpty(e.Element.LocalName) == false)
			{
				if(e.ObjectBeingDeserialized != null)
				{
					if(e.ObjectBeingDeserialized.GetType() == typeof(EDMDAccept))
					{
						if(e.Element.LocalName == "Value")
						{
							((EDMDAccept)e.ObjectBeingDeserialized).Value = e.Element.InnerText;
						}
					}
				}
			}
		}


		/// <summary>
		/// Records the object and local name of the unknown node in the shared static fields,
		/// overwriting the previous entry.
		/// </summary>
		private static void Serializer_UnknownNode(object sender, XmlNodeEventArgs e)
		{
			LastUnknownObject = e.ObjectBeingDeserialized;
			LastUnknownName   = e.LocalName;

			e.LineNumber.ToString();
		}


		private static void Serializer_UnknownAttribute(object sender, XmlAttributeEventArgs e)
		{
			e.LineNumber.ToString();
		}


		private static void Serializer_UnreferencedObject(object sender, UnreferencedObjectEventArgs e)
		{
			e.UnreferencedId.ToString();
		}


		#endregion


		#region === Static Load =================================================

		/// <summary>
		/// Loads a file and returns null on failure without showing any message. The version is
		/// passed by ref and receives the detected schema. A .idz archive is loaded from its first
		/// extracted entry; if extraction yields nothing, the file is handled as plain XML.
		/// </summary>
		public static SendInformation Load(string FilenameIn, ref Namespaces.EDMDSchemaVersion version)
		{
			string[]   idxFilenames = null;
			DateTime[] modDates = null;

			// Display compressed forms of the file...
			if (FilenameIn.ToUpper().EndsWith("IDZ"))
			{								
				// modDates and idxFilenames are filled by the extractor but not used here.
				Stream[] streams = EDMD.Zip.ExtractZipToStreams(FilenameIn, "idx", true, ref modDates, ref idxFilenames );
				
				if(streams != null)
				{
					// Only the first entry is loaded. Load(Stream) closes that stream itself, and
					// the loop below closes all of them.
					SendInformation retSI = Load(streams[0], ref version);
										
					foreach(Stream stream in streams)
						stream.Close();
					
					return retSI;
				}
			}
									
			// Detection runs before the checks below and also sets Namespaces.SchemaNo, which they
			// depend on.
			version = GetEDMDVersion(FilenameIn);
			Namespaces.SchemaNo = version;
			SendInformation si = new SendInformation();
			
			// correct Allegro Namespace problem...
			if(IsAllegroChange(FilenameIn))
				CorrectAllegroFile(FilenameIn);

			// Is file from Pro/E...
			if(IsProEFile(FilenameIn, "SendInformation"))
				return LoadFromProE(FilenameIn, version);

			#region Normal loading routine

			// Opened only after the file has possibly been rewritten, so the deserializer reads
			// the corrected text.
			System.IO.FileStream fsIn = new System.IO.FileStream(FilenameIn, System.IO.FileMode.Open, System.IO.FileAccess.Read);
			try
			{
				if(version == Namespaces.EDMDSchemaVersion.v12)
				{
					// v12 files carry the whole object as root; the other versions have the data
					// set as root.
					XmlSerializer ser = new XmlSerializer(si.GetType());
					ser.UnknownAttribute += new XmlAttributeEventHandler(Serializer_UnknownAttribute);
					ser.UnknownElement += new XmlElementEventHandler(Serializer_UnknownElement);
					ser.UnknownNode += new XmlNodeEventHandler(Serializer_UnknownNode);
					ser.UnreferencedObject += new UnreferencedObjectEventHandler(Serializer_UnreferencedObject);				
		
                    si = (SendInformation)ser.Deserialize(fsIn);
				}
				else
				{
					EDMDDataSet retEDMDDataSet = new EDMDDataSet();
					XmlSerializer serDS = new XmlSerializer(retEDMDDataSet.GetType());

					serDS.UnknownAttribute += new XmlAttributeEventHandler(Serializer_UnknownAttribute);
					serDS.UnknownElement   += new XmlElementEventHandler(Serializer_UnknownElement);
					serDS.UnknownNode      += new XmlNodeEventHandler(Serializer_UnknownNode);
					serDS.UnreferencedObject += new UnreferencedObjectEventHandler(Serializer_UnreferencedObject);

					// try reading as a foundation file...
					try
					{
                        // On success the version is saved as the one to fall back to when a later
                        // file fails.
                        retEDMDDataSet = (EDMDDataSet)serDS.Deserialize(fsIn);
						Namespaces.mPrevSchemaNo = version;
					}
					catch (Exception)
					{					
						// The fallback switches to the previously successful version, rewrites the
						// version marker in the stream, retries, and then switches back. If the
						// retry throws, the method returns null.
						Namespaces.SwapVersion(Namespaces.mPrevSchemaNo);

						retEDMDDataSet = new EDMDDataSet();	
						serDS = new XmlSerializer(retEDMDDataSet.GetType());
						
						// ReplaceNamespacesInStream seeks the file stream back to 0, so the
						// partial read from the failed attempt does not matter.
						Stream newStream = ReplaceNamespacesInStream(fsIn);				
						retEDMDDataSet = (EDMDDataSet)serDS.Deserialize(newStream);
						Namespaces.SwapVersion(version);
					}

					si.DataSet = retEDMDDataSet;
					// The source file name is recorded on the body of the loaded data set.
					si.DataSet.Body.iBaselineFile = FilenameIn;
				}

				// Ensure dataset is populated...
				if(si.DataSet != null)
					si.DataSet.SetVersion(version);

				// Returning here still runs the finally block below, which closes the file.
				return si;
			}
			catch (Exception)
			{
			}
			finally
			{
				// Ensure stream is closed...
                fsIn.Close();
			}

			#endregion

			return null;
		}


		/// <summary>
		/// Loads from a stream the caller has already opened, always closes that stream, and
		/// returns null after showing a message box on failure. On the v12 path no unknown-node
		/// handlers are attached.
		/// </summary>
		public static SendInformation Load(Stream streamIn, ref Namespaces.EDMDSchemaVersion version)
		{
			if(streamIn == null)
				return null;

			try
			{
				// Detection leaves the stream at the start; the Seek below repeats that.
				version = GetEDMDVersion(streamIn);
				streamIn.Seek(0, SeekOrigin.Begin);			

				SendInformation si = new SendInformation();

				if(version == Namespaces.EDMDSchemaVersion.v12)
				{
					// No event handlers are attached here, so unknown content in a v12 stream is
					// skipped without the EDMDAccept "Value" recovery.
					XmlSerializer ser = new XmlSerializer(si.GetType());
					si = (SendInformation)ser.Deserialize(streamIn);
				}
				else
				{
					EDMDDataSet retEDMDDataSet = new EDMDDataSet();
					XmlSerializer serDS = new XmlSerializer(retEDMDDataSet.GetType());

					serDS.UnknownAttribute += new XmlAttributeEventHandler(Serializer_UnknownAttribute);
					serDS.UnknownElement += new XmlElementEventHandler(Serializer_UnknownElement);
					serDS.UnknownNode += new XmlNodeEventHandler(Serializer_UnknownNode);
					serDS.UnreferencedObject += new UnreferencedObjectEventHandler(Serializer_UnreferencedObject);

					// try reading as a foundation file...
					try
					{
						retEDMDDataSet = (EDMDDataSet)serDS.Deserialize(streamIn);
					}
					catch 
					{						
						// Unlike the file loader, this fallback always switches to v12 before the
						// retry, not to the last version that loaded successfully.
						Namespaces.SwapVersion(Namespaces.EDMDSchemaVersion.v12);

						retEDMDDataSet = new EDMDDataSet();	
						serDS = new XmlSerializer(retEDMDDataSet.GetType());

						Stream newStream = ReplaceNamespacesInStream(streamIn);

						retEDMDDataSet = (EDMDDataSet)serDS.Deserialize(newStream);
						Namespaces.SwapVersion(version);
					}

					si.DataSet = retEDMDDataSet;
				}

				// Ensure dataset is populated...
				if(si.DataSet != null)
					si.DataSet.SetVersion(version);

				return si;
			}
			catch (Exception ex)
			{
				// Both the version check and the two deserialize attempts report here.
				System.Windows.Forms.MessageBox.Show("Load error: " + ex.ToString());
			}
			finally
			{
				// Tidy up - and ensure "Stream" is closed...
				streamIn.Close();
			}

			return null;
		}

		#endregion		
	}	
}
