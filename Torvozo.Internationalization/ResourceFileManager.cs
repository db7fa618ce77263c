using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;

namespace Torvozo.Internationalization
{
    /// <summary>
    /// Lays out the resource files that the assemblies carry (such as their localization file) in a
    /// folder of its own in the temporary folder; a file that no assembly carries is left to be made
    /// there by its reader. Dispose, at the end of the program, deletes the folder.
    /// </summary>
    public class ResourceFileManager : IDisposable
    {
        public static ResourceFileManager MyInstance { get; } = new ResourceFileManager();

        private readonly string _folder = Path.Combine(Path.GetTempPath(), "Torvozo.Internationalization-" + Guid.NewGuid().ToString("N"));
        private readonly List<string> _files = new List<string>();

        private ResourceFileManager()
        {
        }

        /// <summary>The path of the resource file of that name, written from the first assembly that carries it.</summary>
        internal string GetFile(string fileName)
        {
            string path = Path.Combine(_folder, fileName);
            lock (_files)
            {
                if (_files.Contains(fileName)) return path;
                _files.Add(fileName);
                Directory.CreateDirectory(_folder);
                foreach (Assembly assembly in AppDomain.CurrentDomain.GetAssemblies())
                {
                    if (assembly.IsDynamic) continue;
                    foreach (string resource in assembly.GetManifestResourceNames())
                    {
                        if (!resource.EndsWith(fileName, StringComparison.OrdinalIgnoreCase)) continue;
                        using (Stream source = assembly.GetManifestResourceStream(resource))
                        using (FileStream target = File.Create(path))
                        {
                            source.CopyTo(target);
                        }
                        return path;
                    }
                }
            }
            return path;
        }

        public void Dispose()
        {
            lock (_files)
            {
                if (Directory.Exists(_folder)) Directory.Delete(_folder, true);
                _files.Clear();
            }
        }
    }
}
