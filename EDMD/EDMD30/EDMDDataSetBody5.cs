/*
 * Names EDMDDataSetBody with an EDMDType mapping to the foundation "EDMDDataSetBody" element.
 */
using System.Xml.Serialization;
using belbeLor;
using System.Windows.Forms;

namespace EDMD30
{
  [EDMDType("foundation", "EDMDDataSetBody")]
  public class EDMDDataSetBody5 : EDMDDataSetBody
  {

  }

}
