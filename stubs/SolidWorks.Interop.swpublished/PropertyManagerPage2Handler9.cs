// Stand-in for the CAD host's add-in interop assembly: what the host calls on a property page's handler.
namespace SolidWorks.Interop.swpublished
{
    /// <summary>The page's control events, called by the host with the control's ID.</summary>
    public interface PropertyManagerPage2Handler9
    {
        void OnOptionCheck(int Id);
        void OnGroupCheck(int Id, bool Status);
        void OnComboboxSelectionChanged(int Id, int Item);
        void OnButtonPress(int Id);
        void OnClose(int Reason);
    }
}
