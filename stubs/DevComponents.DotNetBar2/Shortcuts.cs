// Stand-in for the commercial WinForms control suite: keyboard shortcuts of items (BaseItem.Shortcuts), dispatched by
// the suite's forms; the shortcuts a DotNetBarManager lists in AutoDispatchShortcuts go to a focused text box first.
using System.Collections.Generic;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    internal static class ItemShortcuts
    {
        private static readonly Dictionary<Form, DotNetBarManager> s_Managers = new Dictionary<Form, DotNetBarManager>();

        internal static void Register(Form form, DotNetBarManager manager)
        {
            if (form == null) return;
            s_Managers[form] = manager;
            form.Disposed += (s, e) => s_Managers.Remove(form);
        }

        /// <summary>Clicks the first enabled item of the form that has the key as a shortcut; true when one did.</summary>
        internal static bool Dispatch(Form form, Keys key)
        {
            var sc = (eShortcut)(int)key;
            if (sc == eShortcut.None) return false;
            DotNetBarManager m;
            if (s_Managers.TryGetValue(form, out m) && m.AutoDispatchShortcuts.Contains(sc))
            {
                Control focused = FocusedControl(form);
                if (focused is TextBoxBase || focused is ComboBox || focused is NumericUpDown || focused is DataGridView) return false;
            }
            BaseItem item = Find(form, sc);
            if (item == null) return false;
            item.RaiseClick();
            return true;
        }

        private static Control FocusedControl(ContainerControl c)
        {
            Control a = c.ActiveControl;
            while (a is ContainerControl cc && cc.ActiveControl != null) a = cc.ActiveControl;
            if (c is Form f && f.ActiveMdiChild != null) return FocusedControl(f.ActiveMdiChild);
            return a;
        }

        private static BaseItem Find(Control c, eShortcut sc)
        {
            foreach (SubItemsCollection items in ItemsOf(c))
            {
                BaseItem i = Find(items, sc);
                if (i != null) return i;
            }
            foreach (Control child in c.Controls)
            {
                BaseItem i = Find(child, sc);
                if (i != null) return i;
            }
            return null;
        }

        private static BaseItem Find(SubItemsCollection items, eShortcut sc)
        {
            foreach (BaseItem i in items)
            {
                if (!i.Enabled) continue;
                if (i.Shortcuts.Contains(sc)) return i;
                BaseItem s = Find(i.SubItems, sc);
                if (s != null) return s;
            }
            return null;
        }

        private static IEnumerable<SubItemsCollection> ItemsOf(Control c)
        {
            if (c is RibbonControl r) { yield return r.Items; yield return r.QuickToolbarItems; }
            else if (c is RibbonBar rb) yield return rb.Items;
            else if (c is Bar b) yield return b.Items;
            else if (c is ItemPanel p) yield return p.Items;
        }
    }
}
