// Stand-in for the commercial WinForms control suite: the WinForms ToolStrip that shows a list of items
// for the controls that hold items (RibbonBar, Bar, ItemPanel, the ribbon's tab row and quick access toolbar).
using System.Collections.Generic;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    /// <summary>Shows the items of one collection as ToolStrip items, built anew when the items change.</summary>
    internal class ItemStrip : ToolStrip
    {
        private readonly SubItemsCollection m_Items;

        public ItemStrip(SubItemsCollection items)
        {
            m_Items = items;
            GripStyle = ToolStripGripStyle.Hidden;
            RenderMode = ToolStripRenderMode.System;
            CanOverflow = true;
            ShowItemToolTips = true;
        }

        private bool m_Pending;

        /// <summary>Builds the views of the items again.</summary>
        public void Rebuild()
        {
            m_Pending = false;
            Rebuild(this, m_Items);
        }

        /// <summary>Builds the views again once the current event is over, so a view is never disposed while it
        /// raises its own event; at once while the strip has no window yet.</summary>
        public void RequestRebuild()
        {
            if (!IsHandleCreated || IsDisposed) { Rebuild(); return; }
            if (m_Pending) return;
            m_Pending = true;
            BeginInvoke(new MethodInvoker(() => { if (m_Pending && !IsDisposed) Rebuild(); }));
        }

        /// <summary>Fills a ToolStrip with the views of the items.</summary>
        internal static void Rebuild(ToolStrip strip, SubItemsCollection items)
        {
            ToolStripItemCollection Items = strip.Items;
            strip.SuspendLayout();
            var old = new List<ToolStripItem>();
            foreach (ToolStripItem i in Items) old.Add(i);
            Items.Clear();
            foreach (ToolStripItem i in old) DisposeView(i);
            var list = new List<ToolStripItem>();
            foreach (BaseItem i in items)
            {
                int start = list.Count;
                i.CreateViews(list);
                if (i.ItemAlignment == eItemAlignment.Far)
                    for (int k = start; k < list.Count; k++) list[k].Alignment = ToolStripItemAlignment.Right;
            }
            Items.AddRange(list.ToArray());
            strip.ResumeLayout(true);
        }

        internal static void DisposeView(ToolStripItem i)
        {
            if (i is ToolStripDropDownItem d)
            {
                var subs = new List<ToolStripItem>();
                foreach (ToolStripItem s in d.DropDownItems) subs.Add(s);
                foreach (ToolStripItem s in subs) DisposeView(s);
                d.DropDown.Dispose();
            }
            if (i is ToolStripControlHost h && h.Control is ToolStrip inner)
            {
                var subs = new List<ToolStripItem>();
                foreach (ToolStripItem s in inner.Items) subs.Add(s);
                inner.Items.Clear();
                foreach (ToolStripItem s in subs) DisposeView(s);
                inner.Dispose();
            }
            i.Dispose();
        }
    }
}
