using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace ST.Common
{
    /// <summary>
    /// Names, kinds and user data folders of the selection tool applications. The user data lives
    /// under LocalApplicationData\CompanyName\ApplicationSeriesName\UserDataDirectory.
    /// </summary>
    public class AppDeclare
    {
        public enum Applications
        {
            Tubing,
            TC_PrintDatas
        }

        public enum Brands
        {
            Solvimex = 1,
            Carrier = 3
        }

        /// <summary>
        /// Member names are folder, registry and mutex names, so renaming one moves its data.
        /// </summary>
        public enum FirstRegions
        {
            Europe = 1,
            Japan,
            MiddleEast,
            Russia,
            SEAsia,
            UK,
            USA,
            BelnedexJpTh,
            jpn
        }

        public enum OperationModes
        {
            Simple,
            Pro,
            Limited,
            OnlyQuotation,
            Debug,
            MasterMaintenance
        }

        public enum downloadfilekinds
        {
            Application,
            MasterFiles
        }

        public class Constants
        {
            public static readonly string CompanyName = "Contoso Climate";
            public static readonly string ApplicationSeriesName = "SelectionTool";
            public static readonly string MasterDataDirectory = "MasterDatas";
            public static readonly string UserDataDirectory = "UserDatas";
            public static readonly string PictureDirectory = "Pictures";
            public static readonly string AppUsageRecordLogDirectory = "AppUsageRecordLog";
        }

        /// <summary>
        /// The tubing application keeps its settings in the Europe folder, the same folder that
        /// holds languageT.xlsx; master data is always read from the jpn folder.
        /// </summary>
        private const FirstRegions ApplicationRegion = FirstRegions.Europe;
        private const FirstRegions MasterDataRegion = FirstRegions.jpn;
        private const string PrintDataDirectory = "PrintDatas";

        private readonly Applications _application;

        public AppDeclare(Applications application)
        {
            _application = application;
        }

        public string ApplicationConfigFileName
        {
            get { return "ApplicationConfig.xml"; }
        }

        public string UserDataDirectory
        {
            get { return UserDataRootPath; }
        }

        public string UserRegionDataDirectory
        {
            get
            {
                if (_application == Applications.TC_PrintDatas)
                {
                    return Path.Combine(UserDataRootPath, PrintDataDirectory);
                }
                return Path.Combine(UserDataRootPath, ApplicationRegion.ToString());
            }
        }

        public string MasterRegionDataRootPath
        {
            get { return Path.Combine(UserDataRootPath, MasterDataRegion.ToString(), Constants.MasterDataDirectory); }
        }

        /// <summary>
        /// Lower-case hex MD5 of the UTF-8 bytes of the text.
        /// </summary>
        public string getMD5(string text)
        {
            using (MD5 md5 = MD5.Create())
            {
                byte[] hash = md5.ComputeHash(Encoding.UTF8.GetBytes(text));
                StringBuilder sb = new StringBuilder();
                foreach (byte b in hash)
                {
                    sb.Append(b.ToString("x2"));
                }
                return sb.ToString();
            }
        }

        private static string UserDataRootPath
        {
            get
            {
                return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData),
                    Constants.CompanyName, Constants.ApplicationSeriesName, Constants.UserDataDirectory);
            }
        }

        #region Upgrade of the data shipped beside the application
        /// <summary>
        /// Copies startupPath\UserDatas\Europe (languageT.xlsx) into the user's Europe folder, where
        /// the language resources are read.
        /// </summary>
        public static void UpgradeLanguageFile(string startupPath)
        {
            UpgradeFiles(startupPath, ApplicationRegion.ToString());
        }

        /// <summary>
        /// Copies the shipped master data version folders into the user's jpn\MasterDatas folder.
        /// </summary>
        public static void UpgradeMasterDataFile(string startupPath)
        {
            UpgradeFiles(startupPath, Path.Combine(MasterDataRegion.ToString(), Constants.MasterDataDirectory));
        }

        /// <summary>
        /// Copies the shipped picture tree into the user's Pictures folder.
        /// </summary>
        public static void UpgradePictureFile(string startupPath)
        {
            UpgradeFiles(startupPath, Constants.PictureDirectory);
        }

        /// <summary>
        /// Copies every file under startupPath\UserDatas\subPath to the same place in the user's
        /// data folder when it is missing there or older than the shipped one.
        /// </summary>
        private static void UpgradeFiles(string startupPath, string subPath)
        {
            string sourceDir = Path.Combine(startupPath, Constants.UserDataDirectory, subPath);
            if (!Directory.Exists(sourceDir))
            {
                return;
            }
            string destDir = Path.Combine(UserDataRootPath, subPath);
            foreach (string sourceFile in Directory.GetFiles(sourceDir, "*", SearchOption.AllDirectories))
            {
                string destFile = Path.Combine(destDir, sourceFile.Substring(sourceDir.Length).TrimStart(Path.DirectorySeparatorChar));
                DateTime sourceTime = File.GetLastWriteTimeUtc(sourceFile);
                if (File.Exists(destFile) && File.GetLastWriteTimeUtc(destFile) >= sourceTime)
                {
                    continue;
                }
                Directory.CreateDirectory(Path.GetDirectoryName(destFile));
                File.Copy(sourceFile, destFile, true);
                File.SetLastWriteTimeUtc(destFile, sourceTime);
            }
        }
        #endregion
    }
}
