// Stand-in for the CAD host's add-in interop assembly: the interface an add-in implements.
namespace SolidWorks.Interop.swpublished
{
    /// <summary>What the host calls on an add-in it loads.</summary>
    public interface SwAddin
    {
        bool ConnectToSW(object ThisSW, int Cookie);
        bool DisconnectFromSW();
    }
}
