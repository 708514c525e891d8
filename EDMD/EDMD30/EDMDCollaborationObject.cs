/*
 * Abstract base for extensible objects used in collaboration; adds no members.
 */
namespace EDMD30
{
    public abstract class EDMDCollaborationObject : EDMDExtensibleObject
    {
        protected EDMDCollaborationObject()
        {
        }        
    }
}
