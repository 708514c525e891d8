// Stand-in for the CAD host's main interop assembly: the application object, its documents and its events.
// CreateObject/GetObject find this class by its ProgId.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using SolidWorks.Interop.swconst;
using SolidWorks.Interop.SWRoutingLib;
using SWDSInternalLib;

namespace SolidWorks.Interop.sldworks
{
    public delegate int DocumentLoadNotify2Handler(string docTitle, string docPath);
    public delegate int FileOpenPostNotifyHandler(string fileName);
    public delegate int AppNotifyHandler();

    /// <summary>The host application: open documents, the active one, the add-in's commands and pages.</summary>
    [ComVisible(true)]
    [ProgId("SldWorks.Application")]
    public class SldWorks : SldWorksDSInternal
    {
        /// <summary>The revision this host reports; its first number is the major version.</summary>
        public const string Revision = "30.1.0";

        internal readonly List<ModelDoc2> Documents = new List<ModelDoc2>();
        internal readonly List<FeatMgrView> FeatureTabs = new List<FeatMgrView>();
        internal readonly List<TaskpaneView> TaskPanes = new List<TaskpaneView>();
        internal readonly Dictionary<string, AttributeDef> AttributeDefs = new Dictionary<string, AttributeDef>(StringComparer.OrdinalIgnoreCase);
        internal readonly Dictionary<int, bool> Toggles = new Dictionary<int, bool>();
        internal readonly Dictionary<int, bool> DocVisible = new Dictionary<int, bool>();
        internal readonly List<string> PopupItems = new List<string>();
        internal object AddinCallback;
        internal int AddinId;
        internal object ActivePage;
        private ModelDoc2 active;
        private readonly Dictionary<int, int> untitled = new Dictionary<int, int>();
        private readonly ICommandManager commands = new ICommandManager();

        public event DocumentLoadNotify2Handler DocumentLoadNotify2;
        public event FileOpenPostNotifyHandler FileOpenPostNotify;
        public event AppNotifyHandler ActiveDocChangeNotify;
        public event AppNotifyHandler DestroyNotify;

        public bool Visible { get; set; }
        public bool UserControl { get; set; }
        /// <summary>1, the host connected to the web platform (the options' IsSwXDotWorks; 2 would be the
        /// desktop host's platform connector), when the platform stand-in's port is set (CW_PLATFORM_PORT,
        /// as the routing manager reads it); 0, the desktop host, otherwise.</summary>
        public int ApplicationType { get { return PlatformConnected ? 1 : 0; } }

        private static bool PlatformConnected { get { return !string.IsNullOrEmpty(Environment.GetEnvironmentVariable("CW_PLATFORM_PORT")); } }

        /// <summary>
        /// The revision is fixed here, whereas the real host reports the revision of the version
        /// actually running.
        /// </summary>
        public string RevisionNumber() { return Revision; }
        /// <summary>
        /// The language is always "english" in this stub, while the real host reports the language
        /// its interface runs in.
        /// </summary>
        public string GetCurrentLanguage() { return "english"; }
        /// <summary>1, signed in to the platform, when connected to it.</summary>
        public int Get3DExperienceState() { return PlatformConnected ? 1 : 0; }

        public int GetImageSize(ref int partWidth, ref int assemblyWidth, ref int drawingWidth)
        {
            partWidth = assemblyWidth = drawingWidth = 20;
            return 20;
        }

        /// <summary>0: the light interface theme.</summary>
        public int GetInterfaceBrightnessThemeColors(ref object colors)
        {
            colors = new[] { System.Drawing.SystemColors.Control.ToArgb(), System.Drawing.SystemColors.ControlText.ToArgb() };
            return 0;
        }

        /// <summary>Licence requests are always refused.</summary>
        public bool SanityCheck(int productId, ref int requestType, ref int licenses)
        {
            licenses = 0;
            return false;
        }

        // Documents
        private void SetActive(ModelDoc2 doc)
        {
            if (active == doc) return;
            active = doc;
            if (doc != null) doc.InWindow = true;
            ActiveDocChangeNotify?.Invoke();
        }

        private ModelDoc2 Create(int type, string title)
        {
            ModelDoc2 doc;
            if (type == (int)swDocumentTypes_e.swDocASSEMBLY) doc = new AssemblyDoc(this, title);
            else if (type == (int)swDocumentTypes_e.swDocPART) doc = new PartDoc(this, title);
            else return null;
            Documents.Add(doc);
            return doc;
        }

        private ModelDoc2 NewDoc(int type, string stem)
        {
            int n;
            untitled.TryGetValue(type, out n);
            untitled[type] = ++n;
            var doc = Create(type, stem + n);
            doc.Dirty = false;
            // A new document is the active one when its load is told.
            SetActive(doc);
            DocumentLoadNotify2?.Invoke(doc.Title, "");
            return doc;
        }

        public object NewPart() { return NewDoc((int)swDocumentTypes_e.swDocPART, "Part"); }
        public object NewAssembly() { return NewDoc((int)swDocumentTypes_e.swDocASSEMBLY, "Assem"); }

        /// <summary>A new document from a template: its type is read from the template file when it is one of this host's files.</summary>
        public object NewDocument(string templateName, int paperSize, double width, double height)
        {
            int type = (int)swDocumentTypes_e.swDocPART;
            var ext = Path.GetExtension(templateName ?? "").ToLowerInvariant();
            if (ext.StartsWith(".asm") || ext == ".sldasm") type = (int)swDocumentTypes_e.swDocASSEMBLY;
            if (File.Exists(templateName) && DocumentFile.ReadType(templateName) is int t) type = t;
            var doc = NewDoc(type, type == (int)swDocumentTypes_e.swDocASSEMBLY ? "Assem" : "Part");
            if (File.Exists(templateName)) DocumentFile.ReadInto(doc, templateName, false);
            doc.Dirty = false;
            return doc;
        }

        internal ModelDoc2 Find(string name)
        {
            if (string.IsNullOrEmpty(name)) return null;
            string full = null;
            try { full = Path.GetFullPath(name); } catch (Exception) { }
            return Documents.FirstOrDefault(d => (d.PathName != "" && string.Equals(d.PathName, full, StringComparison.OrdinalIgnoreCase))
                || string.Equals(d.Title, name, StringComparison.OrdinalIgnoreCase)
                || string.Equals(d.Title, Path.GetFileName(name), StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>The open document of that path, else the file read from disk, else a new empty part that will be saved there.</summary>
        internal ModelDoc2 OpenOrCreate(string path)
        {
            var doc = Find(path);
            if (doc != null) return doc;
            if (File.Exists(path)) return Load(path, false, out _);
            int type = Path.GetExtension(path).ToLowerInvariant().Contains("asm") ? (int)swDocumentTypes_e.swDocASSEMBLY : (int)swDocumentTypes_e.swDocPART;
            doc = Create(type, Path.GetFileName(path));
            doc.PathName = Path.GetFullPath(path);
            return doc;
        }

        private ModelDoc2 Load(string path, bool activate, out int error)
        {
            error = 0;
            var type = DocumentFile.ReadType(path);
            if (type == null) { error = 1; return null; }
            var doc = Create(type.Value, Path.GetFileName(path));
            try
            {
                DocumentFile.ReadInto(doc, path, true);
            }
            catch (Exception)
            {
                Documents.Remove(doc);
                error = 1;
                return null;
            }
            doc.PathName = Path.GetFullPath(path);
            doc.ReadOnly = new FileInfo(path).IsReadOnly;
            doc.Dirty = false;
            if (activate && GetDocumentVisible(type.Value)) SetActive(doc);
            DocumentLoadNotify2?.Invoke(doc.Title, doc.PathName);
            FileOpenPostNotify?.Invoke(doc.PathName);
            return doc;
        }

        /// <summary>
        /// Here the options argument is ignored and the given type is not checked, because the type
        /// is read from the file. The real host opens the document as the given type and applies
        /// options such as silent, read-only or view-only.
        /// </summary>
        public object OpenDoc6(string fileName, int type, int options, string configuration, ref int errors, ref int warnings)
        {
            warnings = 0; errors = 0;
            var doc = Find(fileName);
            if (doc == null)
            {
                if (!File.Exists(fileName)) { errors = 2; return null; }
                doc = Load(fileName, true, out errors);
                if (doc == null) return null;
            }
            if (!string.IsNullOrEmpty(configuration)) doc.ShowConfiguration(configuration);
            // A document of a type set invisible (DocumentVisible) opens hidden: neither active nor shown in a window.
            if (GetDocumentVisible(doc.GetType())) SetActive(doc);
            return doc;
        }

        public object OpenDoc(string fileName, int type)
        {
            int e = 0, w = 0;
            return OpenDoc6(fileName, type, 0, "", ref e, ref w);
        }

        public object OpenDoc7(DocumentSpecification spec)
        {
            if (spec == null) return null;
            int e = 0, w = 0;
            var doc = OpenDoc6(spec.FileName, spec.DocumentType, 0, spec.ConfigurationName, ref e, ref w);
            spec.Error = e; spec.Warning = w;
            if (doc is ModelDoc2 m && spec.ViewOnly) m.ViewOnly = true;
            return doc;
        }

        public DocumentSpecification GetOpenDocSpec(string fileName)
        {
            var spec = new DocumentSpecification { FileName = fileName };
            var t = File.Exists(fileName) ? DocumentFile.ReadType(fileName) : null;
            spec.DocumentType = t ?? (int)swDocumentTypes_e.swDocNONE;
            return spec;
        }

        public object ActiveDoc { get { return active; } }
        public object IActiveDoc2 { get { return active; } }
        public object GetFirstDocument() { return Documents.FirstOrDefault(); }

        internal object NextDocument(ModelDoc2 doc)
        {
            int i = Documents.IndexOf(doc);
            return i >= 0 && i + 1 < Documents.Count ? Documents[i + 1] : null;
        }

        public object GetOpenDocumentByName(string name) { return Find(name); }

        public object ActivateDoc(string name)
        {
            var doc = Find(name);
            if (doc != null) SetActive(doc);
            return doc;
        }

        public object ActivateDoc2(string name, bool silent, ref int errors)
        {
            var doc = Find(name);
            errors = doc == null ? 1 : 0;
            if (doc != null) SetActive(doc);
            return doc;
        }

        public object ActivateDoc3(string name, bool useUserPreferences, int option, ref int errors) { return ActivateDoc2(name, true, ref errors); }

        public void CloseDoc(string name)
        {
            var doc = Find(name);
            if (doc == null) return;
            Documents.Remove(doc);
            doc.RaiseDestroy();
            if (active == doc) SetActive(Documents.LastOrDefault(d => d.InWindow));
            // The documents an assembly loaded for its components close with it, unless shown in a window or used by another open assembly.
            foreach (var m in ((doc as AssemblyDoc)?.Components.Select(c => c.Model) ?? Enumerable.Empty<ModelDoc2>()).Distinct().ToList())
                if (!m.InWindow && Documents.Contains(m) && !Documents.OfType<AssemblyDoc>().Any(a => a.Components.Any(c => c.Model == m))) { Documents.Remove(m); m.RaiseDestroy(); }
        }

        public void QuitDoc(string name) { CloseDoc(name); }

        public bool CloseAllDocuments(bool includeUnsaved)
        {
            foreach (var d in Documents.ToList())
                if (includeUnsaved || !d.Dirty) CloseDoc(d.PathName != "" ? d.PathName : d.Title);
            return Documents.Count == 0;
        }

        public EnumDocuments2 EnumDocuments2() { return new EnumDocuments2(Documents.ToList()); }

        public void DocumentVisible(bool visible, int type) { DocVisible[type] = visible; }
        public bool GetDocumentVisible(int type) { bool v; return !DocVisible.TryGetValue(type, out v) || v; }

        public bool GetUserPreferenceToggle(int preference) { bool v; return Toggles.TryGetValue(preference, out v) && v; }
        public bool SetUserPreferenceToggle(int preference, bool value) { Toggles[preference] = value; return true; }

        /// <summary>The versions a saved file went through, newest last: "revision[date]".</summary>
        public object VersionHistory(string fileName)
        {
            if (!File.Exists(fileName)) return null;
            var list = DocumentFile.ReadHistory(fileName);
            return list.Count == 0 ? null : list.ToArray();
        }

        /// <summary>The platform id kept with a file: the open document's, else the one in the file.</summary>
        public string GetFilePLMID(string fileName)
        {
            var doc = Find(fileName);
            if (doc != null) return doc.PLMID;
            return File.Exists(fileName) ? DocumentFile.ReadPLMID(fileName) : "";
        }

        /// <summary>Keeps a platform id with the file at that path: in its open document and in the file; a missing file is
        /// made an empty assembly of that id (a physical product the platform holds no file of).</summary>
        internal void KeepPLMID(string path, string id)
        {
            string full = Path.GetFullPath(path);
            var doc = Documents.FirstOrDefault(d => string.Equals(d.PathName, full, StringComparison.OrdinalIgnoreCase));
            if (doc != null) doc.PLMID = id;
            if (File.Exists(path)) DocumentFile.WritePLMID(path, id);
            else DocumentFile.Write(new AssemblyDoc(this, Path.GetFileName(path)) { PLMID = id }, path);
        }

        // Attributes
        public object DefineAttribute(string name)
        {
            AttributeDef def;
            if (!AttributeDefs.TryGetValue(name, out def)) AttributeDefs[name] = def = new AttributeDef { Name = name };
            return def;
        }

        /// <summary>Runs a host command. 7001 opens help (this host has no help viewer: "False"); 60020 finds the attribute feature of a definition;
        /// 70121 imports the board file named in the arguments as a new part (this host reads no board files: the part, titled after the file, stays empty).</summary>
        public object Command(int command, object args)
        {
            switch (command)
            {
                case 7001:
                    return "False";
                case 60020:
                    var def = args as AttributeDef;
                    return active?.AllFeatures().FirstOrDefault(f => f.Specific is Attribute a && a.Definition == def);
                case 70121:
                    var file = (args as object[])?.FirstOrDefault() as string;
                    if (file == null || !File.Exists(file)) return 0;
                    var part = Create((int)swDocumentTypes_e.swDocPART, Path.GetFileNameWithoutExtension(file));
                    SetActive(part);
                    return 1;
                default:
                    return null;
            }
        }

        // Tools and the user interface
        public object GetMathUtility() { return new MathUtility(); }
        public object GetModeler() { return new Modeler(); }

        public int SendMsgToUser2(string message, int icon, int buttons)
        {
            var b = MessageBoxButtons.OK;
            switch ((swMessageBoxBtn_e)buttons)
            {
                case swMessageBoxBtn_e.swMbOkCancel: b = MessageBoxButtons.OKCancel; break;
                case swMessageBoxBtn_e.swMbYesNo: b = MessageBoxButtons.YesNo; break;
                case swMessageBoxBtn_e.swMbYesNoCancel: b = MessageBoxButtons.YesNoCancel; break;
                case swMessageBoxBtn_e.swMbRetryCancel: b = MessageBoxButtons.RetryCancel; break;
                case swMessageBoxBtn_e.swMbAbortRetryIgnore: b = MessageBoxButtons.AbortRetryIgnore; break;
            }
            var i = MessageBoxIcon.None;
            switch ((swMessageBoxIcon_e)icon)
            {
                case swMessageBoxIcon_e.swMbInformation: i = MessageBoxIcon.Information; break;
                case swMessageBoxIcon_e.swMbQuestion: i = MessageBoxIcon.Question; break;
                case swMessageBoxIcon_e.swMbStop: i = MessageBoxIcon.Stop; break;
                case swMessageBoxIcon_e.swMbWarning: i = MessageBoxIcon.Warning; break;
            }
            switch (MessageBox.Show(message, "", b, i))
            {
                case DialogResult.Cancel: return (int)swMessageBoxResult_e.swMbHitCancel;
                case DialogResult.Yes: return (int)swMessageBoxResult_e.swMbHitYes;
                case DialogResult.No: return (int)swMessageBoxResult_e.swMbHitNo;
                case DialogResult.Retry: return (int)swMessageBoxResult_e.swMbHitRetry;
                case DialogResult.Abort: return (int)swMessageBoxResult_e.swMbHitAbort;
                case DialogResult.Ignore: return (int)swMessageBoxResult_e.swMbHitIgnore;
                default: return (int)swMessageBoxResult_e.swMbHitOk;
            }
        }

        public bool GetUserProgressBar(out UserProgressBar progressBar)
        {
            progressBar = new UserProgressBar();
            return true;
        }

        public TaskpaneView CreateTaskpaneView3(object bitmaps, string toolTip)
        {
            var view = new TaskpaneView(this, toolTip);
            TaskPanes.Add(view);
            return view;
        }

        public object GetSaveTo3DExperienceOptions() { return new SaveTo3DExperienceOptions(); }

        public bool SetAddinCallbackInfo(int instance, object callback, int cookie)
        {
            AddinCallback = callback;
            AddinId = cookie;
            return true;
        }

        public ICommandManager GetCommandManager(int cookie) { return commands; }

        /// <summary>
        /// This stub only records "item|callback" in PopupItems and ignores the document type,
        /// selection type, enable method, hint and bitmap, so no menu entry appears. The real host
        /// adds the item to the context menu for that kind of selection and calls the callback when
        /// it is picked.
        /// </summary>
        public bool AddMenuPopupItem3(int documentType, int cookie, object selectType, string item, string callback, string enable, string hint, string bitmap)
        {
            PopupItems.Add(item + "|" + callback);
            return true;
        }

        public object CreatePropertyManagerPage(string title, int options, object handler, ref int errors)
        {
            errors = 0;
            var page = new PropertyManagerPage2(this, title, options, handler);
            return page;
        }

        public object CreatePropertyManagerPage(string title, int options, object handler, object errors)
        {
            int e = 0;
            return CreatePropertyManagerPage(title, options, handler, ref e);
        }

        /// <summary>The host closes: open documents are dropped and the destroy event is raised.</summary>
        public bool ExitApp()
        {
            foreach (var d in Documents.ToList()) CloseDoc(d.PathName != "" ? d.PathName : d.Title);
            DestroyNotify?.Invoke();
            return true;
        }

        // Internal calls for the platform, with the sign-in values of the routing manager.
        /// <summary>The platform sign-in token: null when the host is not signed in to the platform.</summary>
        public Token GetToken(string applicationName, object applicationIds)
        {
            var login = RoutingComponentManager.SignIn();
            return login == null ? null : new PlatformToken { Login = login };
        }

        /// <summary>Saves each file as a new platform document and keeps the document's id with the file; False when the
        /// token is not one of a sign-in or a file is not saved.</summary>
        public bool SaveFilesOn3dExpPlatformWithoutOpen(Token token, object paths, bool silent)
        {
            var login = (token as PlatformToken)?.Login;
            var files = (paths as IEnumerable<string>)?.ToList();
            if (login == null || files == null || files.Count == 0) return false;
            foreach (var path in files)
            {
                string id = File.Exists(path) ? RoutingComponentManager.SaveOnPlatform(login, path) : "";
                if (id == "") return false;
                KeepPLMID(path, id);
            }
            return true;
        }

        private class PlatformToken : Token
        {
            internal _cw3DXWebClient.APIHelper.LoginHelper Login;
        }
    }

    public class EnumDocuments2
    {
        private readonly List<ModelDoc2> docs;
        private int pos;
        internal EnumDocuments2(List<ModelDoc2> docs) { this.docs = docs; }

        /// <summary>
        /// Each call yields at most one document whatever count asks for, unlike the real
        /// enumerator, which can fetch up to count documents in one call.
        /// </summary>
        public void Next(int count, out ModelDoc2 doc, ref int fetched)
        {
            doc = pos < docs.Count ? docs[pos++] : null;
            fetched = doc == null ? 0 : 1;
        }

        public void Reset() { pos = 0; }
        public void Skip(int count) { pos += count; }
    }

    public class DocumentSpecification
    {
        public string FileName { get; set; } = "";
        public int DocumentType { get; set; }
        public string ConfigurationName { get; set; } = "";
        public string DisplayState { get; set; } = "";
        public bool IgnoreHiddenComponents { get; set; }
        public bool LightWeight { get; set; }
        public bool Selective { get; set; }
        public bool Silent { get; set; }
        public bool UseLightWeightDefault { get; set; }
        public bool ViewOnly { get; set; }
        public bool ReadOnly { get; set; }
        public int Error { get; set; }
        public int Warning { get; set; }
    }

    /// <summary>The host's progress bar: keeps its range, position and message.</summary>
    public class UserProgressBar
    {
        internal int Lower, Upper, Position;
        internal string Message = "";
        internal bool Running;

        /// <summary>
        /// This progress bar only keeps its range, position and message; nothing is drawn, unlike
        /// the real host, which shows the progress in its status bar.
        /// </summary>
        public bool Start(int lower, int upper, string message)
        {
            Lower = lower; Upper = upper; Position = lower; Message = message ?? ""; Running = true;
            return true;
        }

        public int UpdateProgress(int position)
        {
            if (!Running) return 0;
            Position = Math.Max(Lower, Math.Min(Upper, position));
            return 1;
        }

        public bool UpdateTitle(string message) { Message = message ?? ""; return true; }
        public void End() { Running = false; }
    }

    public class ProgressBarMsgPump
    {
    }

    /// <summary>A task pane tab: shows the window whose handle it is given inside its own panel.</summary>
    public class TaskpaneView
    {
        private readonly SldWorks app;
        internal readonly string Title;
        internal readonly Panel Panel = new Panel();
        internal long Shown;
        public event AppNotifyHandler TaskPaneActivateNotify;
        public event AppNotifyHandler TaskPaneDestroyNotify;

        internal TaskpaneView(SldWorks app, string title) { this.app = app; Title = title; }

        /// <summary>
        /// A window is placed in the panel only when its handle belongs to a Windows Forms control
        /// of this process; for any other handle nothing is shown, though the activate event is
        /// still raised. The real host displays any window handle in the task pane.
        /// </summary>
        public bool DisplayWindowFromHandlex64(long handle)
        {
            Shown = handle;
            var control = Control.FromHandle(new IntPtr(handle));
            if (control != null)
            {
                control.Parent = Panel;
                control.Dock = DockStyle.Fill;
            }
            TaskPaneActivateNotify?.Invoke();
            return true;
        }

        public long GetTaskpaneViewWndx64() { return Panel.Handle.ToInt64(); }

        public bool ShowView() { TaskPaneActivateNotify?.Invoke(); return true; }

        public bool DeleteView()
        {
            app.TaskPanes.Remove(this);
            TaskPaneDestroyNotify?.Invoke();
            foreach (Control c in Panel.Controls.Cast<Control>().ToList()) Panel.Controls.Remove(c);
            return true;
        }
    }
}
