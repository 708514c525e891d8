// Stand-in for the OLE standard types assembly: a picture handed over as a handle.
namespace stdole
{
    public interface IPictureDisp
    {
        int Handle { get; }
    }
}
