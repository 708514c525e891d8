// Stand-in for the commercial WinForms control suite: the enumerations the program's forms set.
using System;

namespace DevComponents.DotNetBar
{
    /// <summary>
    /// Only the members the program sets are declared here, while the real enumerations have more,
    /// so these numeric values need not match the library's and should not be stored or compared as
    /// numbers.
    /// </summary>
    public enum eDotNetBarStyle { Office2000, Office2003, Office2007, Office2010, Metro, StyleManagerControlled }
    public enum eStyle { Metro }
    public enum eButtonStyle { Default, TextOnlyAlways, ImageAndText }
    public enum eCornerType { Inherit, Square, Rounded }
    [Flags] public enum eBorderSide { None = 0, Left = 1, Right = 2, Top = 4, Bottom = 8, All = 15 }
    public enum eBorderType { None, SingleLine, Etched }
    public enum eStyleBorderType { None, Solid }
    public enum eColorSchemePart { None, ItemText, PanelBackground, PanelBackground2, PanelBorder, PanelText }
    public enum eTooltipColor { System, Gray, Lemon, Lime, Office2003, Office2007, Yellow }
    public enum eOrientation { Horizontal, Vertical }
    public enum eGrabHandleStyle { None, Caption, ResizeHandle }
    public enum eBarRenderPart { None, CaptionClose, CaptionPin }
    public enum eBarType { Toolbar, StatusBar }
    public enum eLayoutType { Toolbar, DockContainer }
    public enum eHorizontalItemsAlignment { Left, Center, Right }
    public enum eVerticalItemsAlignment { Top, Middle, Bottom }
    public enum eItemAlignment { Near, Center, Far }
    public enum eImagePosition { Left, Right, Top, Bottom }
    public enum eMenuVisibility { VisibleAlways }
    public enum eSliderLabelPosition { Left, Right, Top, Bottom }
    public enum eTabLayoutType { FixedWithNavigationBox }
    public enum eTabStripAlignment { Top, Bottom, Left, Right }
    public enum eTabStripStyle { Flat }

    /// <summary>Keyboard shortcuts, each the Keys value it stands for.</summary>
    public enum eShortcut
    {
        None = 0,
        F1 = System.Windows.Forms.Keys.F1,
        Del = System.Windows.Forms.Keys.Delete,
        Ins = System.Windows.Forms.Keys.Insert,
        CtrlA = System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.A,
        CtrlC = System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.C,
        CtrlO = System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.O,
        CtrlS = System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.S,
        CtrlV = System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.V,
        CtrlX = System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.X,
        CtrlY = System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.Y,
        CtrlZ = System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.Z,
    }

    /// <summary>Keys of the texts the controls ask the program to localize.</summary>
    public static class LocalizationKeys
    {
        public const string MessageBoxOkButton = "messageboxokbutton";
        public const string MessageBoxCancelButton = "messageboxcancelbutton";
        public const string MessageBoxYesButton = "messageboxyesbutton";
        public const string MessageBoxNoButton = "messageboxnobutton";
        public const string QatCustomizeTooltip = "qatcustomizetooltip";

        /// <summary>Raised for each text a control shows; a handler may replace it.</summary>
        public static event LocalizeStringEventHandler LocalizeString;

        internal static string Localize(string key, string text)
        {
            var h = LocalizeString;
            if (h == null) return text;
            var e = new LocalizeEventArgs { Key = key, LocalizedValue = text };
            h(null, e);
            return e.Handled ? e.LocalizedValue : text;
        }
    }

    public delegate void LocalizeStringEventHandler(object sender, LocalizeEventArgs e);

    public class LocalizeEventArgs : EventArgs
    {
        public string Key;
        public string LocalizedValue;
        public bool Handled;
    }
}

namespace DevComponents.AdvTree
{
    public enum eTreeAction { Code, Mouse, Keyboard, Expand, Collapse }
}
