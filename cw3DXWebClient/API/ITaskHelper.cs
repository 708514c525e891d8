using _cw3DXWebClient.Models;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Net.Http;

namespace _cw3DXWebClient.API
{
    /// <summary>
    /// Enum of task synopsis.
    /// </summary>
    public enum TaskSynopsis
    {
        /// <summary>
        /// None means no synopsis filter or value is applied.
        /// </summary>
        None,
        EDMD_Baseline,
        EDMD_Incremental,
        EDMD_Request,
        EDMD_BaselineForCompare,
        COMMIT = EDMD_Baseline,
        INCREMENT = EDMD_Incremental,
        UNKNOWN = None
    }
}

namespace _cw3DXWebClient.API.Interfaces
{
    /// <summary>
    /// Keys for UpdateTaskExistingInfo; the names are lower-case and match the task property names.
    /// </summary>
    public enum TaskProp
    {
        state,
        synopsis
    }

    /// <summary>
    /// Task operations on the server; IDs are PLM IDs of the task objects.
    /// </summary>
    interface ITaskHelper
    {
        void AddNewAssigneesToExistingTask(string taskID, string userName);
        void DeleteAssigneesFromExistingTask(string taskID, string userName);
        void AddNewCoOwnerToExistingTask(string taskID, string userName);
        void AddNewTaskDeliverables(string UploadedDocData, string taskId);
        //sends the task body param
        //retrievs the taskID
        string CreateNewTask(string TaskTitle, string TaskComment);
        string GetTaskDeliverablesDocumentID(string taskID, string collabFolder);
        /// <summary>
        /// taskState is passed as text, so it must match a state name the server recognizes.
        /// </summary>
        string GetAssignedTaskID(string userName, string PlmId, string taskState, TaskSynopsis taskSynopsis);
        void AddTaskContextDocObject(string plmId, string taskId);
        string GetTaskContextDocID(string taskId);
        /// <summary>
        /// Only the properties present in the dictionary are changed; the global comments are sent
        /// with the same call.
        /// </summary>
        void UpdateTaskExistingInfo(string taskId, Dictionary<TaskProp, string> taskPropNameValue, string globalComments);
        /// <summary>
        /// Executes the API calls to retrive the Component, Part, Power Symbol and Cad Information.
        /// </summary>
        /// <param name="searchStr">Search string as part of Ger3D query string</param>
        /// <returns>Returns an enumerated collection of key value pair of relation type(string) and plm ID(string) which matches the search string.</returns>
        IEnumerable<KeyValuePair<string, string>> Platform3DSearch(string searchStr);

        /// <summary>
        /// Executes the API call to retrieve the task maturity state.
        /// </summary>
        /// <param name="taskID">PLM Id of the task object.</param>
        /// <returns>Returns the object's assigned maturity state.</returns>
        string GetTaskState(string taskID);

        /// <summary>
        /// Executes the API call to SoftDelete the task.
        /// </summary>
        /// <param name="taskID">PLM Id of the task object.</param>
        void DeleteTask(string taskID);
    }
}
