using System.Collections.Generic;
using System.IO;
using Newtonsoft.Json;

namespace ST.Common
{
    /// <summary>
    /// The versions of the application and master data installed here, kept in a file in the
    /// user data folder and sent to the licence server when it is asked for updates.
    /// </summary>
    public class VersionInfoClass
    {
        private readonly string _filePath;
        private readonly List<VersionInfo> _versions = new List<VersionInfo>();

        /// <summary>
        /// Starts from the versions already in the file, so setting one kind keeps the others.
        /// </summary>
        public VersionInfoClass(AppDeclare appDeclare)
        {
            _filePath = GetFilePath(appDeclare);
            if (File.Exists(_filePath))
            {
                _versions = JsonConvert.DeserializeObject<List<VersionInfo>>(File.ReadAllText(_filePath)) ?? _versions;
            }
        }

        /// <summary>
        /// Sets the version of one kind and data type, replacing the one held before.
        /// </summary>
        public void SetVersion(AppDeclare.downloadfilekinds kind, int status, string dataType, string version)
        {
            _versions.RemoveAll(item => item.kind == kind && item.datatype == dataType);
            _versions.Add(new VersionInfo { kind = kind, status = status, datatype = dataType, version = version });
        }

        /// <summary>
        /// Writes the versions to the file and gives back its path.
        /// </summary>
        public void SetVersionInfoFile(ref string filename)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(_filePath));
            File.WriteAllText(_filePath, JsonConvert.SerializeObject(_versions));
            filename = _filePath;
        }

        internal static string GetFilePath(AppDeclare appDeclare)
        {
            return Path.Combine(appDeclare.UserDataDirectory, "VersionInfo.json");
        }

        private class VersionInfo
        {
            public AppDeclare.downloadfilekinds kind { get; set; }
            public int status { get; set; }
            public string datatype { get; set; }
            public string version { get; set; }
        }
    }
}
