/*
 * Tests AppDeclare's data paths, the copying of shipped data into the user data folder, and the
 * version info file, each inside a UserFolder that supplies Root and UserDatas for the test.
 */
using System;
using System.IO;
using Xunit;

namespace ST.Common.Tests
{
    /// <summary>
    /// Tests that share this xUnit collection never run in parallel, as they all work in the same
    /// user folder.
    /// </summary>
    [Collection("user folder")]
    public class AppDeclareTests
    {
        [Fact]
        public void FoldersAreWhereTheReadersLook()
        {
            using (var folder = new UserFolder())
            {
                var tubing = new AppDeclare(AppDeclare.Applications.Tubing);
                Assert.Equal(folder.UserDatas, tubing.UserDataDirectory);
                Assert.Equal(Path.Combine(folder.UserDatas, "Europe"), tubing.UserRegionDataDirectory);
                // Master data lives under jpn/MasterDatas, not under the Europe region folder.
                Assert.Equal(Path.Combine(folder.UserDatas, "jpn", "MasterDatas"), tubing.MasterRegionDataRootPath);
                Assert.Equal(Path.Combine(folder.UserDatas, "PrintDatas"),
                    new AppDeclare(AppDeclare.Applications.TC_PrintDatas).UserRegionDataDirectory);
                // The expected string is the MD5 digest of "abc" in lower-case hex.
                Assert.Equal("900150983cd24fb0d6963f7d28e17f72", tubing.getMD5("abc"));
            }
        }

        [Fact]
        public void UpgradeCopiesShippedDataWhereMissingOrOlder()
        {
            using (var folder = new UserFolder())
            {
                // Shipped data lies under Root/app/UserDatas, and the startup path given to the
                // upgrades is Root/app.
                string shipped = Path.Combine(folder.Root, "app", "UserDatas");
                string language = Write(Path.Combine(shipped, "Europe", "languageT.xlsx"), "lang");
                Write(Path.Combine(shipped, "jpn", "MasterDatas", "1.0.0", "00_Region_Model.XML"), "<Root/>");
                Write(Path.Combine(shipped, "Pictures", "IndoorUnits", "a.png"), "png");
                string userLanguage = Write(Path.Combine(folder.UserDatas, "Europe", "languageT.xlsx"), "old");
                // The user's language file is one day older than the shipped one, so the upgrade
                // must replace it.
                File.SetLastWriteTimeUtc(userLanguage, File.GetLastWriteTimeUtc(language).AddDays(-1));
                string userPicture = Write(Path.Combine(folder.UserDatas, "Pictures", "IndoorUnits", "a.png"), "mine");
                // The user's picture is dated a day ahead, so it counts as newer and must be kept;
                // the master file has no user copy, so it must be copied.
                File.SetLastWriteTimeUtc(userPicture, DateTime.UtcNow.AddDays(1));

                string startup = Path.Combine(folder.Root, "app");
                AppDeclare.UpgradeLanguageFile(startup);
                AppDeclare.UpgradeMasterDataFile(startup);
                AppDeclare.UpgradePictureFile(startup);

                Assert.Equal("lang", File.ReadAllText(userLanguage));
                Assert.Equal("<Root/>", File.ReadAllText(Path.Combine(folder.UserDatas, "jpn", "MasterDatas", "1.0.0", "00_Region_Model.XML")));
                Assert.Equal("mine", File.ReadAllText(userPicture));
            }
        }

        [Fact]
        public void VersionInfoFileKeepsTheOtherKinds()
        {
            using (new UserFolder())
            {
                var appDeclare = new AppDeclare(AppDeclare.Applications.Tubing);
                var first = new VersionInfoClass(appDeclare);
                first.SetVersion(AppDeclare.downloadfilekinds.Application, 2, "Default", "1.2.3");
                first.SetVersion(AppDeclare.downloadfilekinds.MasterFiles, 2, "Default", "1.0.0");
                string path = "";
                // path goes in empty and comes back as the written file's path, which the second
                // instance then reuses.
                first.SetVersionInfoFile(ref path);
                var second = new VersionInfoClass(appDeclare);
                // The second instance sets only MasterFiles, so the file must keep Application
                // 1.2.3 and replace 1.0.0 with 1.1.0.
                second.SetVersion(AppDeclare.downloadfilekinds.MasterFiles, 2, "Default", "1.1.0");
                second.SetVersionInfoFile(ref path);

                string text = File.ReadAllText(path);
                Assert.Contains("1.2.3", text);
                Assert.Contains("1.1.0", text);
                Assert.DoesNotContain("1.0.0", text);
                // In a user folder with no update data, LoadData returns an empty result and
                // ContainsDataType(false) is false.
                Assert.Empty(new UpdateInfoClass(appDeclare).LoadData());
                Assert.False(new MasterDataTypeClass(appDeclare).ContainsDataType(false));
            }
        }

        /// <summary>
        /// Creates any missing folders first, then returns the path so callers can change the
        /// file's timestamps.
        /// </summary>
        private static string Write(string path, string text)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(path));
            File.WriteAllText(path, text);
            return path;
        }
    }
}
