/*
 * Root for identified objects, holding id and an attribute-changed flag as XML attributes. CopyTo
 * returns this same instance, id unchanged, when copyReference is true; otherwise it returns a
 * copy from EDMD.Common.CopyObject with newId set, or null if no copy came back.
 */
using System.Xml.Serialization;

namespace EDMD30
{
    public abstract class EDMDObject : EDMDBase
    {
        [XmlAttribute]
        public string id;
        [XmlAttribute]
        public bool IsAttributeChanged;

        public EDMDObject CopyTo(string newId, bool copyReference)
        {
            if (copyReference == true)
            {
                return this;
            }

            EDMDObject newThis = EDMD.Common.CopyObject(this);
            if (newThis != null)
            {
                newThis.id = newId;
            }

            return newThis;
        }
    }
}
