// Example of the CAD host's part: the host stand-in's application loads the add-in, shows its window,
// and disconnects the add-in when the window closes.
using System;
using System.Windows.Forms;
using SolidWorks.Interop.sldworks;

namespace HostExample
{
    internal static class Program
    {
        private const int Cookie = 1;

        [STAThread]
        private static void Main()
        {
            Application.EnableVisualStyles();
            var app = new SldWorks();
            SolidWorks.Interop.swpublished.SwAddin addin = new cwSWAddIn.SwAddin();
            addin.ConnectToSW(app, Cookie);
            var window = new Form { Text = "CAD host", Width = 800, Height = 600 };
            window.FormClosed += (sender, e) =>
            {
                // The host goes on when an add-in's call fails (without a licence the add-in has no command manager to release).
                try { addin.DisconnectFromSW(); } catch (Exception) { }
                app.ExitApp();
            };
            Application.Run(window);
        }
    }
}
