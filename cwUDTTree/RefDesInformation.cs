/*
 * Holds one component's name with its current and replacement reference designators.
 */
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace cwUDTTree;

public class RefDesInformation
{
    public string oldRefDes;

    public string newRefDes;

    public string componentName;

    public RefDesInformation()
    {
    }
}
