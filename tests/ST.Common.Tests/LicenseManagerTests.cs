/*
 * Tests for LicenseManager, each run inside a fresh UserFolder so the manager reads and writes its
 * user data under a temporary home. They cover a first start against a server that refuses every
 * call, a server that cannot be reached, settings that must survive into a second manager,
 * expiration dates and a registration for another region. Each test disposes its manager before
 * the folder is deleted.
 */
using System;
using System.IO;
using LicenseServer;
using Xunit;

namespace ST.Common.Tests
{
    /// <summary>
    /// Classes in the same xunit collection never run in parallel, which matters because UserFolder
    /// changes process-wide environment variables.
    /// </summary>
    [Collection("user folder")]
    public class LicenseManagerTests
    {
        /// <summary>
        /// Every test builds its manager from this Tubing declaration.
        /// </summary>
        private static AppDeclare Tubing()
        {
            return new AppDeclare(AppDeclare.Applications.Tubing);
        }

        [Fact]
        public void FirstStartIsNotRegisteredAndTheServerRefusesEveryCall()
        {
            using (var folder = new UserFolder())
            using (var server = new RefusingLicenseServer())
            {
                var manager = new LicenseManager(Tubing());
                string logDir = Path.Combine(folder.UserDatas, "AppUsageRecordLog");
                Directory.CreateDirectory(logDir);
                // An empty usage record is placed in the log folder first, and the refused log
                // upload must leave it where it is.
                File.WriteAllText(Path.Combine(logDir, "1.json"), "{}");

                LicenseManager.TryServerLogInfo();
                LicenseManager.TryServerUpdateInfomation();
                manager.TryServerLicenseVersion();
                string error = "";
                var request = new ProductManage.OverrideRequestData("Europe", manager.UserConfig.RegId);
                manager.TryOverrideRequest(ref error, new ProductManage(), request);

                // Root.Run sends such a user to registration, then ends with E0001M0012 (Code:002).
                Assert.False(manager.IsNewUserEntry);
                Assert.False(manager.IsRegist);
                Assert.False(manager.IsUseExpiration);
                Assert.Equal(-1, manager.UsePeriodDay);
                // Each of the four server calls above is expected to reach the refusing server
                // exactly once.
                Assert.Equal(4, server.RequestCount);
                Assert.Equal(RefusingLicenseServer.RefusalMessage, error);
                Assert.Equal("", request.requestid);
                Assert.Empty(manager.latestVersionUpdaterInfo.applications);
                Assert.True(File.Exists(Path.Combine(logDir, "1.json")));
                manager.Dispose();
            }
        }

        [Fact]
        public void UnreachableServerGivesAnErrorAndNoAnswer()
        {
            // No server is started here, so the override response cannot get through.
            using (new UserFolder())
            {
                var manager = new LicenseManager(Tubing());
                string error = "";
                var data = new ProductManage.OverrideResponseData("Europe", "", "1");
                manager.TryOverrideResponse(ref error, new ProductManage(), data);
                Assert.NotEqual("", error);
                // Answer is expected to stay at 0 when no reply arrives.
                Assert.Equal(0, (int)data.Answer);
                manager.Dispose();
            }
        }

        [Fact]
        public void FirstInstallDateAndProxySettingsAreKeptInTheUserFolder()
        {
            using (var folder = new UserFolder())
            {
                var first = new LicenseManager(Tubing());
                DateTime installed = first.GetFirstInstallDatetime();
                first.SetProxyOptArgsFile(new ProductManageArgs.ProxyOptionAgrs { ProxyUse = true, ProxyAddress = "http://proxy:8080" });
                // The first manager is disposed before the second is built, so the second must
                // read what the first kept in the user folder.
                first.Dispose();

                var second = new LicenseManager(Tubing());
                Assert.Equal(installed, second.GetFirstInstallDatetime());
                Assert.True(second.ProxyOptionArgs.ProxyUse);
                Assert.Equal("http://proxy:8080", second.ProxyOptionArgs.ProxyAddress);
                Assert.True(File.Exists(Path.Combine(folder.UserDatas, "UserConfig.json")));
                second.Dispose();
            }
        }

        [Theory]
        [InlineData(-1, -1, false)]
        [InlineData(0, 0, true)]
        [InlineData(30, 30, true)]
        public void ExpirationDateDecidesThePeriodLeft(int daysFromToday, int periodDay, bool usable)
        {
            using (new UserFolder())
            {
                var manager = new LicenseManager(Tubing());
                // Setting the expiration text on the configuration is enough for the period
                // properties to follow it.
                manager.UserConfig.Expirationdate = DateTime.Now.Date.AddDays(daysFromToday).ToString("yyyy/MM/dd");
                Assert.Equal(periodDay, manager.UsePeriodDay);
                Assert.Equal(usable, manager.IsUseExpiration);
                Assert.Equal(daysFromToday, manager.UsePeriodDaySub);
                manager.Dispose();
            }
        }

        [Fact]
        public void RegistrationForAnotherRegionCannotUseThisApplication()
        {
            using (new UserFolder())
            {
                var manager = new LicenseManager(Tubing());
                manager.UserConfig.RegId = "1";
                manager.UserConfig.Region = "USA";
                // An approved registration for USA is expected to be neither a trial nor allowed
                // to use this application in Europe.
                manager.UserConfig.ApprovalFlg = true;
                Assert.False(manager.IsTrial || manager.CanUseAppEuro);
                Assert.Equal("USA", manager.GetRegionText());
                manager.Dispose();
            }
        }
    }
}
