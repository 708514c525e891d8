using System;
using System.Net.Http;
using _cw3DXWebClient.Models;

namespace _cw3DXWebClient.API.Interfaces
{
    /// <summary>
    /// Contract for the signed-in session that other helpers share.
    /// </summary>
    public interface ILoginHelper
    {
        /// <summary>
        /// CSRF Token object
        /// </summary>
        CSRFToken authCSRFToken
        {
            // Must hold the token fetched at sign-in before any POST call is made.
            get;
            set;
        }

        /// <summary>
        /// http client API object
        /// </summary>
        HttpClient ClientAPI
        {
            get;
        }

        /// <summary>
        /// False when fetching the security context or the CSRF token failed during initialization.
        /// </summary>
        bool IsInitialized { get; }

        /// <summary>
        /// Initializes the api client with the CASCookie, PassportURL and SpaceURL
        /// </summary>
        /// <param name="CASCookie"></param>
        /// <param name="PassportURL"></param>
        /// <param name="SpaceUrl"></param>
        void InitializeClient(string CASCookie, string PassportURL, string SpaceUrl);

        /// <summary>
        // Security context of the connected environment
        /// </summary>
        string SecurityContext
        {
            // Reading may trigger a server call when no context has been fetched yet.
            get;
            set;
        }
        /// <summary>
        /// Colab space
        /// </summary>
        string CollabSpace
        {
            get;
            set;
        }

        /// <summary>
        /// 3D Space URL
        /// </summary>
        Uri SpaceURL
        {
            get;
            set;
        }

        /// <summary>
        /// Tenant of the connected 3D Space environment
        /// </summary>
        string TenantId
        {
            // Returned upper-cased by LoginHelper and used as the tenant query parameter.
            get;
            set;
        }

        // Write to the Logging information in the log file.
        void WriteLogData(string logText);
    }
}
