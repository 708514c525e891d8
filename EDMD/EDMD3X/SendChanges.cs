using System;
using System.IO;
using System.Xml.Serialization;

namespace EDMD3X
{
    /// <summary>
    /// Container of an EDMD change or response: the DataSet with its changes (the transactions of the
    /// send-changes process instruction) and the change id ("prefix::board::timestamp"). The v1.2 form
    /// is a SendChanges root holding the DataSet; later versions write the DataSet alone, as SendInformation does.
    /// </summary>
    [EDMDRoot("ws")]
    public class SendChanges
    {
        [XmlIgnore]
        public string id = "";

        [EDMDElement("foundation")]
        public EDMDDataSet DataSet;

        [XmlIgnore]
        public EDMDChanges Changes;

        public SendChanges()
        {
            DataSet = new EDMDDataSet();
        }

        /// <summary>
        /// Takes over a loaded file whose DataSet holds changes.
        /// </summary>
        public SendChanges(SendInformation information)
        {
            DataSet = information.DataSet;
            TakeChangesFromDataSet();
        }

        private void TakeChangesFromDataSet()
        {
            long changeId = 0;
            if (DataSet == null)
                return;
            Changes = DataSet.GetChanges(ref changeId);
            if (DataSet.ProcessInstruction != null && !string.IsNullOrEmpty(DataSet.ProcessInstruction.id))
                id = DataSet.ProcessInstruction.id;
        }

        /// <summary>
        /// Writes the changes. The transactions of Changes become the DataSet's send-changes process
        /// instruction unless it holds one already (as a file that changes were added to does); the
        /// change id is set on it. When the file came from an archive (idzFileName) and the
        /// options save archives, the file goes into that archive as an entry named after fileName;
        /// otherwise it is written as SendInformation writes a file.
        /// </summary>
        public bool Save(string fileName, Namespaces.EDMDSchemaVersion version, bool ignoreOptions, string idzFileName)
        {
            if (Changes != null && !DataSet.HasChanges())
                DataSet.SetChanges(Changes);
            if (!string.IsNullOrEmpty(id))
                DataSet.SetChangeId(id);

            SendInformation writer = new SendInformation();
            writer.DataSet = DataSet;

            if (string.IsNullOrEmpty(idzFileName) || ignoreOptions || !EDMDMain.SaveAsIDZ())
                return writer.Save(fileName, version, ignoreOptions);

            string entryName = Path.GetFileNameWithoutExtension(fileName) + ".idx";
            string tempFile = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".idx");
            try
            {
                if (!writer.Save(tempFile, version, true))
                    return false;
                using (FileStream fs = new FileStream(tempFile, FileMode.Open, FileAccess.Read))
                {
                    EDMD.Zip.CreateZipFromStream(entryName, idzFileName, true, fs);
                }
                return true;
            }
            finally
            {
                if (File.Exists(tempFile))
                    File.Delete(tempFile);
            }
        }

        /// <summary>
        /// Reads a change file (or the first .idx of an .idz archive). Returns null when the file holds
        /// no changes or can't be read.
        /// </summary>
        public static SendChanges Load(string fileName, ref Namespaces.EDMDSchemaVersion version)
        {
            if (fileName.ToUpper().EndsWith("IDZ"))
            {
                string[] names = null;
                DateTime[] dates = null;
                Stream[] streams = EDMD.Zip.ExtractZipToStreams(fileName, "idx", true, ref dates, ref names);
                if (streams == null)
                    return null;
                SendChanges first = Load(streams[0], ref version);
                foreach (Stream s in streams)
                    s.Close();
                return first;
            }
            if (!File.Exists(fileName))
                return null;
            using (FileStream fs = new FileStream(fileName, FileMode.Open, FileAccess.Read))
            {
                return Load(fs, ref version);
            }
        }

        /// <summary>
        /// Reads a change from a stream; the stream is closed afterwards.
        /// </summary>
        public static SendChanges Load(Stream streamIn, ref Namespaces.EDMDSchemaVersion version)
        {
            if (streamIn == null)
                return null;
            try
            {
                MemoryStream copy = new MemoryStream();
                streamIn.CopyTo(copy);
                copy.Position = 0;
                version = SendInformation.GetEDMDVersion(copy);
                copy.Position = 0;

                SendChanges data = null;
                if (version == Namespaces.EDMDSchemaVersion.v12)
                {
                    Namespaces.SchemaNo = version;
                    data = (SendChanges)new XmlSerializer(typeof(SendChanges)).Deserialize(copy);
                    if (data.DataSet != null)
                        data.DataSet.SetVersion(version);
                    data.TakeChangesFromDataSet();
                }
                else
                {
                    SendInformation information = SendInformation.Load(copy, ref version);
                    if (information != null && information.DataSet != null && information.DataSet.HasChanges())
                        data = new SendChanges(information);
                }
                return (data != null && data.Changes != null) ? data : null;
            }
            catch (Exception)
            {
                return null;
            }
            finally
            {
                streamIn.Close();
            }
        }
    }
}
