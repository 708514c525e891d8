/*
 * Sends HTTP requests through the login helper's shared HttpClient, blocks the caller until each
 * response arrives and returns the body as a string. Every request carries the SecurityContext
 * header, and POST, PUT and DELETE also carry the CSRF token header named by the login helper.
 * When a response was received, a failure becomes a plain Exception whose message is the numeric
 * status code, such as "404". Errors that happen before any response propagate as they are. Each
 * call writes start and end lines to the login helper's log.
 */
using _cw3DXWebClient.API.Interfaces;
using _cw3DXWebClient.APIHelper;
using System;
using System.Net.Http;
using System.Threading.Tasks;


namespace _cw3DXWebClient.API
{
    public class RESTClientAPI
    {
        ILoginHelper _loginHelper;


        /// <summary>
        /// The login helper supplies the client, the security context, the CSRF token and the log
        /// used by every call.
        /// </summary>
        public RESTClientAPI(ILoginHelper loginHelper)
        {
            _loginHelper = loginHelper;
        }


        /// <summary>
        /// Posts requestContent and returns the response body; the request body is also read as
        /// text for the start log line.
        /// </summary>
        public string HTTPPostData(Uri serviceURL, HttpContent requestContent)
        {
            var result = string.Empty;
            HttpResponseMessage responseMsg = null;
            _loginHelper.WriteLogData($"Start  HTTPPostData() serviceURL: {serviceURL}, requestContent {requestContent.ReadAsStringAsync().Result}");
            try
            {
                // Disposing the request message at the end of this block also disposes its
                // Content, so a content object can be sent only once.
                using (var httpMsg = new HttpRequestMessage(HttpMethod.Post, serviceURL))
                {
                    httpMsg.Headers.Accept.Clear();
                    httpMsg.Content = requestContent;
                    httpMsg.Headers.Add("SecurityContext", _loginHelper.SecurityContext);
                    httpMsg.Headers.Add(_loginHelper.authCSRFToken.name, _loginHelper.authCSRFToken.value);

                    // Task.Run runs the send off the caller's context and .Result blocks until it
                    // ends. A failed send surfaces wrapped in an AggregateException and reaches
                    // the catch with responseMsg still null.
                    responseMsg = Task.Run(async () => await _loginHelper.ClientAPI.SendAsync(httpMsg)).Result;

                    // A non-success status throws here after responseMsg is set, so the catch
                    // reports that status.
                    responseMsg.EnsureSuccessStatusCode();
                    result = responseMsg.Content.ReadAsStringAsync().Result;
                }
            }
            catch (Exception)
            {
                // No response came back (a network error, a time-out or a bad header), so there
                // is no status code: the failure itself goes up.
                if (responseMsg == null)
                    throw;
                // Only the status number is kept: a 403 reply gives the message "403", and the
                // response body and original exception are dropped.
                var ex = new Exception($"{(int)responseMsg.StatusCode}");
                result = string.Empty;
                throw ex;
            }
            _loginHelper.WriteLogData($"End  HTTPPostData() result: {result}");
            return result;

        }

        /// <summary>
        /// GET sends only the SecurityContext header, without the CSRF token and without clearing
        /// Accept.
        /// </summary>
        public string HTTPGetData(Uri serviceURL)
        {
            var result = string.Empty;
            HttpResponseMessage responseMsg = null;

            _loginHelper.WriteLogData($"Start  HTTPGetData() serviceURL: {serviceURL}");

            try
            {
                using (var httpMsg = new HttpRequestMessage(HttpMethod.Get, serviceURL))
                {

                    httpMsg.Headers.Add("SecurityContext", _loginHelper.SecurityContext);

                    responseMsg = Task.Run(async () => await _loginHelper.ClientAPI.SendAsync(httpMsg)).Result;

                    responseMsg.EnsureSuccessStatusCode();
                    result = responseMsg.Content.ReadAsStringAsync().Result;
                }
            }
            catch (Exception)
            {
                // Same rule as for POST: with no response, the original failure goes up unchanged.
                if (responseMsg == null)
                    throw;
                var ex = new Exception($"{(int)responseMsg.StatusCode}");
                result = string.Empty;
                throw ex;
            }

            _loginHelper.WriteLogData($"End  HTTPGetData() result: {result}");
            return result;

        }


        /// <summary>
        /// A null requestContent sends the PUT with no body.
        /// </summary>
        public string HTTPPutData(Uri serviceURL, HttpContent requestContent = null)
        {
            var result = string.Empty;
            HttpResponseMessage responseMsg = null;
            _loginHelper.WriteLogData($"Start  HTTPPutData() serviceURL: {serviceURL}");
            try
            {
                using (var httpMsg = new HttpRequestMessage(HttpMethod.Put, serviceURL))
                {

                    httpMsg.Headers.Accept.Clear();
                    if (requestContent != null)
                        httpMsg.Content = requestContent;
                    httpMsg.Headers.Add("SecurityContext", _loginHelper.SecurityContext);
                    httpMsg.Headers.Add(_loginHelper.authCSRFToken.name, _loginHelper.authCSRFToken.value);

                    responseMsg = Task.Run(async () => await _loginHelper.ClientAPI.SendAsync(httpMsg)).Result;

                    responseMsg.EnsureSuccessStatusCode();
                    result = responseMsg.Content.ReadAsStringAsync().Result;
                }
            }
            catch (Exception)
            {
                if (responseMsg == null)
                    throw;
                var ex = new Exception($"{(int)responseMsg.StatusCode}");
                result = string.Empty;
                throw ex;
            }
            _loginHelper.WriteLogData($"End  HTTPPutData() result: {result}");
            return result;
        }

        /// <summary>
        /// A null requestContent sends the DELETE with no body.
        /// </summary>
        public string HTTPDeleteData(Uri serviceURL, HttpContent requestContent = null)
        {
            var result = string.Empty;
            HttpResponseMessage responseMsg = null;
            _loginHelper.WriteLogData($"Start  HTTPDeleteData() serviceURL: {serviceURL}");
            try
            {
                using (var httpMsg = new HttpRequestMessage(HttpMethod.Delete, serviceURL))
                {

                    httpMsg.Headers.Accept.Clear();
                    if (requestContent != null)
                        httpMsg.Content = requestContent;
                    httpMsg.Headers.Add("SecurityContext", _loginHelper.SecurityContext);
                    httpMsg.Headers.Add(_loginHelper.authCSRFToken.name, _loginHelper.authCSRFToken.value);

                    responseMsg = Task.Run(async () => await _loginHelper.ClientAPI.SendAsync(httpMsg)).Result;

                    responseMsg.EnsureSuccessStatusCode();
                    result = responseMsg.Content.ReadAsStringAsync().Result;
                }
            }
            catch (Exception)
            {
                if (responseMsg == null)
                    throw;
                var ex = new Exception($"{(int)responseMsg.StatusCode}");
                result = string.Empty;
                throw ex;
            }
            _loginHelper.WriteLogData($"End  HTTPDeleteData() result: {result}");
            return result;
        }


        /// <summary>
        /// Streams the file at uri to a temp file named after FileName's last component, then moves
        /// it to FileName and returns "Success". ResponseHeadersRead makes the call return after
        /// the headers, so the body is copied as a stream rather than buffered whole.
        /// </summary>
        public async Task<string> DownloadFileTaskAsync(Uri uri, string FileName)
        {

            _loginHelper.WriteLogData($"Start DownloadFileTaskAsync() uri: {uri}, FileName: {FileName}");
            var result = string.Empty;
            HttpResponseMessage CTresponseMsg = null;
            try
            {
                CTresponseMsg = Task.Run(async () => await _loginHelper.ClientAPI.GetAsync(
                    uri, HttpCompletionOption.ResponseHeadersRead)).Result;

                CTresponseMsg.EnsureSuccessStatusCode();
                using (var responseStream = CTresponseMsg.Content.ReadAsStreamAsync().Result)
                {


                    var TempFolder = System.IO.Path.GetTempPath();
                    // Only the name part of FileName is kept, so a FileName of C:\out\a.idx is
                    // staged as a.idx in the temp folder.
                    var TempFileName = System.IO.Path.GetFileName(FileName);
                    var TempFilePath = System.IO.Path.Combine(TempFolder, TempFileName);

                    _loginHelper.WriteLogData($"File stream is read from server");
                    // try to delete if file already exist in the temp directory
                    try
                    {
                        if (System.IO.File.Exists(TempFilePath))
                        {
                            // The attributes are reset first because File.Delete fails on a
                            // read-only file. A failed delete is only logged, and File.Create
                            // below then overwrites the file or fails.
                            System.IO.File.SetAttributes(TempFilePath, System.IO.FileAttributes.Normal);
                            System.IO.File.Delete(TempFilePath);
                        }
                    }
                    catch (Exception)
                    {
                        _loginHelper.WriteLogData($"File alrady Exist in TEMP directory");
                        // ignored
                    }

                    using (var fileStream = System.IO.File.Create(TempFilePath))
                    {
                        await responseStream.CopyToAsync(fileStream);
                    }

                    try
                    {
                        // File.Move throws if FileName already exists. The exception thrown from
                        // here reaches the outer catch, which, because the response is set,
                        // replaces it with one carrying the status code.
                        System.IO.File.Move(TempFilePath, FileName);
                        result = "Success";
                    }
                    catch (Exception execpt)
                    {
                        var ex = new Exception(execpt.Message);
                        result = string.Empty;
                        throw ex;
                    }
                }
            }
            catch (Exception)
            {
                if (CTresponseMsg == null)
                    throw;
                var ex = new Exception($"{(int)CTresponseMsg.StatusCode}");
                result = string.Empty;
                throw ex;
            }
            _loginHelper.WriteLogData($"End  DownloadFileTaskAsync() result: {result}");
            return result;

        }

        /// <summary>
        /// Only writes a log line; it neither throws nor returns a value. 400, 401, 403 and 500 get
        /// their own suffixes, and any other code gets "Server Error": ("Upload failed", 401) logs
        /// "Upload failed - Authentication Issue".
        /// </summary>
        public void HandleHttpResponseExceptions(string errorMsg, int responseMsgStatusCode)
        {
            string exceptionMsg = string.Empty;
            switch (responseMsgStatusCode)
            {
                case 400:
                    exceptionMsg = $"{errorMsg} - Bad Request";
                    break;
                case 401:
                    exceptionMsg = $"{errorMsg} - Authentication Issue";
                    break;
                case 403:
                    exceptionMsg = $"{errorMsg} - CSRF Issue";
                    break;
                case 500:
                    exceptionMsg = $"{errorMsg} - Internal Server Error";
                    break;
                default:
                    exceptionMsg = $"{errorMsg} - Server Error";
                    break;

            }
            _loginHelper.WriteLogData($"{exceptionMsg}");
        }
    }
}
