using System.Collections.Generic;
using System.IO;
using Newtonsoft.Json;

namespace ST.Common
{
    /// <summary>
    /// The data type of each master data version folder, as last received from the licence
    /// server: True for production data, False for test data.
    /// </summary>
    public class MasterDataTypeClass
    {
        private readonly string _filePath;

        public MasterDataTypeClass(AppDeclare appDeclare)
        {
            _filePath = GetFilePath(appDeclare);
        }

        /// <summary>
        /// Version folder name to production flag; empty when nothing has been received yet.
        /// </summary>
        public Dictionary<string, bool> GetDataTypes()
        {
            if (!File.Exists(_filePath))
            {
                return new Dictionary<string, bool>();
            }
            return JsonConvert.DeserializeObject<Dictionary<string, bool>>(File.ReadAllText(_filePath)) ?? new Dictionary<string, bool>();
        }

        /// <summary>
        /// True when some version folder is of the given type.
        /// </summary>
        public bool ContainsDataType(bool isProduction)
        {
            return GetDataTypes().ContainsValue(isProduction);
        }

        internal static string GetFilePath(AppDeclare appDeclare)
        {
            return Path.Combine(appDeclare.UserDataDirectory, "MasterDataTypes.json");
        }
    }
}
