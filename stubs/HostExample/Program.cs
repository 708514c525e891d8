// Example of the CAD host's part: registers the host's class as the host's install does, the host stand-in's
// application loads the add-in, shows its window, and disconnects the add-in when the window closes.
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Microsoft.Win32;
using SolidWorks.Interop.sldworks;

namespace HostExample
{
    internal static class Program
    {
        private const int Cookie = 1;
        /// <summary>The host application's class id, which its install registers under the application's ProgId.</summary>
        private const string ClassId = "{B585B056-D348-497A-8EAE-48C387B45084}";

        [STAThread]
        private static void Main()
        {
            Application.EnableVisualStyles();
            Register();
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

        /// <summary>Writes what the host's install writes to the registry (Mono's, here): the application's ProgId
        /// names its class id, and the class's LocalServer32 names the host program.</summary>
        private static void Register()
        {
            var progId = ((ProgIdAttribute)System.Attribute.GetCustomAttribute(typeof(SldWorks), typeof(ProgIdAttribute))).Value;
            using (var key = Registry.ClassesRoot.CreateSubKey(progId + @"\CLSID")) key.SetValue("", ClassId);
            using (var key = Registry.ClassesRoot.CreateSubKey(@"CLSID\" + ClassId + @"\LocalServer32")) key.SetValue("", typeof(Program).Assembly.Location);
        }
    }
}
