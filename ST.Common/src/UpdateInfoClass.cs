using System.Collections.Generic;
using System.IO;
using Newtonsoft.Json;

namespace ST.Common
{
    /// <summary>
    /// The update news last received from the licence server, kept in the user data folder.
    /// </summary>
    public class UpdateInfoClass
    {
        private readonly string _filePath;

        public UpdateInfoClass(AppDeclare appDeclare)
        {
            _filePath = GetFilePath(appDeclare);
        }

        /// <summary>
        /// Returns an empty list when nothing has been received yet.
        /// </summary>
        public List<UpdateInfo> LoadData()
        {
            if (!File.Exists(_filePath))
            {
                return new List<UpdateInfo>();
            }
            return JsonConvert.DeserializeObject<List<UpdateInfo>>(File.ReadAllText(_filePath)) ?? new List<UpdateInfo>();
        }

        internal static string GetFilePath(AppDeclare appDeclare)
        {
            return Path.Combine(appDeclare.UserDataDirectory, "UpdateInfo.json");
        }

        public class UpdateInfo
        {
            public string releasedt { get; set; } = "";
            public string title { get; set; } = "";
            public string contents { get; set; } = "";
            public string helpcontents { get; set; } = "";
        }
    }
}
