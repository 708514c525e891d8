/*
 * Wraps a platform session, one shared REST client and separate task and document helpers behind
 * one object that finds, creates, updates, hands over and deletes tasks with their deliverable
 * files, and creates product and component objects. InitializePlatform must run first: it builds
 * the login helper, the REST client and both helpers, and most other methods log through the login
 * helper, so they fail while it is null. State carries across calls. _taskId holds the task found
 * or created by the last lookup or creation, and it is what the update, complete and undo methods
 * act on. _collaboratorId picks the user who receives the task.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using _cw3DXWebClient.API.Interfaces;
using _cw3DXWebClient.APIHelper;

namespace _cw3DXWebClient.API
{
    public class PlatformClient : IPlatformClient
    {
        private ILoginHelper _loginHelper;
        private IDocumentHelper _documentHelper;
        private ITaskHelper _taskHelper;
        private RESTClientAPI _RESTClientAPI;
        private bool _isPlatformInitialized = false;
        /// <summary>
        /// _taskId is the current task; empty means none is selected, and the update, complete and
        /// undo methods then do nothing. _globalTaskComments goes with task creation and with every
        /// state update.
        /// </summary>
        private string _taskId = string.Empty, _globalTaskComments;
        /// <summary>
        /// Built on the first read of MaturityStates.
        /// </summary>
        private Dictionary<TaskState, string> _MaturityStates = null;
        /// <summary>
        /// _MCADUserName is set once by InitializePlatform; while it is empty the lookup methods
        /// skip their server queries.
        /// </summary>
        private string _collaboratorId = string.Empty, _MCADUserName = string.Empty;


        #region IPlatformClient member

        /// <summary>
        /// Maps each TaskState to the state name that is sent to the server and compared with its
        /// replies, e.g. TaskState.InWork gives "Active". The map is created on first read and the
        /// same instance is returned afterwards, so a caller's changes to it persist.
        /// </summary>
        public Dictionary<TaskState, string> MaturityStates
        {
            get
            {
                if (_MaturityStates == null)
                {
                    _MaturityStates = new Dictionary<TaskState, string>() {
                    { TaskState.Draft, "Create" },
                    { TaskState.ToDo, "Assign" },
                    { TaskState.InWork, "Active" },
                    { TaskState.InApproval, "Review" },
                    { TaskState.Completed, "Complete" }
                };
                }
                return _MaturityStates;
            }
        }

        /// <summary>
        /// Once a login helper exists, this reflects the helper's flag; before InitializePlatform
        /// it returns the cached field, which starts as false.
        /// </summary>
        public bool IsPlatformInitialized
        {
            get
            {
                if (_loginHelper != null)
                    _isPlatformInitialized = _loginHelper.IsInitialized;

                return _isPlatformInitialized;
            }
        }

        /// <summary>
        /// Write-only. It sets the user who is assigned by the create and update methods, and
        /// SearchUserAssignedTask also overwrites it.
        /// </summary>
        public string CollaboratorID
        {
            set { _collaboratorId = value; }
        }

        /// <summary>
        /// Returns pairs whose key is the user ID and whose value is a label built from the found
        /// name and that ID: a result ("k1", "Name1") becomes ("k1", "Name1 - (k1)"). A null or
        /// empty name returns an empty list without searching.
        /// </summary>
        public IEnumerable<KeyValuePair<string, string>> SearchCollaboratorName(string collaboratorName)
        {
            _loginHelper.WriteLogData($"Start - SearchCollaboratorName() ECAD User: {collaboratorName}");
            var CollabNamesID = new List<KeyValuePair<string, string>>();
            if (!string.IsNullOrEmpty(collaboratorName))
            {
                var outResult = _taskHelper.Platform3DSearch(collaboratorName);
                foreach (var user in outResult)
                {
                    var userDisplayNameID = new KeyValuePair<string, string>(user.Key, $"{user.Value} - ({user.Key})");
                    CollabNamesID.Add(userDisplayNameID);
                }
            }

            _loginHelper.WriteLogData($"End - SearchCollaboratorName() ECAD User name and ID Count: {CollabNamesID.Count()}");
            return CollabNamesID;
        }

        public string GlobalTaskComments
        {
            get { return _globalTaskComments; }
            set { _globalTaskComments = value; }
        }

        /// <summary>
        /// Only the first call builds the helpers and stores the user name. Later calls keep the
        /// first session and ignore their arguments apart from logging them. The task and document
        /// helpers share the same login helper and RESTClientAPI instance.
        /// </summary>
        public void InitializePlatform(string SpaceUrl, string MCADUserName, string CASCookie, string PassportURL)
        {

            if (_loginHelper == null)
            {
                _loginHelper = new LoginHelper();
                _loginHelper.InitializeClient(CASCookie, PassportURL, SpaceUrl);
                _RESTClientAPI = new RESTClientAPI(_loginHelper);
                _MCADUserName = MCADUserName;

                if (_taskHelper == null)
                {
                    _taskHelper = new TaskHelper(_loginHelper, _RESTClientAPI);
                }
                if (_documentHelper == null)
                {
                    _documentHelper = new DocumentHelper(_loginHelper, _RESTClientAPI);

                }
            }
            _loginHelper.WriteLogData($"InitializePlatform() CASCookie: [hidden], PassportURL: {PassportURL}, SpaceUrl: {SpaceUrl}, MCADUserName: {MCADUserName}");
        }

        /// <summary>
        /// True when a task for this PLM ID is assigned to the user in the "Assign" state, or
        /// failing that in the "Review" state. The found ID stays local, so _taskId does not
        /// change; with no user name it returns false without a query.
        /// </summary>
        public bool IsTaskAvailableToPull(string plmId, TaskSynopsis taskSynopsis = TaskSynopsis.None)
        {
            _loginHelper.WriteLogData($"Start - IsTaskAvailableToPull() PLM ID: {plmId}");

            var templatePortfolioInstanceId = string.Empty;
            var FoundTaskID = string.Empty;

            if (!string.IsNullOrEmpty(_MCADUserName))
            {

                FoundTaskID = _taskHelper.GetAssignedTaskID(_MCADUserName, plmId, MaturityStates[TaskState.ToDo], taskSynopsis);

                if (string.IsNullOrEmpty(FoundTaskID))
                {
                    FoundTaskID = _taskHelper.GetAssignedTaskID(_MCADUserName, plmId, MaturityStates[TaskState.InApproval], taskSynopsis);

                }

            }
            _loginHelper.WriteLogData($"End - IsTaskAvailableToPull() Task ID: {FoundTaskID}");
            return string.IsNullOrEmpty(FoundTaskID) ? false : true;
        }


        /// <summary>
        /// Finds the user's task for the PLM ID in the given state, stores its ID in _taskId,
        /// downloads the task's deliverable into downloadPath and returns the file's full path. The
        /// result is an empty string when there is no user name, task, deliverable ID or
        /// downloadPath. A failed lookup still overwrites _taskId with its empty result.
        /// </summary>
        public string DownloadAssignedTaskDeliverableFile(TaskState taskState, string plmId, string downloadPath, TaskSynopsis taskSynopsis = TaskSynopsis.None)
        {
            _loginHelper.WriteLogData($"Start - DownloadAssignedTaskDeliverableFile() _MCADUserName: {_MCADUserName}, plmId: {plmId}, taskState: {taskState}, downloadPath: {downloadPath}, taskSynopsis: {taskSynopsis}");

            var IdxFileFullPath = string.Empty;

            if (!string.IsNullOrEmpty(_MCADUserName))
            {

                _taskId = _taskHelper.GetAssignedTaskID(_MCADUserName, plmId, MaturityStates[taskState], taskSynopsis);

                if (!string.IsNullOrEmpty(_taskId))
                {
                    var IdxDocumentPlmId = _taskHelper.GetTaskDeliverablesDocumentID(_taskId, downloadPath);
                    if (!string.IsNullOrEmpty(IdxDocumentPlmId) && !string.IsNullOrEmpty(downloadPath))
                    {
                        var IdxFileName = _documentHelper.DownloadTaskDeliverable(IdxDocumentPlmId, downloadPath);
                        if (taskState == TaskState.ToDo)
                        {
                            UpdateExistingTask(_taskId, TaskState.InWork);
                        }
                        IdxFileFullPath = System.IO.Path.Combine(downloadPath, IdxFileName);
                    }

                }

            }
            _loginHelper.WriteLogData($"End - DownloadAssignedTaskDeliverableFile() IdxFileFullPath: {IdxFileFullPath}");
            return IdxFileFullPath;
        }

        /// <summary>
        /// Selects the current task without downloading anything. It sets _taskId from the lookup
        /// in the given state and stores collaboratorName as _collaboratorId exactly as given, so
        /// later update calls assign to that value. Nothing changes when there is no user name.
        /// </summary>
        public void SearchUserAssignedTask(TaskState taskState, string plmId, string collaboratorName, TaskSynopsis taskSynopsis = TaskSynopsis.None)
        {

            _loginHelper.WriteLogData($"Start - SearchUserAssignedTask() _MCADUserName: {_MCADUserName}, plmId: {plmId}, taskState: {taskState}, collaboratorName : {collaboratorName}, taskSynopsis: {taskSynopsis}");

            if (!string.IsNullOrEmpty(_MCADUserName))
            {
                _collaboratorId = collaboratorName;
                _taskId = _taskHelper.GetAssignedTaskID(_MCADUserName, plmId, MaturityStates[taskState], taskSynopsis);
                if (!string.IsNullOrEmpty(_taskId))
                    _loginHelper.WriteLogData($"Previous Task ID found TaskID : {_taskId}");
                else
                    _loginHelper.WriteLogData($"Failed to find Previous Task ID");
            }
            _loginHelper.WriteLogData($"End - SearchUserAssignedTask() TaskID : {_taskId}");
        }

        public void CreateTaskAndUploadDeliverableFile(string IdxFileFullPath, string PlmId, DocumentAttribute documentAttribute, TaskSynopsis taskSynopsis = TaskSynopsis.EDMD_Baseline)
        {

            _loginHelper.WriteLogData($"Start - CreateTaskAndUploadDeliverableFile() IdxFileFullPath: {IdxFileFullPath}, PlmId : {PlmId}");
            // Built from local time in the pattern year_month_day_hour_minute_second, so names
            // differ only between different seconds.
            var taskName = "ECAD Task " + DateTime.Now.ToString("yyyy_MM_dd_HH_mm_ss");
            _taskId = _taskHelper.CreateNewTask(taskName, GlobalTaskComments);
            if (!string.IsNullOrEmpty(_taskId))
            {
                if (!string.IsNullOrEmpty(IdxFileFullPath) && System.IO.File.Exists(IdxFileFullPath))
                {
                    var documentPlmId = _documentHelper.CreateNewDocumentWithRelatedFiles(IdxFileFullPath, documentAttribute);
                    if (!string.IsNullOrEmpty(documentPlmId))
                    {
                        _taskHelper.AddNewTaskDeliverables(documentPlmId, _taskId);
                        _taskHelper.AddTaskContextDocObject(PlmId, _taskId);
                    }
                }
                if (!string.IsNullOrEmpty(_collaboratorId))
                {

                    _taskHelper.AddNewAssigneesToExistingTask(_taskId, _collaboratorId);
                    _taskHelper.AddNewCoOwnerToExistingTask(_taskId, _collaboratorId);
                    UpdateExistingTask(_taskId, TaskState.ToDo, taskSynopsis);
                }
            }
            _loginHelper.WriteLogData($"End - CreateTaskAndUploadDeliverableFile()");
        }

        public void UpdateTaskAndUploadDeliverableFile(string IdxFileFullPath, TaskState taskState, TaskSynopsis taskSynopsis = TaskSynopsis.None)
        {
            _loginHelper.WriteLogData($"Start - UpdateTaskAndUploadDeliverableFile() IdxFileFullPath: {IdxFileFullPath}, _taskId: {_taskId} taskState : {taskState}");

            if (!string.IsNullOrEmpty(_taskId))
            {
                if (!string.IsNullOrEmpty(IdxFileFullPath) && System.IO.File.Exists(IdxFileFullPath))
                {

                    DocumentAttribute attr = taskState == TaskState.ToDo ? DocumentAttribute.Assigned : DocumentAttribute.Completed;
                    var documentPlmId = _documentHelper.CreateNewDocumentWithRelatedFiles(IdxFileFullPath, attr);
                    if (!string.IsNullOrEmpty(documentPlmId))
                    {
                        _taskHelper.AddNewTaskDeliverables(documentPlmId, _taskId);
                    }
                }
                if (!string.IsNullOrEmpty(_collaboratorId))
                {

                    // Hands the task over: the current user is removed as assignee before the
                    // collaborator is added, and then the state and synopsis are set.
                    _taskHelper.DeleteAssigneesFromExistingTask(_taskId, _MCADUserName);
                    _taskHelper.AddNewAssigneesToExistingTask(_taskId, _collaboratorId);
                    UpdateExistingTask(_taskId, taskState, taskSynopsis);
                }
            }
            _loginHelper.WriteLogData($"End - UpdateTaskAndUploadDeliverableFile()");
        }

        /// <summary>
        /// Does nothing unless a task was selected or created earlier.
        /// </summary>
        public void MarkTaskAsComplete()
        {
            _loginHelper.WriteLogData($"Start - MarkTaskAsComplete() _taskId: {_taskId} ");

            if (!string.IsNullOrEmpty(_taskId))
            {
                UpdateExistingTask(_taskId, TaskState.Completed);
            }
            _loginHelper.WriteLogData($"End - MarkTaskAsComplete()");
        }


        /// <summary>
        /// Sets any state on the current task without a synopsis; does nothing if no task is
        /// selected.
        /// </summary>
        public void UpdateTaskMaturityState(TaskState taskState)
        {
            _loginHelper.WriteLogData($"Start - UpdateTaskMaturityState() _taskId: {_taskId} ");
            if (!string.IsNullOrEmpty(_taskId))
            {
                UpdateExistingTask(_taskId, taskState);

            }
            _loginHelper.WriteLogData($"End - UpdateTaskMaturityState()");
        }

        /// <summary>
        /// An empty input skips the server call and returns an empty list. Each Count() enumerates
        /// the sequence again.
        /// </summary>
        public IEnumerable<string> CreatePhysicalProducts(IEnumerable<Tuple<string, string, string>> TitleDescEIN)
        {

            IEnumerable<string> PhysicalProductObjectsPLMId = new List<string>();
            _loginHelper.WriteLogData($"Start - CreatePhysicalProducts() Total Count: {TitleDescEIN.Count()}");

            if (TitleDescEIN.Count() > 0)
            {
                PhysicalProductObjectsPLMId = _documentHelper.CreateEngPhysicalProducts(TitleDescEIN);
            }
            _loginHelper.WriteLogData($"End - CreatePhysicalProducts()");
            return PhysicalProductObjectsPLMId;
        }

        public IEnumerable<string> CreateNewPLMPCBComponents(IEnumerable<Tuple<string, string, string>> TitleDescEINPlmPCBComponent)
        {

            IEnumerable<string> PlmPCBObjectsPLMId = new List<string>();
            _loginHelper.WriteLogData($"Start - CreateNewPLMPCBComponents() Total Count: {TitleDescEINPlmPCBComponent.Count()}");

            if (TitleDescEINPlmPCBComponent.Count() > 0)
            {
                PlmPCBObjectsPLMId = _documentHelper.CreateElectronicPhysicalComponents(TitleDescEINPlmPCBComponent);
            }
            _loginHelper.WriteLogData($"End - CreateNewPLMPCBComponents()");
            return PlmPCBObjectsPLMId;
        }

        /// <summary>
        /// Creates 3D package objects from the tuples and attaches them to the electronic
        /// component. Then, if reference part IDs were given and that attach returned IDs, it
        /// attaches the reference parts to each package. The returned list comes from the last
        /// attach call made, or is empty when no package was created.
        /// </summary>
        public IEnumerable<string> AddPartsReferenceToElectronicComponent(string ElectronicCompPlmID, IEnumerable<Tuple<string, string, string>> TitleDescEIN3DPackage, IEnumerable<string> RefPartObjsID)
        {
            IEnumerable<string> ElectronicObjectsPLMId = new List<string>();
            IEnumerable<string> Electronic3DPackageObjectsPLMId = new List<string>();
            _loginHelper.WriteLogData($"Start - AddPartsReferenceToElectronicComponent() Total Count: {RefPartObjsID.Count()} to {ElectronicCompPlmID}");
            if (TitleDescEIN3DPackage.Count() > 0)
            {
                Electronic3DPackageObjectsPLMId = _documentHelper.CreateElectronic3DPackage(TitleDescEIN3DPackage);
            }
            if (Electronic3DPackageObjectsPLMId.Count() > 0)
            {
                ElectronicObjectsPLMId = _documentHelper.AttachEngItemsToElectronicPhysicalComponent(ElectronicCompPlmID, Electronic3DPackageObjectsPLMId);
            }

            if (RefPartObjsID.Count() > 0 && ElectronicObjectsPLMId.Count() > 0)
            {
                foreach (var pkgObject in Electronic3DPackageObjectsPLMId)
                {
                    ElectronicObjectsPLMId = _documentHelper.AttachEngItemsToElectronicPhysicalComponent(pkgObject, RefPartObjsID);
                }
            }
            _loginHelper.WriteLogData($"End - AddPartsReferenceToElectronicComponent()");
            return ElectronicObjectsPLMId;
        }

        /// <summary>
        /// A null, empty or whitespace title returns an empty list without searching.
        /// </summary>
        public List<string> SearchPLMPCBComponent(string DocumentTitle, string CollabSpaceName)
        {
            List<string> ElectronicCompoPLMIDs = new List<string>();
            _loginHelper.WriteLogData($"Start - SearchPLMPCBComponent() Total Count: {DocumentTitle}");

            if (!string.IsNullOrWhiteSpace(DocumentTitle) && !string.IsNullOrEmpty(DocumentTitle))
            {
                ElectronicCompoPLMIDs = _documentHelper.SearchElectronicComponents(DocumentTitle, CollabSpaceName);
            }
            _loginHelper.WriteLogData($"End - SearchPLMPCBComponent()");
            return ElectronicCompoPLMIDs;
        }

        /// <summary>
        /// Deletes the current task only while its server state equals "Create" or "Assign",
        /// ignoring case under the current culture. Returns false if the task is in any other
        /// state, and true after a delete, when no task is selected, or when the state comes back
        /// empty. _taskId keeps its value after a delete.
        /// </summary>
        public bool UNDOCreatedTask()
        {
            if (!string.IsNullOrEmpty(_taskId))
            {
                var taskState = _taskHelper.GetTaskState(_taskId);
                if (!string.IsNullOrEmpty(taskState))
                {
                    if (string.Equals(taskState, MaturityStates[TaskState.Draft], StringComparison.CurrentCultureIgnoreCase) || string.Equals(taskState, MaturityStates[TaskState.ToDo], StringComparison.CurrentCultureIgnoreCase))
                    {
                        _taskHelper.DeleteTask(_taskId);
                    }
                    else
                    {
                        return false;
                    }
                }
            }
            return true;
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// Sends one update holding the state name for taskState, plus the synopsis name when it is
        /// not None, together with GlobalTaskComments. For example, TaskState.Completed with
        /// EDMD_Baseline sends state "Complete" and synopsis "EDMD_Baseline".
        /// </summary>
        private void UpdateExistingTask(string taskID, TaskState taskState, TaskSynopsis taskSynopsis = TaskSynopsis.None)
        {
            _loginHelper.WriteLogData($"Start - UpdateExistingTask() _taskId: {_taskId}, taskState: {taskState}, taskSynopsis: {taskSynopsis}");
            Dictionary<TaskProp, string> taskTupleValue = new Dictionary<TaskProp, string>();
            taskTupleValue.Add(TaskProp.state, MaturityStates[taskState]);
            if (taskSynopsis != TaskSynopsis.None)
                taskTupleValue.Add(TaskProp.synopsis, taskSynopsis.ToString());

            _taskHelper.UpdateTaskExistingInfo(taskID, taskTupleValue, GlobalTaskComments);
            _loginHelper.WriteLogData($"End UpdateExistingTask()");
        }
        #endregion
    }

}
