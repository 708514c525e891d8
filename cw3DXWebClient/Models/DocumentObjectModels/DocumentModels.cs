using System.Collections.Generic;

namespace _cw3DXWebClient.Models.DocumentObjectModels
{
    /// <summary>
    /// Envelope of document and task requests and answers: the objects travel in <see cref="data"/>.
    /// </summary>
    public class DocumentModel<T>
    {
        public DocumentModel()
        {
        }

        public DocumentModel(T data)
        {
            this.data = data;
        }

        public T data { get; set; }
    }

    /// <summary>
    /// One document: its attributes and the files related to it. The server fills in
    /// <see cref="id"/> when it creates the document.
    /// </summary>
    public class DocObjectDataModel
    {
        public string id { get; set; }
        public string DocType { get; set; }
        public DocObjectDataElementModel DocObjectDataElement { get; set; }
        public DocObjectRelatedDataModel relateddata { get; set; }
    }

    public class DocObjectDataElementModel
    {
        public string title { get; set; }
        public string collabspace { get; set; }
        public string state { get; set; }
        public string comments { get; set; }
    }

    public class DocObjectRelatedDataModel
    {
        public List<DocObjectFileDataModel> files { get; set; }
    }

    /// <summary>
    /// One file of a document; <see cref="relativePath"/> names the document it is added to.
    /// </summary>
    public class DocObjectFileDataModel
    {
        public string type { get; set; }
        public string relativePath { get; set; }
        public DocObjectFileDataElementModel dataelements { get; set; }
    }

    /// <summary>
    /// A file's attributes; <see cref="receipt"/> is what the file server answered to its upload.
    /// </summary>
    public class DocObjectFileDataElementModel
    {
        public string title { get; set; }
        public string receipt { get; set; }
        public string format { get; set; }
        public string comments { get; set; }
    }
}
