/*
 * Runs the platform client end to end against a local platform server, started on a free loopback
 * port for each test instance and disposed afterwards, along with a temporary folder for uploads
 * and downloads. Tests sign in two users, the one who pushes a task with a deliverable and the one
 * it is assigned to, and follow the task through push, pull, response and completion. Other tests
 * go below the client to the login, REST and document helpers to check how network failures and
 * failed downloads surface. PushAndPull is the shared setup: its upload must come before the
 * assignee's pull, and the response test builds on the task state it leaves.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Http;
using _cw3DXWebClient.API;
using _cw3DXWebClient.API.Interfaces;
using _cw3DXWebClient.APIHelper;
using Xunit;

namespace cw3DXWebClient.Tests
{
    /// <summary>
    /// The client against the platform stand-in on a free loopback port, with two users: the
    /// mechanical designer who pushes and the electronic designer the task is assigned to.
    /// </summary>
    public class PlatformClientTests : IDisposable
    {
        private readonly PlatformServer.PlatformServer _server;
        /// <summary>
        /// A new folder for each test instance, named with a GUID so it cannot clash with another
        /// run's folder; Dispose deletes it with everything written under it.
        /// </summary>
        private readonly string _folder = Path.Combine(Path.GetTempPath(), "cw3dx-" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// The push, the availability checks and the pulls all pass this same assembly name, which
        /// is how each step finds the task the others made.
        /// </summary>
        private const string Assembly = "ASM-0001";

        public PlatformClientTests()
        {
            // User name to sign-in ticket pairs the server accepts; SignIn must pass a matching
            // pair, and a wrong ticket leaves the client uninitialized.
            var users = new Dictionary<string, string> { ["mcad"] = "ticket-m", ["ecad"] = "ticket-e" };
            // FreePort picks an unused port, so each test's server binds its own address.
            _server = new PlatformServer.PlatformServer(PlatformServer.PlatformServer.FreePort(), users);
            _server.Start();
            Directory.CreateDirectory(_folder);
        }

        public void Dispose()
        {
            // The server is stopped first; the recursive delete then removes pulled files in
            // subfolders as well as the top-level files.
            _server.Dispose();
            Directory.Delete(_folder, true);
        }

        /// <summary>
        /// Returns the client whether or not sign-in worked; callers read IsPlatformInitialized to
        /// tell, as the two sign-in tests do.
        /// </summary>
        private IPlatformClient SignIn(string user, string ticket)
        {
            IPlatformClient client = new PlatformClient();
            client.InitializePlatform(_server.SpaceUrl, user, ticket, _server.PassportUrl);
            return client;
        }

        /// <summary>
        /// Gives uploads a real file on disk and returns its full path; an existing file of the
        /// same name is overwritten.
        /// </summary>
        private string WriteIdx(string name, string text)
        {
            string path = Path.Combine(_folder, name);
            File.WriteAllText(path, text);
            return path;
        }

        /// <summary>A zipped baseline (.idz): bytes that are no text.</summary>
        private static readonly byte[] Idz = { 0x50, 0x4B, 0x03, 0x04, 0x14, 0x00, 0xFF, 0x80, 0x00, 0xC3, 0x28, 0x0D, 0x0A, 0x9F };

        /// <summary>
        /// The designer pushes a zipped baseline to the electronic designer, who pulls it.
        /// </summary>
        private IPlatformClient PushAndPull(out string pulled)
        {
            var mcad = SignIn("mcad", "ticket-m");
            // Looks the assignee up by a partial name and takes the only match; Single throws on
            // no match or on several, failing the test before any task is made.
            mcad.CollaboratorID = mcad.SearchCollaboratorName("ECA").Single().Key;
            string idz = Path.Combine(_folder, "board.idz");
            File.WriteAllBytes(idz, Idz);
            // Creates the task for the assembly and uploads the binary file as its main
            // deliverable in one call, assigned to the collaborator set just above.
            mcad.CreateTaskAndUploadDeliverableFile(idz, Assembly, DocumentAttribute.MAIN, TaskSynopsis.COMMIT);

            var ecad = SignIn("ecad", "ticket-e");
            Assert.True(ecad.IsTaskAvailableToPull(Assembly));
            string target = Directory.CreateDirectory(Path.Combine(_folder, "ecad")).FullName;
            // Downloads into a separate subfolder, so the pulled file cannot be mistaken for the
            // uploaded one; the returned path reaches the caller through the out parameter.
            pulled = ecad.DownloadAssignedTaskDeliverableFile(TaskState.Create, Assembly, target, TaskSynopsis.UNKNOWN);
            return ecad;
        }

        [Fact]
        public void SignInGetsSecurityContextAndToken()
        {
            Assert.True(SignIn("mcad", "ticket-m").IsPlatformInitialized);
        }

        [Fact]
        public void SignInWithWrongTicketFails()
        {
            // A wrong ticket shows up only as an uninitialized client, since SignIn returns
            // normally here instead of throwing.
            Assert.False(SignIn("mcad", "not-the-ticket").IsPlatformInitialized);
        }

        /// <summary>
        /// A call that gets no answer, as nothing listens at its address, fails with the network error itself.
        /// </summary>
        [Fact]
        public void CallsThatGetNoAnswerFailWithTheNetworkError()
        {
            // The REST layer is built by hand on a working login, so the only thing that fails is
            // the target address.
            var login = new LoginHelper();
            login.InitializeClient("ticket-m", _server.PassportUrl, _server.SpaceUrl);
            var rest = new RESTClientAPI(login);
            // A second FreePort call gives a port that nothing has bound, so every request to it
            // gets no answer.
            var nowhere = new Uri($"http://127.0.0.1:{PlatformServer.PlatformServer.FreePort()}/space/resources/v1/modeler/tasks");
            // One call for each verb plus a file download; the async download is waited on
            // synchronously so its exception is thrown here.
            var calls = new Action[] { () => rest.HTTPGetData(nowhere), () => rest.HTTPPostData(nowhere, new StringContent("{}")),
                () => rest.HTTPPutData(nowhere), () => rest.HTTPDeleteData(nowhere),
                () => rest.DownloadFileTaskAsync(nowhere, Path.Combine(_folder, "task.idx")).GetAwaiter().GetResult() };
            // GetBaseException unwraps any wrapper, such as the aggregate exception from the
            // awaited task, down to the innermost exception, which must be the
            // HttpRequestException.
            foreach (Action call in calls)
                Assert.IsType<HttpRequestException>(Assert.ThrowsAny<Exception>(call).GetBaseException());
        }

        /// <summary>
        /// A download that cannot be written, as its folder is gone, gives no file name.
        /// </summary>
        [Fact]
        public void FailedDownloadGivesNoFileName()
        {
            var login = new LoginHelper();
            login.InitializeClient("ticket-m", _server.PassportUrl, _server.SpaceUrl);
            // The document helper is used directly: it creates a document from a small text file,
            // and the id is read from its JSON reply.
            var docs = new DocumentHelper(login, new RESTClientAPI(login));
            string created = docs.CreateNewDocumentWithRelatedFiles(WriteIdx("board.idx", "<EDMDDataSet/>"), DocumentAttribute.MAIN);
            // The reply's data array holds the new document; the id of its first entry is what the
            // download needs.
            string id = (string)Newtonsoft.Json.Linq.JObject.Parse(created)["data"][0]["id"];
            // Into an existing folder, the download returns the stored file name.
            Assert.Equal("board.idx", docs.DownloadTaskDeliverable(id, Directory.CreateDirectory(Path.Combine(_folder, "pulled")).FullName));
            // The gone folder is never created, so writing fails and the helper returns an empty
            // string instead of throwing.
            Assert.Equal("", docs.DownloadTaskDeliverable(id, Path.Combine(_folder, "gone")));
        }

        [Fact]
        public void TaskWithUploadedIdzIsDownloadedByAssigneeByteForByte()
        {
            // Only the pulled path is needed; the returned client is discarded.
            PushAndPull(out string pulled);

            Assert.Equal("board.idz", Path.GetFileName(pulled));
            // Comparing the raw bytes, not text, shows that the binary content came through upload
            // and download unchanged.
            Assert.Equal(Idz, File.ReadAllBytes(pulled));
        }

        [Fact]
        public void ResponseGoesBackToOwnerWhoCompletesTask()
        {
            var ecad = PushAndPull(out _);
            // The pull moved the task to work; the response finds it there and hands it back.
            ecad.SearchUserAssignedTask(TaskState.InWork, Assembly, "mcad", TaskSynopsis.None);
            // Uploads the response file and moves the task to the supervisor state; after that the
            // assignee no longer sees it as pullable.
            ecad.UpdateTaskAndUploadDeliverableFile(WriteIdx("board_response.idx", "<EDMDDataSet>response</EDMDDataSet>"), TaskState.IsAssignedToSupervisor, TaskSynopsis.UNKNOWN);
            Assert.False(ecad.IsTaskAvailableToPull(Assembly));

            var mcad = SignIn("mcad", "ticket-m");
            Assert.True(mcad.IsTaskAvailableToPull(Assembly));
            string target = Directory.CreateDirectory(Path.Combine(_folder, "mcad")).FullName;
            // Pulls with the same supervisor state the response set, then reads back the response
            // text.
            string pulled = mcad.DownloadAssignedTaskDeliverableFile(TaskState.IsAssignedToSupervisor, Assembly, target, TaskSynopsis.UNKNOWN);
            Assert.Equal("<EDMDDataSet>response</EDMDDataSet>", File.ReadAllText(pulled));

            // Completing the task takes it off the owner's pull list.
            mcad.MarkTaskAsComplete();
            Assert.False(mcad.IsTaskAvailableToPull(Assembly));
            // A completed task can no longer be undone.
            Assert.False(mcad.UNDOCreatedTask());
        }
    }
}
