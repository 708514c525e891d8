// Stand-in for the CAD host's internal interop assembly: the application's platform token and save calls.
namespace SWDSInternalLib
{
    /// <summary>The application object's internal calls for the web platform.</summary>
    public interface SldWorksDSInternal
    {
        /// <summary>A sign-in token for a registered application; null when the host is not signed in to the platform.</summary>
        Token GetToken(string applicationName, object applicationIds);

        bool SaveFilesOn3dExpPlatformWithoutOpen(Token token, object paths, bool silent);
    }

    /// <summary>A granted sign-in token.</summary>
    public class Token
    {
    }
}
