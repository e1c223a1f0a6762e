using System.Collections.Generic;
using System.IO;
using Microsoft.Win32;
using Teigha.DatabaseServices;

namespace Belnedex.Win.Drawing {
    /// <summary>
    /// Host services of the viewer: files are looked up as given, then in the search folders,
    /// and configuration folders come from the current CAD profile in the registry.
    /// </summary>
    public class HostAppServ : HostApplicationServices {
        private readonly IEnumerable<string> _fileFindDirPaths;

        public HostAppServ(IEnumerable<string> fileFindDirPaths) {
            _fileFindDirPaths = fileFindDirPaths;
        }

        public override string FindFile(string fileName, Database database, FindFileHint hint) {
            string path = FindFileEx(fileName, database, hint);
            if (path.Length == 0 && _fileFindDirPaths != null) {
                foreach (string dir in _fileFindDirPaths) {
                    string look = Path.Combine(dir, Path.GetFileName(fileName));
                    if (File.Exists(look)) return look;
                }
            }
            return path;
        }

        /// <summary>
        /// An empty string when no profile names the folder.
        /// </summary>
        public string FindConfigPath(string configType) {
            using (RegistryKey key = Registry.CurrentUser.OpenSubKey(@"SOFTWARE\Autodesk\AutoCAD")) {
                string ver = key?.GetValue("CurVer") as string;
                using (RegistryKey verKey = ver == null ? null : key.OpenSubKey(ver)) {
                    string rel = verKey?.GetValue("CurVer") as string;
                    using (RegistryKey profiles = rel == null ? null : verKey.OpenSubKey(rel + @"\Profiles")) {
                        string profile = profiles?.GetValue("") as string;
                        using (RegistryKey general = profile == null ? null : profiles.OpenSubKey(profile + @"\General")) {
                            return general?.GetValue(configType) as string ?? "";
                        }
                    }
                }
            }
        }
    }
}
