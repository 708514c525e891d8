/*
 * Wraps the tenant's REST endpoints for documents and engineering items behind IDocumentHelper.
 * Each public method builds a URL from the login helper's space URL and tenant id, serializes a
 * request model with Newtonsoft.Json, sends it through RESTClientAPI and turns the reply into a
 * string, a flat list or a list of IDs. Creating a document with a file is a three-step chain: a
 * check-in ticket is fetched into the _FCScheckinTicket field, the file is posted as multipart
 * data to the ticket URL for a receipt, and that receipt is embedded in the document creation
 * request. Downloads take a ticket first, then write the file into a folder only after a path
 * containment check. Failures are caught inside each method and passed to
 * HandleHttpResponseExceptions with a numeric code, and the method's default return value is kept.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Http;
using _cw3DXWebClient.API;
using _cw3DXWebClient.API.Interfaces;
using _cw3DXWebClient.Models;
using _cw3DXWebClient.Models.DocumentObjectModels;
using Newtonsoft.Json;
using System.Threading.Tasks;
using System.Linq;
using System.Web;

namespace _cw3DXWebClient.APIHelper
{
    /// <summary>
    /// Apart from its two dependencies, holds only the check-in ticket and two cached registry
    /// flags; the login helper supplies the space URL, tenant id, collab space and log writer for
    /// every call.
    /// </summary>
    public class DocumentHelper : IDocumentHelper
    {
        /// <summary>
        /// Both dependencies are stored as given and nothing is called here, but every method
        /// dereferences the login helper's SpaceURL, so it must be set before any method runs.
        /// </summary>
        public DocumentHelper(ILoginHelper loginHelper, RESTClientAPI RESTClientApi)
        {
            _loginHelper = loginHelper;
            _RESTClientAPI = RESTClientApi;
        }

        #region Private instance variable
        private ILoginHelper _loginHelper;
        /// <summary>
        /// Written by ObtainFCSCheckinTicket and read by ObtainCheckedInFileFCSReceipt. It is
        /// assigned only when a ticket reply arrives and parses, so a failed fetch leaves whatever
        /// an earlier call stored.
        /// </summary>
        FCSCheckinTicketData _FCScheckinTicket;
        private RESTClientAPI _RESTClientAPI;
        /// <summary>
        /// Registry value names read by the two lazy flag properties further down.
        /// </summary>
        private const string KeyNameSearchSpecificCollabSpace = "SearchSpecificCollabSpace";
        private const string KeyNameIgnorePLMPCBPhysicalComponent = "IgnorePLMPCBPhysicalComponent";
        /// <summary>
        /// Cache for a registry flag. Empty means either not read yet or absent, so an absent value
        /// is looked up again on each access.
        /// </summary>
        private string _searchSpecificCollabSpace = string.Empty;
        private string _ignorePLMPCBPhysicalComponent = string.Empty;
        #endregion

        #region Private APIs
        /// <summary>
        ///  Obtain the FCS checkin ticket
        /// </summary>
        private void ObtainFCSCheckinTicket()
        {
            _loginHelper.WriteLogData("Start ObtainFCSCheckinTicket()");
            // The check-in ticket is requested with a PUT that has no body, scoped to the tenant
            // by the query string.
            Uri tenantUri = new Uri($"{_loginHelper.SpaceURL.OriginalString}/resources/v1/modeler/documents/files/CheckinTicket?tenant={_loginHelper.TenantId}");
            string responseData = string.Empty;
            try
            {
                responseData = _RESTClientAPI.HTTPPutData(tenantUri, null);
                if (!string.IsNullOrEmpty(responseData))
                {
                    FCSCheckinResponseModel responseModel = JsonConvert.DeserializeObject<FCSCheckinResponseModel>(responseData);
                    // Only the first ticket in the collection is used. An empty collection throws
                    // here and lands in the catch, which leaves the field unchanged.
                    _FCScheckinTicket = responseModel.FCSTicketCollection[0].checkinTicketData;
                }
            }
            catch (Exception jsonEx)
            {
                // The exception message is parsed as an integer code; when it is not numeric,
                // TryParse sets iretval to 0, and that value is what HandleHttpResponseExceptions
                // receives. The same pattern is used in every catch in this class.
                int.TryParse(jsonEx.Message, out int iretval);
                _RESTClientAPI.HandleHttpResponseExceptions("Failed to obtain FCS checkin ticket", iretval);
            }

            _loginHelper.WriteLogData($"End ObtainFCSCheckinTicket() - _FCScheckinTicket: {_FCScheckinTicket}");
        }

		/// <summary>
        ///  Upload the document and get the FCS receipt
        /// </summary>
        private string ObtainCheckedInFileFCSReceipt(string filePath)
        {
            _loginHelper.WriteLogData($"Start ObtainCheckedInFileFCSReceipt() - filePath: {filePath}");
            string fcsReceipt = string.Empty;
            // All three ticket parts are needed to build the upload. If any of them is empty, the
            // empty receipt is returned, and CreateNewDocumentWithRelatedFiles then stops before
            // it creates anything.
            if (string.IsNullOrEmpty(_FCScheckinTicket.ticketURL) || string.IsNullOrEmpty(_FCScheckinTicket.ticketParamName) ||
                string.IsNullOrEmpty(_FCScheckinTicket.ticketParamVal))
                return fcsReceipt;

            Uri tenantUri = new Uri(_FCScheckinTicket.ticketURL);

            try
            {
                Stream stream = new MemoryStream();
                string filename = Path.GetFileName(filePath);

                // Build the HTTP header
                string Boundary = "AaB03xkadsjfiwoen";
                // The body is assembled by hand as multipart/form-data. It has a part carrying the
                // ticket parameter name and value, then a part named FileToUpload with the raw
                // file bytes, then the closing boundary. For C:\pcb\board.idf the file part header
                // reads filename="board.idf".
                string reqString = "--" + Boundary + "\r\n";

                reqString += "Content-Disposition: form-data; name=\"" + _FCScheckinTicket.ticketParamName + "\"\r\n\r\n";
                reqString += $"{_FCScheckinTicket.ticketParamVal}";
                reqString += "\r\n--" + Boundary + "\r\nContent-Disposition: form-data; name=\"FileToUpload\"; filename=\"" + filename +
                             "\"\r\nContent-Type: application/octet-stream\r\n\r\n";

                byte[] reqBody = System.Text.Encoding.UTF8.GetBytes(reqString);
                // GetByteCount gives the same length as the array from GetBytes, so the whole
                // header text is written, including any multi-byte characters in the file name.
                int reqBodyLen = System.Text.Encoding.UTF8.GetByteCount(reqString);
                stream.Write(reqBody, 0, reqBodyLen);

                // BUILD THE FILE TO BE UPLOADED
                byte[] fileContentBytes = File.ReadAllBytes(filePath);
                // The file bytes follow the blank line after the part headers with no encoding, so
                // binary content passes unchanged. The whole file is held in memory, here and
                // again in buffer.
                stream.Write(fileContentBytes, 0, fileContentBytes.Length);

                // The closing delimiter is the boundary followed by a trailing --. It begins with
                // CRLF so the delimiter starts on its own line after the file bytes.
                string revReqString = "\r\n--" + Boundary + "--\r\n";
                byte[] revReqBody = System.Text.Encoding.UTF8.GetBytes(revReqString);
                int revReqBodyLen = System.Text.Encoding.UTF8.GetByteCount(revReqString);
                stream.Write(revReqBody, 0, revReqBodyLen);

                // WRITE CONTENT TO BYTE ARRAY
                stream.Position = 0;
                // Rewinding the stream and copying it gives one array holding the whole body for
                // ByteArrayContent. A single Read on a MemoryStream returns every remaining byte.
                byte[] buffer = new byte[stream.Length];
                stream.Read(buffer, 0, buffer.Length);
                stream.Close();

                using (ByteArrayContent content = new ByteArrayContent(buffer))
                {
                    content.Headers.Remove("Content-Type");
                    // The header is added without validation so the boundary parameter is sent
                    // exactly as written. It must equal the Boundary string used in the body, or
                    // the parts cannot be split.
                    content.Headers.TryAddWithoutValidation("Content-Type", "multipart/form-data; boundary=" + Boundary);
                    // returns HTTP Response
                    fcsReceipt = _RESTClientAPI.HTTPPostData(tenantUri, content);
                    // The receipt is trimmed because the caller tests it for emptiness and copies
                    // it into the JSON receipt field, so a trailing newline from the reply would
                    // otherwise be carried along.
                    fcsReceipt = fcsReceipt.Trim();
                }
            }
            catch (Exception fileEx)
            {
                int.TryParse(fileEx.Message, out int iretval);
                // Any failure while reading the file or posting it ends here, and the empty
                // receipt is returned.
                _RESTClientAPI.HandleHttpResponseExceptions("Failed to obtain file FCS receipt", iretval);
            }

            _loginHelper.WriteLogData($"End ObtainCheckedInFileFCSReceipt() - FCS Receipt: {fcsReceipt}");
            return fcsReceipt;
        }
        #endregion

        /// <summary>
        /// Create a document which has a file associate to it
        /// </summary>
        /// <param name="filePath">Full file path in the file system</param>
        /// <param name="documentAttribute">Documnet atrribute</param>
        /// <returns>Returns the response from the server as a string. The response could be a serialized message with information,
        /// or just an empty string on success or an HTML error message on failure</returns>
        public string CreateNewDocumentWithRelatedFiles(string filePath, DocumentAttribute documentAttribute)
        {
            _loginHelper.WriteLogData($"Start CreateNewDocumentWithRelatedFiles() - filePath: {filePath}, documentAttribute: {documentAttribute}");
            string ret = string.Empty;
            string fileName = Path.GetFileName(filePath);
            // For C:\work\board.idf, the document title becomes board and the attached file's
            // title becomes board.idf.
            string docTitle = Path.GetFileNameWithoutExtension(filePath);

            // The order matters: the ticket must be stored in _FCScheckinTicket before the upload
            // reads it.
            ObtainFCSCheckinTicket();
            string FCSReceipt = ObtainCheckedInFileFCSReceipt(filePath);
            // No receipt means there was no usable ticket or the upload failed. In that case no
            // document is created and the empty string is returned.
            if (string.IsNullOrEmpty(FCSReceipt))
                return ret;

            // Describes one document in the IN_WORK state in the login helper's collab space, with
            // one related file that refers to the uploaded content by its receipt. The string form
            // of documentAttribute goes into both comment fields.
            List<DocObjectDataModel> collection = new List<DocObjectDataModel>(){new DocObjectDataModel()
            {
                DocType = "Document",
                DocObjectDataElement = new DocObjectDataElementModel
                {
                    title = docTitle,
                    collabspace = _loginHelper.CollabSpace,
                    state = "IN_WORK",
                    comments = documentAttribute.ToString()
                },
                relateddata = new DocObjectRelatedDataModel()
                {
                    files = new List<DocObjectFileDataModel>()
                    {
                        new DocObjectFileDataModel()
                        {
                            type = "Document",
                            dataelements = new DocObjectFileDataElementModel()
                            {
                                title = fileName,
                                receipt = FCSReceipt,
                                format = "generic",
                                comments = documentAttribute.ToString()
                            }
                        }
                    }
                }
            }
            };

            // The list is wrapped in DocumentModel, and the serialized request body takes its
            // shape from that wrapper.
            var DocObj = new DocumentModel<List<DocObjectDataModel>>(collection);
            string reqBody = JsonConvert.SerializeObject(DocObj);
            Uri tenantUri = new Uri($"{_loginHelper.SpaceURL.OriginalString}/resources/v1/modeler/documents?tenant={_loginHelper.TenantId}");

            try
            {
                // The JSON media type is set explicitly because StringContent otherwise sends
                // text/plain.
                using (StringContent content = new StringContent(reqBody))
                {
                    content.Headers.ContentType = new System.Net.Http.Headers.MediaTypeHeaderValue("application/json");
                    // returns HTTP Response
                    ret = _RESTClientAPI.HTTPPostData(tenantUri, content);
                }
            }
            catch (Exception jsonEx)
            {
                int.TryParse(jsonEx.Message, out int iretval);
                // A failed create leaves ret as the empty string. The uploaded file content has
                // already been checked in by this point.
                _RESTClientAPI.HandleHttpResponseExceptions("Failed to create new document with uploaded file", iretval);
            }

            _loginHelper.WriteLogData($"End CreateNewDocumentWithRelatedFiles()");
            return ret;
        }

        /// <summary>
        /// Attach new file to existing document
        /// </summary>
        /// <param name="fcsReceipt">the receipt that returned from file post (after file has been checked in)</param>
        public void AttachNewFileToExistingDocument(string fcsReceipt)
        {
            //Build the request body
            List<DocObjectFileDataModel> collection = new List<DocObjectFileDataModel>()
            {
                new DocObjectFileDataModel()
                {
                    // Builds one file entry that carries the given receipt and posts it to the
                    // files collection of the document named in the path. The same document ID
                    // appears in relativePath and in the URL.
                    type = "Document",
                    relativePath = "/resources/v1/modeler/documents/930F0352B3400000640745180014D754",
                    dataelements = new DocObjectFileDataElementModel()
                    {
                        title = "Fruits_1.txt",
                        receipt = fcsReceipt,
                        format = "generic"
                    }
                } };

            DocumentModel<List<DocObjectFileDataModel>> DocObj = new DocumentModel<List<DocObjectFileDataModel>>(collection);
            // The entry is wrapped in DocumentModel and serialized the same way as in
            // CreateNewDocumentWithRelatedFiles.
            string reqBody = JsonConvert.SerializeObject(DocObj);

            Uri tenantUri = new Uri($"{_loginHelper.SpaceURL.OriginalString}/resources/v1/modeler/documents/930F0352B3400000640745180014D754/files?tenant={_loginHelper.TenantId}");

            string result = string.Empty;

            try
            {
                using (StringContent content = new StringContent(reqBody))
                {
                    content.Headers.ContentType = new System.Net.Http.Headers.MediaTypeHeaderValue("application/json");
                    // returns HTTP Response
                    result = _RESTClientAPI.HTTPPostData(tenantUri, content);
                }
            }
            catch (Exception jsonEx)
            {
                int.TryParse(jsonEx.Message, out int iretval);
                // The server reply is held only in result, and the method returns nothing in
                // either outcome.
                _RESTClientAPI.HandleHttpResponseExceptions("Failed to attach new file to existing Doc", iretval);
            }
        }
        /// <summary>
        /// Search for the existing document in the collab space
        /// </summary>
        /// <param name="searchStr">search string</param>
        public void GetExistingDocuments(string searchStr)
        {
            // Sends a GET search request with searchStr inserted into the URL as given.
            var tenantUri = new Uri($"{_loginHelper.SpaceURL.OriginalString}/resources/v1/modeler/documents/search?searchStr={searchStr}?tenant={_loginHelper.TenantId}");
            string responseData = string.Empty;

            try
            {
                // returns HTTP Response 
                responseData = _RESTClientAPI.HTTPGetData(tenantUri);

            }
            catch (Exception jsonEx)
            {
                int.TryParse(jsonEx.Message, out int iretval);
                // A failed search ends here, and the method returns nothing in either outcome.
                _RESTClientAPI.HandleHttpResponseExceptions("Failed to search the document", iretval);
            }
        }

		/// <summary>
        /// Retrieve document information
        /// </summary>
        public void GetExistingDocumentsInfo()
        {
            string DocID = "";
            // Requests one document's record by putting DocID in the path segment after documents.
            var tenantUri = new Uri($"{_loginHelper.SpaceURL.OriginalString}/resources/v1/modeler/documents/{DocID}?tenant={_loginHelper.TenantId}");

            string responseData = string.Empty;

            try
            {
                // returns HTTP Response 
                responseData = _RESTClientAPI.HTTPGetData(tenantUri);
            }
            catch (Exception jsonEx)
            {
                int.TryParse(jsonEx.Message, out int iretval);
                _RESTClientAPI.HandleHttpResponseExceptions("Failed to fetch document information", iretval);
            }
        }

        /// <summary>
        /// Obtain download receipt and do the download
        /// </summary>
        /// <param name="DocID">Document ID to be downloaded</param>
        /// <param name="FilePath">Document file path in the file system</param>
        /// <returns>Returns the name of the downloaded file, or an empty string if no download ticket was obtained, the file name points outside the target folder or the download failed and left no file of that name</returns>
        public string DownloadTaskDeliverable(string DocID, string FilePath)
        {
            _loginHelper.WriteLogData($"Start DownloadTaskDeliverable() - DocID: {DocID}, FilePath: {FilePath}");
            string FCSTicketURL = string.Empty;
            string fileName = string.Empty;
            // UriBuilder only produces the string handed to the Uri constructor. The download
            // ticket is requested with a PUT that has no body, as the check-in ticket is.
            UriBuilder builder = new UriBuilder($"{_loginHelper.SpaceURL.OriginalString}/resources/v1/modeler/documents/{DocID}/files/DownloadTicket?tenant={_loginHelper.TenantId}");

            Uri tenantUri = new Uri(builder.ToString());
            string responseData = string.Empty;
            try
            {
                responseData = _RESTClientAPI.HTTPPutData(tenantUri, null);
                // A null or empty reply, or an empty ticket collection, throws here and is caught.
                // That leaves FCSTicketURL and fileName empty, so no download is attempted.
                FCSDownloadResponseModel responseModel = JsonConvert.DeserializeObject<FCSDownloadResponseModel>(responseData);
                FCSTicketURL = responseModel.FCSTicketCollection[0].downloadTicketDataelement.ticketURL;
                fileName = responseModel.FCSTicketCollection[0].downloadTicketDataelement.fileName;
            }
            catch (Exception jsonEx)
            {
                int.TryParse(jsonEx.Message, out int iretval);
                _RESTClientAPI.HandleHttpResponseExceptions("Failed to fetch download URL", iretval);
            }

            _loginHelper.WriteLogData($"DownloadTaskDeliverable() - FCSTicketURL: {FCSTicketURL}, fileName: {fileName}");
            // Both the ticket URL and the name supplied by the server are needed. Otherwise the
            // empty fileName is returned.
            if (!string.IsNullOrEmpty(FCSTicketURL) && !string.IsNullOrEmpty(fileName))
            {
                var downloadURI = new Uri(FCSTicketURL);
                string targetFolder = FilePath;
                // The file name comes from the server, so the combined path is tested before
                // anything is written. With FilePath C:\out and name ..\x.dll, the full path is
                // C:\x.dll, which does not start with C:\out\ and is rejected. A rooted name such
                // as D:\x.dll replaces the folder in Path.Combine and is rejected too.
                FilePath = Path.Combine(FilePath, fileName);
                if (IsPathInsideFolder(targetFolder, FilePath))
                {
                    try
                    {
                        // Task.Run with .Result blocks the caller until the async download
                        // finishes. A failure comes out of Result as an AggregateException and is
                        // handled by the catch below.
                        responseData = Task.Run(async () => await _RESTClientAPI.DownloadFileTaskAsync(downloadURI, FilePath)).Result;
                    }
                    catch (Exception fileEx)
                    {
                        int.TryParse(fileEx.Message, out int iretval);
                        // A file of that name that was there before stays, and its name is kept.
                        if (!File.Exists(FilePath))
                            fileName = string.Empty;
                        _RESTClientAPI.HandleHttpResponseExceptions("Failed to download the task deliverable", iretval);
                    }
                }
                else
                {
                    _loginHelper.WriteLogData($"DownloadTaskDeliverable() - file name outside target folder: {fileName}");
                    // A rejected name is cleared so the caller gets the empty string, and code 0
                    // is passed because no HTTP reply is involved.
                    fileName = string.Empty;
                    _RESTClientAPI.HandleHttpResponseExceptions("Failed to download the task deliverable", 0);
                }
            }

            _loginHelper.WriteLogData($"End DownloadTaskDeliverable()");
            return fileName;
        }

        /// <summary>
        /// Returns true only when path resolves to somewhere strictly below folder; folder itself
        /// does not match. An empty folder means the current directory. Both paths go through
        /// GetFullPath first, so .. segments are resolved before the prefix test, and the
        /// comparison ignores case.
        /// </summary>
        private static bool IsPathInsideFolder(string folder, string path)
        {
            string baseFolder = Path.GetFullPath(string.IsNullOrEmpty(folder) ? "." : folder);
            // The trailing separator makes C:\out\ the prefix, so a sibling such as
            // C:\outside\a.txt does not match folder C:\out.
            if (!baseFolder.EndsWith(Path.DirectorySeparatorChar.ToString()))
                baseFolder += Path.DirectorySeparatorChar;
            return Path.GetFullPath(path).StartsWith(baseFolder, StringComparison.OrdinalIgnoreCase);
        }

		/// <summary>
        /// Get the document metadata
        /// </summary>
        public void RetrieveExistingDocFilesMetadata()
        {
            string DocID = string.Empty;
            // Requests the files collection of the document whose ID fills the path segment.
            var tenantUri = new Uri($"{_loginHelper.SpaceURL.OriginalString}/resources/v1/modeler/documents/{DocID}/files?tenant={_loginHelper.TenantId}");
            string responseData = string.Empty;

            try
            {
                // returns HTTP Response 
                responseData = _RESTClientAPI.HTTPGetData(tenantUri);
            }
            catch (Exception jsonEx)
            {
                int.TryParse(jsonEx.Message, out int iretval);
                _RESTClientAPI.HandleHttpResponseExceptions("Failed to fetch Document meta data", iretval);
            }
        }
        
        /// <summary>
        /// Create physical products in ds:Eng
        /// </summary>
        /// <param name="TitleDescEIN">Composed of Title Description and EIN information in a tuple</param>
        /// <returns>The PLM IDs of the created physical products</returns>
        public IEnumerable<string> CreateEngPhysicalProducts(IEnumerable<Tuple<string, string, string>> TitleDescEIN)
		{
            // Count() enumerates TitleDescEIN once for the log, and the loop enumerates it again,
            // so the sequence must be one that can be read twice.
            _loginHelper.WriteLogData($"Start CreateEngPhysicalProducts(), Total {TitleDescEIN.Count()} physical products to be created");

            List<ItemRequestModel> requestObjs = new List<ItemRequestModel>();
            List<String> createdPhysicalProductIDs = new List<String>();

            // Each tuple supplies the title, description and part number (Item1 to Item3). All
            // items go into a single request, and an empty sequence still sends a request with an
            // empty list.
            foreach (Tuple<string, string, string> titleDescTuple in TitleDescEIN)
            {
                requestObjs.Add(new ItemRequestModel()
                {
                    ObjectType = "VPMReference",
                    Attributes = new AttributesModel()
                    {
                        Title = titleDescTuple.Item1,
                        Description = titleDescTuple.Item2,
                        EnterpriseReference = new EnterpriseReferenceModel()
                        { 
                            PartNumber = titleDescTuple.Item3                            
                        },

                        IsManufacturable = true
                    }
                });
            }

            PhysicalProductRequestModel requestModel = new PhysicalProductRequestModel()
            {
                ItemRequestModels = requestObjs
            };
            string reqBody = JsonConvert.SerializeObject(requestModel);
            // Every item is posted together to the EngItem collection in one call.
            Uri tenantUri = new Uri($"{_loginHelper.SpaceURL.OriginalString}/resources/v1/modeler/dseng/dseng:EngItem?tenant={_loginHelper.TenantId}");

            string responseData = string.Empty;

            try
            {
                using (StringContent content = new StringContent(reqBody))
                {
                    content.Headers.ContentType = new System.Net.Http.Headers.MediaTypeHeaderValue("application/json");
                    // returns HTTP Response
                    responseData = _RESTClientAPI.HTTPPostData(tenantUri, content);

                    PhysicalProductResponseModel jsonResponse = JsonConvert.DeserializeObject<PhysicalProductResponseModel>(responseData);

                    // IDs are collected in the order the reply lists them. A null reply or a
                    // TotalItems of 0 leaves the list empty.
                    if (jsonResponse != null && jsonResponse.TotalItems > 0)
                    {
                        foreach (PhysicalProductItemModel physicalProduct in jsonResponse.PhysicalProducts)
						{
                            createdPhysicalProductIDs.Add(physicalProduct.ID);
						}
                        _loginHelper.WriteLogData($"Physical products created, total counrt: {jsonResponse.TotalItems}");
                    }
                }
            }
            catch (Exception jsonEx)
            {
                int.TryParse(jsonEx.Message, out int iretval);
                // Any IDs added before an exception are still returned; a failure before the reply
                // is parsed returns an empty list.
                _RESTClientAPI.HandleHttpResponseExceptions("Failed to create physical products in ds:Eng", iretval);
            }

            _loginHelper.WriteLogData($"End CreateEngPhysicalProducts()");
            return createdPhysicalProductIDs;
        }

        /// <summary>
        /// Create electronic physical components in ds:Eng
        /// </summary>
        /// <param name="TitleDescEIN">Composed of Title Description and EIN information in a tuple</param>
        /// <returns>An enumerable of one PLM ID per element in the iterable argument</returns>
        public IEnumerable<string> CreateElectronicPhysicalComponents(IEnumerable<Tuple<string, string, string>> TitleDescEIN)
		{
			_loginHelper.WriteLogData($"Start CreateECADPhysicalComponent(), Total {TitleDescEIN.Count()} electronic components to be created");

			List<ItemRequestModel> requestObjs = new List<ItemRequestModel>();
			List<String> createdPhysicalProductIDs = new List<String>();

			foreach (Tuple<string, string, string> titleDescTuple in TitleDescEIN)
			{
				// PLMPCBPhysicalComponent is set to an empty anonymous object, which Newtonsoft
				// serializes as {}, so the attribute appears in the request with no fields. That
				// is the only difference in the request body from CreateEngPhysicalProducts.
				requestObjs.Add(new ItemRequestModel()
				{
					ObjectType = "VPMReference",
					Attributes = new AttributesModel()
					{
						Title = titleDescTuple.Item1,
						IsManufacturable = true,
                        Description = titleDescTuple.Item2,
						EnterpriseReference = new EnterpriseReferenceModel()
						{
							PartNumber = titleDescTuple.Item3
						},
						PLMPCBPhysicalComponent = new { }
                    }
				});
			}

			PhysicalProductRequestModel requestModel = new PhysicalProductRequestModel()
			{
				ItemRequestModels = requestObjs
            };
			string reqBody = JsonConvert.SerializeObject(requestModel);
			// Posted to the same EngItem collection as the physical products. The reply is read
			// the same way, so IDs come back in reply order.
			Uri tenantUri = new Uri($"{_loginHelper.SpaceURL.OriginalString}/resources/v1/modeler/dseng/dseng:EngItem?tenant={_loginHelper.TenantId}");

			string responseData = string.Empty;

			try
			{
                using (StringContent content = new StringContent(reqBody))
				{
					content.Headers.ContentType = new System.Net.Http.Headers.MediaTypeHeaderValue("application/json");
					// returns HTTP Response
					responseData = _RESTClientAPI.HTTPPostData(tenantUri, content);

					PhysicalProductResponseModel jsonResponse = JsonConvert.DeserializeObject<PhysicalProductResponseModel>(responseData);

					if (jsonResponse != null && jsonResponse.TotalItems > 0)
					{
						foreach (PhysicalProductItemModel physicalProduct in jsonResponse.PhysicalProducts)
						{
							createdPhysicalProductIDs.Add(physicalProduct.ID);
						}
						_loginHelper.WriteLogData($"Electronic components created, total counrt: {jsonResponse.TotalItems}");
					}
				}
			}
			catch (Exception jsonEx)
			{
				int.TryParse(jsonEx.Message, out int iretval);
				_RESTClientAPI.HandleHttpResponseExceptions("Failed to create electronic components in ds:Eng", iretval);
			}

			_loginHelper.WriteLogData("End CreateElectronicPhysicalComponents()");
			return createdPhysicalProductIDs;
		}

        /// <summary>
        /// Create electronic 3D package in ds:Eng
        /// </summary>
        /// <param name="TitleDescEIN">Composed of Title Description and EIN information in a tuple</param>
        /// <returns>An enumerable of one PLM ID per element in the iterable argument</returns>
        public IEnumerable<string> CreateElectronic3DPackage(IEnumerable<Tuple<string, string, string>> TitleDescEIN)
		{
			_loginHelper.WriteLogData($"Start CreateECADPhysicalComponent(), Total {TitleDescEIN.Count()} electronic components to be created");

			List<ItemRequestModel> requestObjs = new List<ItemRequestModel>();
			List<String> createdPhysicalProductIDs = new List<String>();

			foreach (Tuple<string, string, string> titleDescTuple in TitleDescEIN)
			{
				// Same request as CreateElectronicPhysicalComponents, except that PLMPCB3DPackage,
				// rather than PLMPCBPhysicalComponent, carries the empty object.
				requestObjs.Add(new ItemRequestModel()
				{
					ObjectType = "VPMReference",
					Attributes = new AttributesModel()
					{
						Title = titleDescTuple.Item1,
						IsManufacturable = true,
                        Description = titleDescTuple.Item2,
						EnterpriseReference = new EnterpriseReferenceModel()
						{
							PartNumber = titleDescTuple.Item3
						},
						PLMPCB3DPackage = new { }
                    }
				});
			}

			PhysicalProductRequestModel requestModel = new PhysicalProductRequestModel()
			{
				ItemRequestModels = requestObjs
            };
			string reqBody = JsonConvert.SerializeObject(requestModel);
			Uri tenantUri = new Uri($"{_loginHelper.SpaceURL.OriginalString}/resources/v1/modeler/dseng/dseng:EngItem?tenant={_loginHelper.TenantId}");

			string responseData = string.Empty;

			try
			{
                using (StringContent content = new StringContent(reqBody))
				{
					content.Headers.ContentType = new System.Net.Http.Headers.MediaTypeHeaderValue("application/json");
					// returns HTTP Response
					responseData = _RESTClientAPI.HTTPPostData(tenantUri, content);

					PhysicalProductResponseModel jsonResponse = JsonConvert.DeserializeObject<PhysicalProductResponseModel>(responseData);

					// A null reply or a TotalItems of 0 returns an empty list, and any failure is
					// handed to the catch with the components' message.
					if (jsonResponse != null && jsonResponse.TotalItems > 0)
					{
						foreach (PhysicalProductItemModel physicalProduct in jsonResponse.PhysicalProducts)
						{
							createdPhysicalProductIDs.Add(physicalProduct.ID);
						}
						_loginHelper.WriteLogData($"Electronic components created, total counrt: {jsonResponse.TotalItems}");
					}
				}
			}
			catch (Exception jsonEx)
			{
				int.TryParse(jsonEx.Message, out int iretval);
				_RESTClientAPI.HandleHttpResponseExceptions("Failed to create electronic components in ds:Eng", iretval);
			}

			_loginHelper.WriteLogData("End CreateElectronicPhysicalComponents()");
			return createdPhysicalProductIDs;
		}

        /// <summary>
        /// Attach refrenced objects (ds:Eng items) to electronic physical components in ds:Eng
        /// </summary>
        /// <param name="PartRefObjsID">A list of PLM IDs correspondting to the refrenced objects</param>
        /// <returns>The IDs of the attached referenced objects</returns>
        public IEnumerable<string> AttachEngItemsToElectronicPhysicalComponent(string ElectronicCompPlmID, IEnumerable<string> PartRefObjsID)
		{
            // Like the creation methods, this enumerates PartRefObjsID twice: once to count for
            // the log and once in the loop.
            _loginHelper.WriteLogData($"Start AttachEngItemsToElectronicPhysicalComponent(), Total {PartRefObjsID.Count()} parts to be attached");
            List<InstanceModel> instanceModels = new List<InstanceModel>();            
            List<String> attachedRefObjID = new List<String>();
            // The space URL is parsed into a Uri and its ToString form becomes each Source. That
            // form can differ from OriginalString, for example by adding a trailing slash to a
            // bare host.
            Uri sourceSpace = new Uri(_loginHelper.SpaceURL.OriginalString);

            foreach (string PartRefID in PartRefObjsID)
            {
                // Each part ID becomes one instance whose reference points at that EngItem. For ID
                // P1, the relative path is /resources/v1/modeler/dseng/dseng:EngItem/P1.
                instanceModels.Add(new InstanceModel()
                {
                    ReferencedObject = new ReferencedObjectModel()
                    {
                        Source = sourceSpace.ToString(),
                        Type = "dseng:EngItem",
                        Identifier = PartRefID,
                        RelativePath = "/resources/v1/modeler/dseng/dseng:EngItem/" + PartRefID
                    }
                });
            }

            EngItemAttachRequestModel requestModel = new EngItemAttachRequestModel()
            {                
                Instances = instanceModels
            };
            string reqBody = JsonConvert.SerializeObject(requestModel);
            // Instances are posted under the component's own EngInstance collection, so
            // ElectronicCompPlmID chooses the parent that receives them.
            Uri tenantUri = new Uri($"{_loginHelper.SpaceURL.OriginalString}/resources/v1/modeler/dseng/dseng:EngItem/{ElectronicCompPlmID}/dseng:EngInstance?tenant={_loginHelper.TenantId}");

            string responseData = string.Empty;

            try
            {
                using (StringContent content = new StringContent(reqBody))
                {
                    content.Headers.ContentType = new System.Net.Http.Headers.MediaTypeHeaderValue("application/json");
                    // returns HTTP Response
                    responseData = _RESTClientAPI.HTTPPostData(tenantUri, content);
                    
                    ReferencedObjectResponseModel jsonResponse = JsonConvert.DeserializeObject<ReferencedObjectResponseModel>(responseData);

                    // The returned IDs are read from the reply's PhysicalProducts list, in reply
                    // order. A null reply or a zero count yields an empty list.
                    if (jsonResponse != null && jsonResponse.TotalItems > 0)
                    {
                        foreach (RefObjectsItemModel refObject in jsonResponse.PhysicalProducts)
                        {
                            attachedRefObjID.Add(refObject.ID);
                        }
                        _loginHelper.WriteLogData($"Parts as refrenced objects,  total counrt: {jsonResponse.TotalItems}");
                    }
                }
            }
            catch (Exception jsonEx)
            {
                int.TryParse(jsonEx.Message, out int iretval);
                _RESTClientAPI.HandleHttpResponseExceptions("Failed to attach parts to electronic components in ds:Eng", iretval);
            }

            _loginHelper.WriteLogData($"End AttachEngItemsToElectronicPhysicalComponent()");
            return attachedRefObjID;
        }
        
        /// <summary>
        /// Gets a flag that determined if to search only the current collab space or all collab spaces
        /// </summary>
        private string SearchSpecificCollabSpace
        {
            get
            {
                // Read lazily from a key under the current user's registry hive. A non-empty value
                // is cached for the object's lifetime, while a missing key or value leaves the
                // cache empty, so the registry is read again on the next access. Any registry
                // error yields the empty string.
                if (string.IsNullOrEmpty(_searchSpecificCollabSpace))
                {
                    string NDCSWAddInKey = "SOFTWARE\\SolidWorks\\SolidWorks 2026\\CircuitWorks\\";
                    try
                    {
                        using (Microsoft.Win32.RegistryKey key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(NDCSWAddInKey))
                        {
                            if (key != null)
                            {
                                object currentUserValue = key.GetValue(KeyNameSearchSpecificCollabSpace);
                                if (currentUserValue != null)
                                {
                                    _searchSpecificCollabSpace = currentUserValue.ToString();
                                }
                            }
                        }
                    }
                    catch
                    {
                        _searchSpecificCollabSpace = string.Empty;
                    }
                }
                return _searchSpecificCollabSpace;
            }
        }

        /// <summary>
        /// Gets a flag that determines if the search ignores the PLMPCBPhysicalComponent kind
        /// </summary>
        private string IgnorePLMPCBPhysicalComponent
        {
            get
            {
                // Same lazy read and caching as SearchSpecificCollabSpace, from the same key but a
                // different value name. Only the string 1 is treated as set by the search code.
                if (string.IsNullOrEmpty(_ignorePLMPCBPhysicalComponent))
                {
					string NDCSWAddInKey = "SOFTWARE\\SolidWorks\\SolidWorks 2026\\CircuitWorks\\";
					try
                    {
                        using (Microsoft.Win32.RegistryKey key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(NDCSWAddInKey))
                        {
                            if (key != null)
                            {
                                object currentUserValue = key.GetValue(KeyNameIgnorePLMPCBPhysicalComponent);
                                if (currentUserValue != null)
                                {
                                    _ignorePLMPCBPhysicalComponent = currentUserValue.ToString();
                                }
                            }
                        }
                    }
                    catch
                    {
                        _ignorePLMPCBPhysicalComponent = string.Empty;
                    }
                }
                return _ignorePLMPCBPhysicalComponent;
            }
        }

        /// <summary>
        /// Search for ECAD enterprise components in the database
        /// </summary>
        /// <param name="DocumentTitle">The requested document title</param>
        /// <param name="CollabSpaceName">Collab name</param>
        /// <returns>Returns a flat list with nine fields per matching component, or null if the search failed</returns>
        public List<string> SearchElectronicComponents(string DocumentTitle, string CollabSpaceName)
        {
            _loginHelper.WriteLogData($"Start SearchPLMPCBComponent() - searchString: {DocumentTitle}");
            
			// Stays an empty list when nothing matches and becomes null only on an exception, so
			// callers can tell a failure from no match.
			List<string> pdmMatchingDocs = new List<string>();
            bool searchSpecificCollabFlag = false;
            if (SearchSpecificCollabSpace == "1")
                searchSpecificCollabFlag = true;
            // A non-empty CollabSpaceName turns the project filter on, and an empty one turns it
            // off.
            if (string.IsNullOrEmpty(CollabSpaceName))
                searchSpecificCollabFlag = false;
            else
                searchSpecificCollabFlag = true;

            // First search for physical products
            string searchString = "([ds6w:label]:\"" + DocumentTitle + "\") AND ([ds6w:type]:VPMReference) AND ([ds6w:kind]:PLMPCBPhysicalComponent)";
            // Four query forms, chosen by the project flag and the ignore flag. With title R1, no
            // collab space and the ignore flag not 1, the query is ([ds6w:label]:"R1") AND
            // ([ds6w:type]:VPMReference) AND ([ds6w:kind]:PLMPCBPhysicalComponent). With space CS1
            // and the ignore flag 1, it is the label and type terms plus ([ds6w:project]:"CS1")
            // with no kind term.
            if (IgnorePLMPCBPhysicalComponent == "1")
                searchString = "([ds6w:label]:\"" + DocumentTitle + "\") AND ([ds6w:type]:VPMReference)";
            if (searchSpecificCollabFlag && IgnorePLMPCBPhysicalComponent != "1")
                searchString = "([ds6w:label]:\"" + DocumentTitle + "\") AND ([ds6w:type]:VPMReference) AND ([ds6w:project]:\"" + CollabSpaceName + "\") AND ([ds6w:kind]:PLMPCBPhysicalComponent)";
            if (searchSpecificCollabFlag && IgnorePLMPCBPhysicalComponent == "1")
                searchString = "([ds6w:label]:\"" + DocumentTitle + "\") AND ([ds6w:type]:VPMReference) AND ([ds6w:project]:\"" + CollabSpaceName + "\")";

            // HttpUtility.UrlEncode turns spaces into + and quotes and colons into %22 and %3a,
            // but leaves parentheses as they are, so they are replaced by hand afterwards.
            searchString = HttpUtility.UrlEncode(searchString);
            searchString = searchString.Replace("(", "%28");
            searchString = searchString.Replace(")", "%29");

            var tenantUri = new Uri($"{_loginHelper.SpaceURL.OriginalString}/resources/v1/modeler/dseng/dseng:EngItem/search?$mask=dsmveng:EngItemMask.Details&$searchStr={searchString}&tenant={_loginHelper.TenantId}");

            string responseData = string.Empty;

            try
            {
                // returns HTTP Response 
                responseData = _RESTClientAPI.HTTPGetData(tenantUri);
                PhysicalProductResponseModel jsonResponse = JsonConvert.DeserializeObject<PhysicalProductResponseModel>(responseData);

                if (jsonResponse != null && jsonResponse.TotalItems > 0)
                {
                    // Each product adds nine entries in a fixed order: title, name, revision,
                    // state, description, ID, owner, last-modified text and collab space. With two
                    // matches the list holds 18 strings, and the second product's ID is at index
                    // 14.
                    foreach (PhysicalProductItemModel physicalProduct in jsonResponse.PhysicalProducts)
                    {
                        string myDateString = physicalProduct.LastModifiedDateTime.ToString();
                        pdmMatchingDocs.Add(physicalProduct.Title);
                        pdmMatchingDocs.Add(physicalProduct.Name);                        
                        pdmMatchingDocs.Add(physicalProduct.Revision);
                        pdmMatchingDocs.Add(physicalProduct.State);
                        pdmMatchingDocs.Add(physicalProduct.Description);

                        pdmMatchingDocs.Add(physicalProduct.ID);
                        pdmMatchingDocs.Add(physicalProduct.Owner);
                        pdmMatchingDocs.Add(myDateString);
                        pdmMatchingDocs.Add(physicalProduct.CollabSpace);

                    }
                    _loginHelper.WriteLogData($"Physical products matching results, total counrt: {jsonResponse.TotalItems}");
                }
            }
            catch (Exception jsonEx)
            {
                // Null, not an empty list, marks failure, and any entries added before the
                // exception are dropped with it.
                pdmMatchingDocs = null;
                int.TryParse(jsonEx.Message, out int iretval);
                _RESTClientAPI.HandleHttpResponseExceptions("Failed to search the User", iretval);
            }

            _loginHelper.WriteLogData($"End SearchPLMPCBComponent() - ECAD Matching Docs count: {pdmMatchingDocs?.Count() ?? 0}");
            return pdmMatchingDocs;
        }

        /// <summary>
        /// Search for SolidWorks parts in the database
        /// </summary>
        /// <param name="PartTitle">The requested part title</param>
        /// <returns>Returns the PLM ID of the most recently modified matching part, or an empty string if none exists</returns>
        public string SearchSavedSWPart(string PartTitle)
        {
            _loginHelper.WriteLogData($"Start SearchSavedSWPart() - searchString: {PartTitle}");
            string matchingPLMID = string.Empty;

			// First search for physical products
			string searchString = "([ds6w:label]:\"" + PartTitle + "\") AND ([ds6w:type]:VPMReference) AND ([ds6w:project]:\"" + _loginHelper.CollabSpace + "\")";
			// The query always filters on the login helper's collab space, and it is encoded with
			// the same steps as in SearchElectronicComponents.
			searchString = HttpUtility.UrlEncode(searchString);
			searchString = searchString.Replace("(", "%28");
			searchString = searchString.Replace(")", "%29");

			var tenantUri = new Uri($"{_loginHelper.SpaceURL.OriginalString}/resources/v1/modeler/dseng/dseng:EngItem/search?$mask=dsmveng:EngItemMask.Details&$searchStr={searchString}&tenant={_loginHelper.TenantId}");

			string responseData = string.Empty;

			try
			{
				// returns HTTP Response 
				responseData = _RESTClientAPI.HTTPGetData(tenantUri);
				PhysicalProductResponseModel jsonResponse = JsonConvert.DeserializeObject<PhysicalProductResponseModel>(responseData);

                if (jsonResponse != null && jsonResponse.TotalItems > 0)
                {
                    // The latest LastModifiedDateTime wins. OrderByDescending is stable, so among
                    // equal times the product listed first in the reply is chosen.
                    var mostRecentCreated = jsonResponse.PhysicalProducts.OrderByDescending(t => t.LastModifiedDateTime).First();
                    matchingPLMID = mostRecentCreated.ID;
                    _loginHelper.WriteLogData($"SearchSavedSWPart Name: {mostRecentCreated.Name}");

				}
			}
			catch (Exception jsonEx)
			{
				int.TryParse(jsonEx.Message, out int iretval);
				// On failure, matchingPLMID stays empty, the same value returned when nothing
				// matches.
				_RESTClientAPI.HandleHttpResponseExceptions("Failed to search the User", iretval);
			}

            _loginHelper.WriteLogData($"End SearchSavedSWPart() - ECAD Matching Docs count: {matchingPLMID}");
            return matchingPLMID;
        }
    }
}
