using System;
using System.Collections.Generic;
using System.Net.Http;
using System.Net.Http.Headers;
using Newtonsoft.Json.Linq;

using _cw3DXWebClient.Models;

namespace _cw3DXWebClient.API
{
    /// <summary>
    /// Enum of task states.
    /// </summary>
    public enum TaskState
    {
        /// <summary>
        /// Task maturity states, listed in the order of the task lifecycle.
        /// </summary>
        Draft,
        ToDo,
        InWork,
        InApproval,
        Completed,
        // Other spellings of the same states: a new task is pulled once it is assigned, a
        // response hands it back for review.
        Create = ToDo,
        Open = ToDo,
        Reviewed = InApproval,
        IsAssignedToSupervisor = InApproval,
        Done = Completed
    }
}

namespace _cw3DXWebClient.API.Interfaces
{
    /// <summary>
    /// Top-level contract used by the design tool for task, deliverable and component workflows
    /// against the server.
    /// </summary>
    public interface IPlatformClient
    {
        /// <summary>
        /// Global comments text of the task context document.
        /// </summary>
        string GlobalTaskComments { get; set; }

        /// <summary>
        /// Flag to indicate if successfully connected to the 3DPlatform.
        /// </summary>
        bool IsPlatformInitialized { get; }

        /// <summary>
        //The set sets the collaborator plmID which is required to execute search collaborator rest API.
        /// </summary>
        string CollaboratorID { set; }

        /// <summary>
        /// Executes the REST API call for Collaborator search.
        /// </summary>
        /// <param name="collaboratorName">Collaborator name to search.</param>
        /// <returns>
        /// Returns a dictionary of the key value pair of all the retrieved collaborator.
        /// </returns>
        IEnumerable<KeyValuePair<string, string>> SearchCollaboratorName(string collaboratorName);

        /// <summary>
        /// Initializes the connection to 3DPlatform.
        /// </summary>
        /// <param name="SpaceUrl">string, Space URL</param>
        /// <param name="MCADUserName">string, Mcad system logged in user name.</param>
        /// <param name="CASCookie">string, authentication cookie value</param>
        /// <param name="PassportURL">string, PassportURL</param>
        void InitializePlatform(string SpaceUrl, string MCADUserName, string CASCookie, string PassportURL);

        /// <summary>
        /// Executes the REST API operations
        /// </summary>
        /// <param name="taskState">TaskState enum.</param>
        /// <param name="plmId">string, plmId of the task context object.</param>
        /// <param name="downloadPath">string, folder path where the file will be downloaded.</param>
        /// <returns>
        /// Returns the downloaded file path.
        /// </returns>
        string DownloadAssignedTaskDeliverableFile(TaskState taskState, string plmId, string downloadPath, TaskSynopsis taskSynopsis = TaskSynopsis.None);

        /// <summary>
        /// Executes the REST API operations
        /// </summary>
        /// <param name="taskState">TaskState enum.</param>
        /// <param name="plmId">string, plmId of the task context object.</param>
        /// <param name="collaboratorName">string, collaborator name that needs to be searched.</param>
        void SearchUserAssignedTask(TaskState taskState, string plmId, string collaboratorName, TaskSynopsis taskSynopsis = TaskSynopsis.None);

        /// <summary>
        /// Executes the REST API operations
        /// </summary>
        /// <param name="IdxFileFullPath"></param>
        /// <param name="PlmId"></param>
        /// <param name="documentAttribute"></param>
        void CreateTaskAndUploadDeliverableFile(string IdxFileFullPath, string PlmId, DocumentAttribute documentAttribute, TaskSynopsis taskSynopsis = TaskSynopsis.EDMD_Baseline);

        /// <summary>
        /// Executes the REST API operations
        /// </summary>
        /// <param name="IdxFileFullPath">string, full path to updated idx file.</param>
        /// <param name="taskState">TaskState enum value.</param>
        void UpdateTaskAndUploadDeliverableFile(string IdxFileFullPath, TaskState taskState, TaskSynopsis taskSynopsis = TaskSynopsis.None);

        /// <summary>
        /// Executes the REST API operations
        /// </summary>
        void MarkTaskAsComplete();

        /// <summary>
        /// Executes the REST API operations
        /// </summary>
        /// <param name="taskState">TaskState enum.</param>
        void UpdateTaskMaturityState(TaskState taskState);

        /// <summary>
        /// Checks whether a task for this plmId, optionally of the given synopsis, can currently be
        /// pulled.
        /// </summary>
        bool IsTaskAvailableToPull(string plmId, TaskSynopsis taskSynopsis = TaskSynopsis.None);

        /// <summary>
        /// Executes the API call to create Engineering Physical Product given the tuple of Title, Description and EIN.
        /// </summary>
        /// <param name="TitleDescEIN">Tuple of Title, Description and EIN</param>
        /// <returns>Returns Engineering Physical Item plmID.</returns>
        IEnumerable<string> CreatePhysicalProducts(IEnumerable<Tuple<string, string, string>> TitleDescEIN);

        /// <summary>
        /// Executes the API call to create Electronic physical components given the tuple of Title, Description and EIN.
        /// </summary>
        /// <param name="TitleDescEIN">Tuple of Title, Description and EIN</param>
        /// <returns>Retruns created electronic component plm IDs.</returns>
        IEnumerable<string> CreateNewPLMPCBComponents(IEnumerable<Tuple<string, string, string>> TitleDescEIN);

        /// <summary>
        /// Seaches the component within the selected tenant and collab space using the Document Title as search string.
        /// </summary>
        /// <param name="DocumentTitle">Document Title string.</param>
        /// <param name="CollabSpaceName">Selected Collab Space name.</param>
        /// <returns>Returns a list of plmIDs matching the search criteria.</returns>
        List<string> SearchPLMPCBComponent(string DocumentTitle, string CollabSpaceName);

        /// <summary>
        /// Executes the series of API calls to create 3D Package given the tuple of Title, Description and EIN.
        /// Then creates a reference to associated Engineering physical product.
        /// </summary>
        /// <param name="ElectronicCompPlmID"></param>
        /// <param name="TitleDescEIN3DPackage">Tuple of Title, Description and EIN</param>
        /// <param name="RefPartObjsID">Enumerated collection of plm Ids of references EIN.</param>
        /// <returns>Returns plmID of the created 3D Package.</returns>
        IEnumerable<string> AddPartsReferenceToElectronicComponent(string ElectronicCompPlmID, IEnumerable<Tuple<string, string, string>> TitleDescEIN3DPackage, IEnumerable<string> RefPartObjsID);

        /// <summary>
        /// Executes the API call to find the task on 3DSpace on successful check-in.
        /// </summary>
        /// <returns>Retruns true if the task is present in 3DSpace, otherwise false.</returns>
        bool UNDOCreatedTask();

    }
}
