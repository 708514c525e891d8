using System.Xml.Serialization;
using cwUDTDEF;

namespace EDMD
{
}
