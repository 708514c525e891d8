/*
 * Creates, reads, changes and deletes tasks, and searches people, through a REST client, for the
 * space URL and tenant that the login helper holds. Task addresses are built by TaskUri, which
 * always puts the tenant last in the query. Request bodies are JSON from JsonContent, wrapped in a
 * DocumentModel data list, and answers are read back into the same wrapper. Reads of one task's
 * state, deliverables or context objects all go through the single GET in GetTask. When an HTTP
 * call or its parsing throws, the method passes a status code parsed from the exception message to
 * the client's handler, then returns an empty string, null or nothing.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Http;
using _cw3DXWebClient.API;
using _cw3DXWebClient.API.Interfaces;
using _cw3DXWebClient.Models;
using _cw3DXWebClient.Models.DocumentObjectModels;
using Newtonsoft.Json;

namespace _cw3DXWebClient.APIHelper
{
    /// <summary>
    /// Wraps the task and people REST endpoints of a single tenant. As in DocumentHelper, errors
    /// are not thrown to callers: each method reports through HandleHttpResponseExceptions and
    /// returns an empty or default result.
    /// </summary>
    public class TaskHelper : ITaskHelper
    {
        /// <summary>
        /// Supplies the space URL and tenant id for every address, and the log writer.
        /// </summary>
        private ILoginHelper _loginHelper;
        /// <summary>
        /// Sends the GET, POST, PUT and DELETE requests and handles their failures.
        /// </summary>
        private RESTClientAPI _RESTClientAPI;

        public TaskHelper(ILoginHelper loginHelper, RESTClientAPI RESTClientApi)
        {
            _loginHelper = loginHelper;
            _RESTClientAPI = RESTClientApi;
        }

        #region Private APIs
        /// <summary>
        /// Address of a task resource, e.g. TaskUri("/T1/assignees", "").
        /// </summary>
        private Uri TaskUri(string path, string query)
        {
            // The query is pasted in just before "tenant=", so a non-empty query must end with
            // "&". With an empty query, TaskUri("/T1", "") gives ".../modeler/tasks/T1?tenant=X";
            // with "state=a&" it gives "...tasks?state=a&tenant=X". The path is used as given, so
            // callers escape task ids themselves.
            return new Uri($"{_loginHelper.SpaceURL.OriginalString}/resources/v1/modeler/tasks{path}?{query}tenant={_loginHelper.TenantId}");
        }

        private static StringContent JsonContent(object body)
        {
            var content = new StringContent(JsonConvert.SerializeObject(body));
            // StringContent defaults to a text/plain type, so it is replaced here so the server
            // reads the body as JSON.
            content.Headers.ContentType = new System.Net.Http.Headers.MediaTypeHeaderValue("application/json");
            return content;
        }

        /// <summary>
        /// Posts the ids to a list of the task (assignees, co-owners, deliverables, context objects).
        /// </summary>
        private void AddToTaskList(string taskID, string listName, IEnumerable<string> ids, string errorMsg)
        {
            // Each id becomes an object with only its id set, so ids "A" and "B" are sent as a
            // data list of two such objects.
            var body = new DocumentModel<List<ObjectRefModel>>(ids.Select(i => new ObjectRefModel() { id = i }).ToList());
            try
            {
                using (var content = JsonContent(body))
                {
                    // The answer of the POST is not read. Disposing the content after the call is
                    // safe because the request has already been sent.
                    _RESTClientAPI.HTTPPostData(TaskUri($"/{Uri.EscapeDataString(taskID)}/{listName}", ""), content);
                }
            }
            catch (Exception jsonEx)
            {
                // When the message is not a number, TryParse leaves iretval at 0, and that 0 is
                // what the handler receives.
                int.TryParse(jsonEx.Message, out int iretval);
                _RESTClientAPI.HandleHttpResponseExceptions(errorMsg, iretval);
            }
        }

        /// <summary>
        /// Reads one task, or returns null when it can't be read.
        /// </summary>
        private TaskModel GetTask(string taskID)
        {
            try
            {
                var responseData = _RESTClientAPI.HTTPGetData(TaskUri($"/{Uri.EscapeDataString(taskID)}", ""));
                var response = JsonConvert.DeserializeObject<DocumentModel<List<TaskModel>>>(responseData);
                // Only the first task in the data list is used. An empty list, or a missing data
                // field, gives null, just as a failed call does.
                return response?.data?.FirstOrDefault();
            }
            catch (Exception jsonEx)
            {
                int.TryParse(jsonEx.Message, out int iretval);
                _RESTClientAPI.HandleHttpResponseExceptions("Failed to read the task", iretval);
            }
            return null;
        }
        #endregion

        public string CreateNewTask(string TaskTitle, string TaskComment)
        {
            _loginHelper.WriteLogData($"Start CreateNewTask() - TaskTitle: {TaskTitle}");
            // Stays empty when the POST fails or the answer has no task with an id.
            string taskId = string.Empty;
            // Only the title and the description are sent; the server sets the new task's id.
            var body = new DocumentModel<List<TaskModel>>(new List<TaskModel>() { new TaskModel() { title = TaskTitle, description = TaskComment } });
            try
            {
                using (var content = JsonContent(body))
                {
                    var responseData = _RESTClientAPI.HTTPPostData(TaskUri("", ""), content);
                    var response = JsonConvert.DeserializeObject<DocumentModel<List<TaskModel>>>(responseData);
                    // The id comes from the first task in the server's answer.
                    taskId = response?.data?.FirstOrDefault()?.id ?? string.Empty;
                }
            }
            catch (Exception jsonEx)
            {
                int.TryParse(jsonEx.Message, out int iretval);
                _RESTClientAPI.HandleHttpResponseExceptions("Failed to create the task", iretval);
            }
            _loginHelper.WriteLogData($"End CreateNewTask() - taskId: {taskId}");
            return taskId;
        }

        public void AddNewAssigneesToExistingTask(string taskID, string userName)
        {
            AddToTaskList(taskID, "assignees", new[] { userName }, "Failed to add the task assignee");
        }

        public void DeleteAssigneesFromExistingTask(string taskID, string userName)
        {
            try
            {
                // The user name is escaped, so it can hold characters that are not allowed in a
                // path segment.
                _RESTClientAPI.HTTPDeleteData(TaskUri($"/{Uri.EscapeDataString(taskID)}/assignees/{Uri.EscapeDataString(userName)}", ""));
            }
            catch (Exception jsonEx)
            {
                int.TryParse(jsonEx.Message, out int iretval);
                _RESTClientAPI.HandleHttpResponseExceptions("Failed to remove the task assignee", iretval);
            }
        }

        public void AddNewCoOwnerToExistingTask(string taskID, string userName)
        {
            AddToTaskList(taskID, "coowners", new[] { userName }, "Failed to add the task co-owner");
        }

        /// <summary>
        /// UploadedDocData is the server's answer to the document creation; each document in it
        /// becomes a deliverable of the task.
        /// </summary>
        public void AddNewTaskDeliverables(string UploadedDocData, string taskId)
        {
            _loginHelper.WriteLogData($"Start AddNewTaskDeliverables() - taskId: {taskId}");
            var docIds = new List<string>();
            try
            {
                // Only a parse failure is caught here. A failed POST is reported inside
                // AddToTaskList.
                var docs = JsonConvert.DeserializeObject<DocumentModel<List<DocObjectDataModel>>>(UploadedDocData);
                if (docs?.data != null)
                    docIds = docs.data.Where(d => !string.IsNullOrEmpty(d.id)).Select(d => d.id).ToList();
            }
            catch (JsonException)
            {
                _loginHelper.WriteLogData("AddNewTaskDeliverables() - no document in the upload answer");
            }
            // With no ids, no request is sent at all.
            if (docIds.Count > 0)
                AddToTaskList(taskId, "deliverables", docIds, "Failed to add the task deliverables");
            _loginHelper.WriteLogData($"End AddNewTaskDeliverables() - {docIds.Count} deliverables");
        }

        /// <summary>
        /// Returns the latest deliverable of the task, or an empty string.
        /// </summary>
        public string GetTaskDeliverablesDocumentID(string taskID, string collabFolder)
        {
            _loginHelper.WriteLogData($"Start GetTaskDeliverablesDocumentID() - taskID: {taskID}, collabFolder: {collabFolder}");
            // collabFolder is only logged. The last id in the task's deliverables list is
            // returned, and an unreadable task gives an empty string.
            var docId = GetTask(taskID)?.deliverables?.LastOrDefault() ?? string.Empty;
            _loginHelper.WriteLogData($"End GetTaskDeliverablesDocumentID() - docId: {docId}");
            return docId;
        }

        /// <summary>
        /// Returns the newest task assigned to userName in the given state whose context object is
        /// PlmId, of the given synopsis unless it is None; an empty string when there is none.
        /// </summary>
        public string GetAssignedTaskID(string userName, string PlmId, string taskState, TaskSynopsis taskSynopsis)
        {
            _loginHelper.WriteLogData($"Start GetAssignedTaskID() - userName: {userName}, PlmId: {PlmId}, taskState: {taskState}, taskSynopsis: {taskSynopsis}");
            string taskId = string.Empty;
            // Null arguments become empty values. Each pair ends with "&" so that TaskUri can
            // append the tenant directly.
            string query = $"assignee={Uri.EscapeDataString(userName ?? "")}&state={Uri.EscapeDataString(taskState ?? "")}&context={Uri.EscapeDataString(PlmId ?? "")}&";
            if (taskSynopsis != TaskSynopsis.None)
                query += $"synopsis={Uri.EscapeDataString(taskSynopsis.ToString())}&";
            try
            {
                var responseData = _RESTClientAPI.HTTPGetData(TaskUri("", query));
                var response = JsonConvert.DeserializeObject<DocumentModel<List<TaskModel>>>(responseData);
                // The last task in the answer is taken.
                taskId = response?.data?.LastOrDefault()?.id ?? string.Empty;
            }
            catch (Exception jsonEx)
            {
                int.TryParse(jsonEx.Message, out int iretval);
                _RESTClientAPI.HandleHttpResponseExceptions("Failed to search the assigned task", iretval);
            }
            _loginHelper.WriteLogData($"End GetAssignedTaskID() - taskId: {taskId}");
            return taskId;
        }

        public void AddTaskContextDocObject(string plmId, string taskId)
        {
            AddToTaskList(taskId, "contextobjects", new[] { plmId }, "Failed to add the task context object");
        }

        public string GetTaskContextDocID(string taskId)
        {
            // The first context object id is returned, or an empty string when the task can't be
            // read or has none.
            return GetTask(taskId)?.contextobjects?.FirstOrDefault() ?? string.Empty;
        }

        public void UpdateTaskExistingInfo(string taskId, Dictionary<TaskProp, string> taskPropNameValue, string globalComments)
        {
            _loginHelper.WriteLogData($"Start UpdateTaskExistingInfo() - taskId: {taskId}");
            // Comments are always set, even when null. Of the dictionary, only the state and
            // synopsis keys are read, and other keys are ignored.
            var task = new TaskModel() { comments = globalComments };
            if (taskPropNameValue.TryGetValue(TaskProp.state, out string state))
                task.state = state;
            if (taskPropNameValue.TryGetValue(TaskProp.synopsis, out string synopsis))
                task.synopsis = synopsis;
            try
            {
                using (var content = JsonContent(new DocumentModel<List<TaskModel>>(new List<TaskModel>() { task })))
                {
                    // The PUT sends a list holding this one partial task to the task's address.
                    _RESTClientAPI.HTTPPutData(TaskUri($"/{Uri.EscapeDataString(taskId)}", ""), content);
                }
            }
            catch (Exception jsonEx)
            {
                int.TryParse(jsonEx.Message, out int iretval);
                _RESTClientAPI.HandleHttpResponseExceptions("Failed to update the task", iretval);
            }
            _loginHelper.WriteLogData($"End UpdateTaskExistingInfo()");
        }

        /// <summary>
        /// Searches the people of the tenant; each pair is the person's id and display name.
        /// </summary>
        public IEnumerable<KeyValuePair<string, string>> Platform3DSearch(string searchStr)
        {
            _loginHelper.WriteLogData($"Start Platform3DSearch() - searchStr: {searchStr}");
            var found = new List<KeyValuePair<string, string>>();
            // This address is built by hand because people search is not under the tasks path.
            // Like TaskUri, it still ends with the tenant.
            var uri = new Uri($"{_loginHelper.SpaceURL.OriginalString}/resources/v1/modeler/people/search?searchStr={Uri.EscapeDataString(searchStr)}&tenant={_loginHelper.TenantId}");
            try
            {
                var responseData = _RESTClientAPI.HTTPGetData(uri);
                var response = JsonConvert.DeserializeObject<DocumentModel<List<ObjectRefModel>>>(responseData);
                if (response?.data != null)
                    found.AddRange(response.data.Select(p => new KeyValuePair<string, string>(p.id, p.name)));
            }
            catch (Exception jsonEx)
            {
                int.TryParse(jsonEx.Message, out int iretval);
                _RESTClientAPI.HandleHttpResponseExceptions("Failed to search the User", iretval);
            }
            _loginHelper.WriteLogData($"End Platform3DSearch() - found: {found.Count}");
            return found;
        }

        public string GetTaskState(string taskID)
        {
            // An empty string means the task could not be read, or it has no state.
            return GetTask(taskID)?.state ?? string.Empty;
        }

        public void DeleteTask(string taskID)
        {
            try
            {
                // The task id is escaped, and the DELETE's answer is not read.
                _RESTClientAPI.HTTPDeleteData(TaskUri($"/{Uri.EscapeDataString(taskID)}", ""));
            }
            catch (Exception jsonEx)
            {
                int.TryParse(jsonEx.Message, out int iretval);
                _RESTClientAPI.HandleHttpResponseExceptions("Failed to delete the task", iretval);
            }
        }
    }
}
