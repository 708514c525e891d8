/*
 * Declares the event-argument class and delegate signatures nested in the partial ctlUDTTree
 * control, referenced from outside as ctlUDTTree.Name. Several delegates share the rev, Node, cpt
 * and inst parameter pattern.
 */
using DevComponents.DotNetBar;
using System;
using System.Resources;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace cwUDTTree;

public partial class ctlUDTTree : UserControl
{
    /// <summary>
    /// Carries a node's tag string and whether that node is now expanded or collapsed.
    /// </summary>
    public class ExpandCollapseEventArgs : EventArgs
    {
        public string Tag { get; set; }

        public bool IsExpanded { get; set; }

        public ExpandCollapseEventArgs(string tag, bool isExpanded)
        {
            Tag = tag;
            IsExpanded = isExpanded;
        }
    }

    public delegate void AnimateEventHandler(int rev, string Node, int cpt, int inst);

    public delegate void AssociateEventHandler(int cpt);

    public delegate void BuildinCADEventHandler();

    public delegate void ChangeAcceptedEventHandler(int rev);

    public delegate void ChangeRejectedEventHandler(int rev);

    public delegate void ChangeUndoneEventHandler(int rev);

    public delegate void DataChangeEventHandler(string Node);

    public delegate void DataMajorChangeEventHandler();

    public delegate void DisassociateEventHandler(int cpt);

    public delegate void NodeChangedEventHandler(int rev, string Node, int cpt, int inst);

    /// <summary>
    /// The only delegate taking a sender; its flag says whether a preview should be refreshed.
    /// </summary>
    public delegate void NodeSelectedEventHandler(object sender, bool updatePreview);

    public delegate void NodeSelectionChangedEventHandler();

    public delegate void PropertiesEventHandler();

    public delegate void ShowReportEventHandler(int rev);

    public delegate void UpdateRefDesEventHandler();

    public delegate void ZoomExtentsEventHandler();

    public delegate void ZoomSelectedEventHandler();
}
