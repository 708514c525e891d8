// Stand-in for the commercial WinForms control suite: namespaces the program imports that hold no type it uses.
namespace DevComponents.DotNetBar.Rendering { internal static class NamespaceAnchor { } }
namespace DevComponents.DotNetBar.TabStrip { internal static class NamespaceAnchor { } }
namespace DevComponents.DotNetBar.PropertyGrid { internal static class NamespaceAnchor { } }
namespace DevComponents.Editors.DateTimeAdv { internal static class NamespaceAnchor { } }
