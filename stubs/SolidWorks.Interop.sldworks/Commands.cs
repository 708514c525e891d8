// Stand-in for the CAD host's main interop assembly: the add-in's command groups, tabs and property pages.
using System;
using System.Collections.Generic;
using System.Linq;
using SolidWorks.Interop.swconst;

// The add-in's tests read the commands, pop-up items and pages that the add-in registers.
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("cwSWAddIn.Tests")]

namespace SolidWorks.Interop.sldworks
{
    /// <summary>
    /// Records command groups with their items and spacers, command tabs with their boxes, and
    /// property pages with their controls in lists that the add-in's tests read, without showing
    /// any interface. One counter in the manager gives command ids to the items of every group in
    /// the order they are added, so the second item added anywhere gets id 2. A group whose user id
    /// is already taken, or a tab whose document type and title are already taken, is refused with
    /// null. Make turns a control type and option flags into a control, and returns null for types
    /// it does not know.
    /// </summary>
    public class ICommandManager
    {
        internal readonly List<ICommandGroup> Groups = new List<ICommandGroup>();
        internal readonly List<CommandTab> Tabs = new List<CommandTab>();
        private int nextCommandId = 1;

        public ICommandGroup CreateCommandGroup(int userId, string title, string toolTip, string hint, int position)
        {
            if (Groups.Any(g => g.UserId == userId)) return null;
            var group = new ICommandGroup(this, userId, title, toolTip, hint, position);
            Groups.Add(group);
            return group;
        }

        internal int NextCommandId() { return nextCommandId++; }

        public bool RemoveCommandGroup(int userId) { return Groups.RemoveAll(g => g.UserId == userId) > 0; }

        public CommandTab GetCommandTab(int documentType, string title)
        {
            return Tabs.FirstOrDefault(t => t.DocumentType == documentType && t.Title == title);
        }

        public CommandTab AddCommandTab(int documentType, string title)
        {
            if (GetCommandTab(documentType, title) != null) return null;
            var t = new CommandTab(documentType, title);
            Tabs.Add(t);
            return t;
        }

        public bool RemoveCommandTab(object tab) { return Tabs.Remove(tab as CommandTab); }
    }

    /// <summary>A named item of a command group; its position in the menu for each document type.</summary>
    public class MenuPositions
    {
        private readonly Dictionary<int, int> values = new Dictionary<int, int>();
        public int this[int documentType]
        {
            get { int v; return values.TryGetValue(documentType, out v) ? v : -1; }
            set { values[documentType] = value; }
        }
    }

    internal class CommandItem
    {
        public string Name, Hint, ToolTip, Callback, Enable;
        public int Position, ImageIndex, UserId, Options, CommandId;
    }

    public class ICommandGroup
    {
        private readonly ICommandManager manager;
        internal readonly int UserId;
        internal readonly string Title, ToolTip, Hint;
        internal readonly int Position;
        internal readonly List<CommandItem> Items = new List<CommandItem>();
        internal readonly List<int> Spacers = new List<int>();
        internal bool Active;
        private readonly MenuPositions menuPosition = new MenuPositions();

        internal ICommandGroup(ICommandManager manager, int userId, string title, string toolTip, string hint, int position)
        {
            this.manager = manager; UserId = userId; Title = title; ToolTip = toolTip; Hint = hint; Position = position;
        }

        public MenuPositions MenuPosition { get { return menuPosition; } }
        public string LargeIconList { get; set; }
        public string SmallIconList { get; set; }
        public string LargeMainIcon { get; set; }
        public string SmallMainIcon { get; set; }
        public bool HasToolbar { get; set; }
        public bool HasMenu { get; set; }

        /// <summary>Adds a command; the returned index gives its command id.</summary>
        public int AddCommandItem2(string name, int position, string hint, string toolTip, int imageIndex, string callbackFunction, string enableMethod, int userId, int menuToolbarOption)
        {
            Items.Add(new CommandItem
            {
                Name = name, Position = position, Hint = hint, ToolTip = toolTip, ImageIndex = imageIndex, Callback = callbackFunction,
                Enable = enableMethod, UserId = userId, Options = menuToolbarOption, CommandId = manager.NextCommandId()
            });
            return Items.Count - 1;
        }

        public bool AddSpacer(int position) { Spacers.Add(position); return true; }

        public int CommandID(int index) { return index >= 0 && index < Items.Count ? Items[index].CommandId : -1; }

        /// <summary>
        /// Activate only sets a flag in this stub, whereas SOLIDWORKS builds the group's menus and
        /// toolbars from the added items when it is activated.
        /// </summary>
        public bool Activate() { Active = true; return true; }
    }

    public interface ICommandTab
    {
        CommandTabBox AddCommandTabBox();
    }

    public class CommandTab : ICommandTab
    {
        internal readonly int DocumentType;
        internal readonly string Title;
        internal readonly List<CommandTabBox> Boxes = new List<CommandTabBox>();
        internal CommandTab(int documentType, string title) { DocumentType = documentType; Title = title; }

        public CommandTabBox AddCommandTabBox()
        {
            var b = new CommandTabBox();
            Boxes.Add(b);
            return b;
        }
    }

    public class CommandTabBox
    {
        internal readonly List<int> Commands = new List<int>();
        internal readonly List<int> TextTypes = new List<int>();

        public bool AddCommands(object commandIds, object textTypes)
        {
            var ids = commandIds as Array;
            if (ids == null) return false;
            foreach (var o in ids) Commands.Add(Convert.ToInt32(o));
            if (textTypes is Array t) foreach (var o in t) TextTypes.Add(Convert.ToInt32(o));
            return true;
        }
    }

    /// <summary>A property page: its groups and controls, shown until closed.</summary>
    public class PropertyManagerPage2
    {
        private readonly SldWorks app;
        internal readonly string Title;
        internal readonly int Options;
        internal readonly object Handler;
        internal readonly List<PropertyManagerPageControl> Controls = new List<PropertyManagerPageControl>();
        internal bool Shown;

        internal PropertyManagerPage2(SldWorks app, string title, int options, object handler)
        {
            this.app = app; Title = title; Options = options; Handler = handler;
        }

        public object AddGroupBox(int id, string caption, int options)
        {
            var g = new PropertyManagerPageGroup(this, id, caption, options);
            Controls.Add(g);
            return g;
        }

        public object AddControl(int id, short controlType, string caption, short leftAlign, int options, string tip)
        {
            var c = PropertyManagerPageControl.Make(id, controlType, caption, options, tip);
            if (c != null) Controls.Add(c);
            return c;
        }

        public int Show()
        {
            Shown = true;
            app.ActivePage = this;
            return 0;
        }

        /// <summary>
        /// Closing here only clears the shown flag and the active page; the Handler is never
        /// called, unlike SOLIDWORKS, which notifies the page's handler when the page closes.
        /// </summary>
        public void Close(bool okay)
        {
            Shown = false;
            if (app.ActivePage == this) app.ActivePage = null;
        }
    }

    public class PropertyManagerPageControl
    {
        internal int Id;
        internal string Caption, Tip;
        internal int Options;
        public bool Visible { get; set; } = true;
        public bool Enabled { get; set; } = true;

        internal static PropertyManagerPageControl Make(int id, int controlType, string caption, int options, string tip)
        {
            PropertyManagerPageControl c;
            switch ((swPropertyManagerPageControlType_e)controlType)
            {
                case swPropertyManagerPageControlType_e.swControlType_Option: c = new PropertyManagerPageOption(); break;
                case swPropertyManagerPageControlType_e.swControlType_Combobox: c = new PropertyManagerPageCombobox(); break;
                case swPropertyManagerPageControlType_e.swControlType_Button: c = new PropertyManagerPageButton(); break;
                case swPropertyManagerPageControlType_e.swControlType_Checkbox: c = new PropertyManagerPageCheckbox(); break;
                case swPropertyManagerPageControlType_e.swControlType_Icons: c = new PropertyManagerPageControl(); break;
                default: return null;
            }
            c.Id = id; c.Caption = caption; c.Options = options; c.Tip = tip;
            c.Visible = (options & (int)swAddControlOptions_e.swControlOptions_Visible) != 0;
            c.Enabled = (options & (int)swAddControlOptions_e.swControlOptions_Enabled) != 0;
            return c;
        }
    }

    public class PropertyManagerPageGroup : PropertyManagerPageControl
    {
        private readonly PropertyManagerPage2 page;
        internal readonly List<PropertyManagerPageControl> Children = new List<PropertyManagerPageControl>();

        internal PropertyManagerPageGroup(PropertyManagerPage2 page, int id, string caption, int options)
        {
            this.page = page; Id = id; Caption = caption; Options = options;
            Expanded = (options & (int)swAddGroupBoxOptions_e.swGroupBoxOptions_Expanded) != 0;
            Visible = (options & (int)swAddGroupBoxOptions_e.swGroupBoxOptions_Visible) != 0;
        }

        public bool Checked { get; set; }
        public bool Expanded { get; set; }

        public object AddControl(int id, short controlType, string caption, short leftAlign, int options, string tip)
        {
            var c = Make(id, controlType, caption, options, tip);
            if (c != null) Children.Add(c);
            return c;
        }
    }

    public class PropertyManagerPageOption : PropertyManagerPageControl
    {
        public bool Checked { get; set; }
        public int Style { get; set; }
    }

    public class PropertyManagerPageCheckbox : PropertyManagerPageControl
    {
        public bool Checked { get; set; }
    }

    public class PropertyManagerPageButton : PropertyManagerPageControl
    {
    }

    public class PropertyManagerPageCombobox : PropertyManagerPageControl
    {
        internal readonly List<string> Items = new List<string>();
        public int Height { get; set; }
        public int Style { get; set; }
        public short CurrentSelection { get; set; } = -1;

        public void AddItems(object items)
        {
            if (items is Array a) foreach (var o in a) Items.Add(Convert.ToString(o));
            else if (items != null) Items.Add(Convert.ToString(items));
        }
    }
}
