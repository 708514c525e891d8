// Stand-in for the CAD host's add-in tools assembly: writes an add-in's embedded images to files the host can load.
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;

namespace SolidWorksTools.File
{
    public class BitmapHandler : IDisposable
    {
        private readonly List<string> files = new List<string>();

        /// <summary>Copies the named manifest resource of the assembly to a temporary file and returns its path ("" when there is no such resource).</summary>
        public string CreateFileFromResourceBitmap(string resourceName, Assembly assembly)
        {
            if (assembly == null) return "";
            using (var stream = assembly.GetManifestResourceStream(resourceName))
            {
                if (stream == null) return "";
                var path = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + "_" + resourceName);
                using (var file = System.IO.File.Create(path)) stream.CopyTo(file);
                files.Add(path);
                return path;
            }
        }

        /// <summary>Deletes the files it wrote.</summary>
        public void Dispose()
        {
            foreach (var f in files)
            {
                try { System.IO.File.Delete(f); } catch (IOException) { } catch (UnauthorizedAccessException) { }
            }
            files.Clear();
        }
    }
}
