/*
 * Declares the DocumentAttribute values and the internal IDocumentHelper contract for creating,
 * finding, downloading and linking platform documents, parts and electronic components. The enum's
 * extra names add no new values; each one shares the value of one of the first five members.
 */
using _cw3DXWebClient.API.Interfaces;
using _cw3DXWebClient.Models;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Collections.Generic;
using System.Net.Http;
using System.Net.Http.Headers;

namespace _cw3DXWebClient.API
{
    /// <summary>
    /// Enum of Document type.
    /// </summary>
    public enum DocumentAttribute
    {
        EDMD_Baseline,
        EDMD_ChangeProposal,
        EDMD_ChangeResponse,
        EDMD_ChangeClearance,
        EDMD_Layer,
        /// <summary>
        /// Aliases reuse existing values. MAIN is 0, like EDMD_Baseline, and SECONDARY, IDX3 and
        /// Assigned are all 1, so they compare equal to EDMD_ChangeProposal, and ToString on 1 may
        /// return any of those names.
        /// </summary>
        MAIN = EDMD_Baseline,
        SECONDARY = EDMD_ChangeProposal,
        IDX3 = EDMD_ChangeProposal,
        Assigned = EDMD_ChangeProposal,
        /// <summary>
        /// Completed is 2, the same value as EDMD_ChangeResponse.
        /// </summary>
        Completed = EDMD_ChangeResponse,
    }
}

namespace _cw3DXWebClient.API.Interfaces
{
    interface IDocumentHelper
    {
        void AttachNewFileToExistingDocument(string fcsReceipt);
        string CreateNewDocumentWithRelatedFiles(string filePath, DocumentAttribute documentAttribute);
        void GetExistingDocuments(string searchStr);
        string DownloadTaskDeliverable(string DocID, string FilePath);
        void RetrieveExistingDocFilesMetadata();
        void GetExistingDocumentsInfo();
        IEnumerable<string> CreateEngPhysicalProducts(IEnumerable<Tuple<string, string, string>> TitleDescEIN);
        IEnumerable<string> CreateElectronicPhysicalComponents(IEnumerable<Tuple<string, string, string>> TitleDescEIN);
        IEnumerable<string> CreateElectronic3DPackage(IEnumerable<Tuple<string, string, string>> TitleDescEIN);
        List<string> SearchElectronicComponents(string DocumentTitle, string CollabSpaceName);
        string SearchSavedSWPart(string PartTitle);
        IEnumerable<string> AttachEngItemsToElectronicPhysicalComponent(string ElectronicCompPlmID, IEnumerable<string> PartRefObjsID);
    }
}
