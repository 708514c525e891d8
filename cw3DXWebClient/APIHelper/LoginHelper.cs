/*
 * Builds an HttpClient that carries a CAS CASTGC cookie, then uses it to fetch the user's security
 * context and a CSRF token from 3DSpace endpoints. InitializeClient must run first, because it
 * sets SpaceURL, the tenant and the client that every request URL and call relies on.
 * SecurityContext and CollabSpace refetch lazily while their fields are empty, so reading them can
 * issue a blocking HTTP request. Each step is logged through WriteLogData, which appends to a
 * temp-folder file only when a current-user registry value reads exactly "1".
 */
using _cw3DXWebClient.API.Interfaces;
using _cw3DXWebClient.Models;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Threading.Tasks;

namespace _cw3DXWebClient.APIHelper
{
    /// <summary>
    /// LoginHelper enables connection to the collaboration server using CAS authentication.
    /// </summary>
    public class LoginHelper : ILoginHelper
    {
        #region private members

        private CookieContainer _cookies;
        private HttpClientHandler _clientAPIHandler;
        private HttpClient _clientAPI;
        private Uri _spaceURL;
        private string _securityContext = string.Empty;
        private CSRFToken _CSRFToken;
        private string _tenantId;
        private string _collabSpace;
        /// <summary>
        /// Instance-level lock, so it serializes log appends from threads sharing this object but
        /// not across separate LoginHelper instances.
        /// </summary>
        private readonly object fileLock = new object();
        /// <summary>
        /// Both start empty and are filled on first use by the CollabLogFileName and
        /// CollabLogRegKey getters.
        /// </summary>
        private string _collabLogFileName = string.Empty;
        private string _collabLogRegKey = string.Empty;
        // The follow REG key need to set before start the logging into this reg file "{HKEY_CURRENT_USER\SOFTWARE\SolidWorks\SolidWorks 2026\CircuitWorks\CW_connected_collaboration = 1}"
        private const string _createLogKeyName = "CW_connected_collaboration";

        #endregion

        #region public properties

        public CSRFToken authCSRFToken
        {
            get
            {
                return _CSRFToken;
            }
            set
            {
                _CSRFToken = value;
            }
        }

        public string SecurityContext
        {
            get
            {
                // A non-OK response leaves the field empty, so every later read sends the request
                // again until one succeeds.
                if (string.IsNullOrEmpty(_securityContext))
                {
                    _GetSecurityContext();
                }
                return _securityContext;
            }
            set
            {
                _securityContext = value;
            }
        }

        public Uri SpaceURL
        {
            get
            {
                return _spaceURL;
            }
            set
            {
                _spaceURL = value;
            }
        }

        public HttpClient ClientAPI
        {
            get
            {
                return _clientAPI;
            }
            private set
            {
                _clientAPI = value;
            }
        }

        public bool IsInitialized { get; private set; }

        public string TenantId
        {
            get
            {
                // Upper-cases on each read, and needs InitializeClient to have set _tenantId
                // first, because ToUpper is called on the field directly.
                return _tenantId.ToUpper();
            }
            set
            {
                _tenantId = value;
            }
        }

        public string CollabSpace
        {
            get
            {
                // This refetch also overwrites _securityContext, since _GetSecurityContext sets
                // both fields from one response.
                if (string.IsNullOrEmpty(_collabSpace))
                {
                    _GetSecurityContext();
                }
                return _collabSpace;
            }
            set
            {
                _collabSpace = value;
            }
        }

        #endregion

        #region public methods

        public void InitializeClient(string CASCookie, string PassportURL, string SpaceUrl)
        {
            WriteLogData($"Start InitializeClient() PassportURL: {PassportURL}, SpaceUrl: {SpaceUrl}");
            var passport = new Uri(PassportURL);
            SpaceURL = new Uri(SpaceUrl);
            var sHostParts = SpaceURL.Host;
            // The tenant is the host text before the first hyphen; a host such as
            // "t1-region-space" gives "t1", and a host with no hyphen gives the whole host.
            var sTenant = sHostParts.Split('-');
            _tenantId = sTenant[0];

            _cookies = new CookieContainer(20);
            string sCASCookie = CASCookie;
            // Strips the prefix so a value passed either as "CASTGC=xyz" or as "xyz" ends up as
            // the same cookie value.
            sCASCookie = sCASCookie.Replace("CASTGC=", "");
            // The cookie is scoped to the passport host, so the container sends it only on
            // requests, including followed redirects, that go to that host.
            _cookies.Add(passport, new Cookie("CASTGC", sCASCookie));
            _clientAPIHandler = new HttpClientHandler { UseCookies = true, CookieContainer = _cookies, AllowAutoRedirect = true };

            _clientAPI = new HttpClient(_clientAPIHandler);
            // Gives authCSRFToken a non-null object until _GetCSRFToken replaces it, which it does
            // only on an OK response.
            authCSRFToken = new CSRFToken();

            // Added security protocol tls 1_2 as TLS 1_0 and 1_1 will get deprecated soon
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls11 | SecurityProtocolType.Tls12;

            // Pull the security context
            try
            {
                // Order matters, because the CSRF token is needed for later POST calls. Any
                // exception from either call leaves IsInitialized false, but a non-OK status
                // throws nothing and still reaches the true assignment.
                _GetSecurityContext();

                // Need to have CSRF token for post operation
                _GetCSRFToken();

                IsInitialized = true;
            }
            catch (Exception)
            {
                IsInitialized = false;
            }
            
            WriteLogData("End InitializeClient()");
        }

        #endregion

        #region private methods

        /// <summary>
        /// Calling securitycontext 3DSpace service end point to acquire the Security Context and Collab Space
        /// </summary>
        private void _GetSecurityContext()
        {
            WriteLogData("Start _GetSecurityContext()");
            Uri trgUrl = new Uri($"{SpaceURL.OriginalString}/resources/pno/person/getsecuritycontext?tenant={TenantId}");
            using (var requestMsg = new HttpRequestMessage(HttpMethod.Get, trgUrl))
            {
                requestMsg.Headers.Accept.Clear();
                requestMsg.Headers.Accept.Add(new MediaTypeWithQualityHeaderValue("application/json"));

                // Task.Run with .Result blocks the caller without capturing its synchronization
                // context; transport failures surface as an AggregateException.
                using (HttpResponseMessage responseMsg = Task.Run(async () => await ClientAPI.SendAsync(requestMsg)).Result)
                {
                    if (responseMsg != null && responseMsg.StatusCode == HttpStatusCode.OK)
                    {
                        string responseResult = Task.Run(async () => await responseMsg.Content.ReadAsStringAsync()).Result;
                        Dictionary<string, string> responseDict = JsonConvert.DeserializeObject<Dictionary<string, string>>(responseResult);
                        // Expects a flat JSON object of string values; a response without a
                        // "SecurityContext" key throws KeyNotFoundException.
                        _securityContext = responseDict["SecurityContext"];

                        if (!string.IsNullOrEmpty(_securityContext))
                        {
                            // The collab space is the text after the last dot, so "Role.Org.Space"
                            // gives "Space"; with no dot, _collabSpace keeps its previous value.
                            int lastIndex = _securityContext.LastIndexOf(".");
                            if (lastIndex > -1)
                            {
                                _collabSpace = _securityContext.Substring(lastIndex + 1);
                            }
                        }
                    }
                }
            }
            WriteLogData($"End _GetSecurityContext() _securityContext: {_securityContext}, _collabSpace : {_collabSpace}");
        }

        /// <summary>
        /// Calling 3DSpace service end point to acquire the CSRF Token
        /// </summary>
        private void _GetCSRFToken()
        {
            WriteLogData("Start _GetCSRFToken()");
            Uri srcUrl = new Uri($"{SpaceURL.OriginalString}/resources/v1/application/CSRF?tenant={TenantId}");
            using (var requestMsg = new HttpRequestMessage(HttpMethod.Get, srcUrl))
            {
                requestMsg.Headers.Accept.Clear();
                requestMsg.Headers.Accept.Add(new MediaTypeWithQualityHeaderValue("application/json"));

                using (HttpResponseMessage responseMsg = Task.Run(async () => await ClientAPI.SendAsync(requestMsg)).Result)
                {
                    if (responseMsg != null && responseMsg.StatusCode == HttpStatusCode.OK)
                    {
                        string responseResult = Task.Run(async () => await responseMsg.Content.ReadAsStringAsync()).Result;
                        LoginResponseModel lr = JsonConvert.DeserializeObject<LoginResponseModel>(responseResult);
                        authCSRFToken = lr.csrf;
                    }
                }
            }
            // Logs only the token's name, not its value.
            WriteLogData($"End _GetCSRFToken() authCSRFToken: {authCSRFToken.name}");
        }

        /// <summary>
        /// Get the collaboration log file name to write
        /// </summary>
        private string CollabLogFileName
        {
            get
            {
                if (string.IsNullOrEmpty(_collabLogFileName))
                {
                    // Uses a fixed file name in the user's temp folder, so all instances and runs
                    // append to the same file.
                    string logFilePath = System.IO.Path.GetTempPath();
                    _collabLogFileName = logFilePath + $"{_createLogKeyName}.txt";

                    // Re-entering the getter here is safe, because the field was just set and the
                    // nested call returns it directly; the timestamp header is written once per
                    // instance.
                    using (StreamWriter collabLogSW = File.AppendText(CollabLogFileName))
                    {
                        collabLogSW.WriteLine($"\r\n {DateTime.Now} \r\n");
                    }
                }
                return _collabLogFileName;
            }
        }

        /// <summary>
        /// Get the collaboration Log registry key to write
        /// </summary>
        private string CollabLogRegKey
        {
            get
            {
                // Only a non-empty result is cached, so while the value is absent the registry is
                // opened again on every log call.
                if (string.IsNullOrEmpty(_collabLogRegKey))
                {
                    string sValue = "SOFTWARE\\SolidWorks\\SolidWorks 2026\\CircuitWorks\\";
                    try
                    {
                        using (Microsoft.Win32.RegistryKey key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(sValue))
                        {
                            if (key != null)
                            {
                                // ToString lets both a DWORD 1 and a string "1" pass the check in
                                // WriteLogData.
                                var regValue = key.GetValue(_createLogKeyName);
                                if (regValue != null)
                                {
                                    _collabLogRegKey = regValue.ToString();
                                }
                            }
                        }
                    }
                    catch
                    {
                        // Any registry access error turns logging off for this call.
                        _collabLogRegKey = string.Empty;
                    }
                }
                return _collabLogRegKey;
            }
        }

        public void WriteLogData(string logText)
        {
            // All errors are swallowed, so a logging failure never breaks the HTTP flow that calls
            // it; empty text is skipped before the lock is taken.
            try
            {
                if (string.IsNullOrEmpty(logText))
                    return;

                lock (fileLock)
                {
                    // Logging is enabled only for the exact value "1"; any other value, such as
                    // "0" or "true", disables it.
                    if (!string.IsNullOrEmpty(CollabLogRegKey) && CollabLogRegKey.CompareTo("1") == 0)
                    {
                        using (StreamWriter collabLogSW = File.AppendText(CollabLogFileName))
                        {
                            collabLogSW.WriteLine(logText);
                        }
                    }
                }
            }
            catch
            {
            }
        }

        #endregion
    }
}
