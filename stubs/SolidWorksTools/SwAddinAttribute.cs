// Stand-in for the CAD host's add-in tools assembly: the attribute that describes an add-in class.
using System;

namespace SolidWorksTools
{
    /// <summary>Describes an add-in to the host: its title, description and whether it loads at start.</summary>
    [AttributeUsage(AttributeTargets.Class)]
    public class SwAddinAttribute : Attribute
    {
        public string Description { get; set; }
        public string Title { get; set; }
        public bool LoadAtStartup { get; set; }
    }
}
