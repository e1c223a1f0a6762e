using System;
using System.Collections.Generic;
using System.Configuration;
using System.Globalization;
using System.IO;
using System.Net;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace ST.Common
{
    /// <summary>
    /// The user's registration with the licence server. The state the server last gave is kept in
    /// the user data folder; every Try* call asks the server, whose address is the appSettings
    /// value LicenseServerUrl (this machine when unset). A refused or failed call changes nothing.
    /// </summary>
    public class LicenseManager : IDisposable
    {
        private const string DefaultServerUrl = "http://localhost:18639/";

        private static LicenseManager _current = null;

        private readonly AppDeclare _appDeclare;
        private readonly string _userConfigPath;
        private readonly string _proxyOptionPath;

        /// <summary>
        /// Loads the saved state; the first start records the first install date.
        /// </summary>
        public LicenseManager(AppDeclare appDeclare)
        {
            _appDeclare = appDeclare;
            _userConfigPath = Path.Combine(appDeclare.UserDataDirectory, "UserConfig.json");
            _proxyOptionPath = Path.Combine(appDeclare.UserDataDirectory, "ProxyOption.json");
            UserConfig = ReadFile<UserConfigData>(_userConfigPath);
            ProxyOptionArgs = ReadFile<ProductManageArgs.ProxyOptionAgrs>(_proxyOptionPath);
            if (UserConfig.FirstInstallDatetime.Length == 0)
            {
                UserConfig.FirstInstallDatetime = DateTime.Now.ToString("o", CultureInfo.InvariantCulture);
                SaveUserConfig();
            }
            _current = this;
        }

        #region State
        public UserConfigData UserConfig { get; private set; }

        public ProductManageArgs.ProxyOptionAgrs ProxyOptionArgs { get; private set; }

        public VersionUpdaterInfo latestVersionUpdaterInfo { get; private set; } = new VersionUpdaterInfo();

        /// <summary>
        /// The server has given this user a registration id.
        /// </summary>
        public bool IsRegist
        {
            get { return UserConfig.RegId.Length > 0; }
        }

        public bool IsApploved
        {
            get { return UserConfig.ApprovalFlg; }
        }

        /// <summary>
        /// A registration not yet approved runs as a trial, limited by the first install date.
        /// </summary>
        public bool IsTrial
        {
            get { return !IsApploved; }
        }

        /// <summary>
        /// The registration is for the region of this application.
        /// </summary>
        public bool CanUseAppEuro
        {
            get { return UserConfig.Region == AppDeclare.FirstRegions.Europe.ToString(); }
        }

        /// <summary>
        /// The user has entered a registration, sent or not yet sent.
        /// </summary>
        public bool IsNewUserEntry
        {
            get { return IsRegist || IsUnSentDataFlg; }
        }

        public bool IsUnSentDataFlg
        {
            get { return UserConfig.UnSentDataFlg; }
        }

        /// <summary>
        /// The expiration date, or DateTime.MinValue when there is none.
        /// </summary>
        public DateTime UseExpirationdate
        {
            get
            {
                DateTime date;
                return DateTime.TryParse(UserConfig.Expirationdate, out date) ? date : DateTime.MinValue;
            }
        }

        /// <summary>
        /// Days from today to the expiration date (negative when past).
        /// </summary>
        public int UsePeriodDaySub
        {
            get { return (UseExpirationdate.Date - DateTime.Now.Date).Days; }
        }

        /// <summary>
        /// There is an expiration date and it is not past.
        /// </summary>
        public bool IsUseExpiration
        {
            get { return UseExpirationdate != DateTime.MinValue && UsePeriodDaySub >= 0; }
        }

        /// <summary>
        /// Days left until the expiration date, or -1 when there is no usable period.
        /// </summary>
        public int UsePeriodDay
        {
            get { return IsUseExpiration ? UsePeriodDaySub : -1; }
        }

        public DateTime GetFirstInstallDatetime()
        {
            return DateTime.Parse(UserConfig.FirstInstallDatetime, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind);
        }

        public string GetRegionText()
        {
            return UserConfig.Region;
        }

        public void SetProxyOptArgsFile(ProductManageArgs.ProxyOptionAgrs proxyOption)
        {
            ProxyOptionArgs = proxyOption;
            WriteFile(_proxyOptionPath, proxyOption);
        }

        public void Dispose()
        {
            SaveUserConfig();
            if (_current == this)
            {
                _current = null;
            }
        }
        #endregion

        #region Server
        /// <summary>
        /// Sends the usage logs left in the user data folder; each one sent is deleted.
        /// </summary>
        public static void TryServerLogInfo()
        {
            LicenseManager manager = _current;
            if (manager == null)
            {
                return;
            }
            string logDir = Path.Combine(manager._appDeclare.UserDataDirectory, AppDeclare.Constants.AppUsageRecordLogDirectory);
            if (!Directory.Exists(logDir))
            {
                return;
            }
            foreach (string logFile in Directory.GetFiles(logDir, "*.json"))
            {
                string errorMessage;
                if (manager.CallServer("LogInfo", new { filename = Path.GetFileName(logFile), log = File.ReadAllText(logFile) }, new ProductManage(), out errorMessage) == null)
                {
                    return;
                }
                File.Delete(logFile);
            }
        }

        /// <summary>
        /// Asks the server for the user's current registration state and the update news.
        /// </summary>
        public static void TryServerUpdateInfomation()
        {
            LicenseManager manager = _current;
            if (manager == null)
            {
                return;
            }
            string errorMessage;
            JObject answer = manager.CallServer("UpdateInfomation", new { regid = manager.UserConfig.RegId }, new ProductManage(), out errorMessage);
            if (answer == null)
            {
                return;
            }
            JsonConvert.PopulateObject(answer["userconfig"].ToString(), manager.UserConfig);
            manager.SaveUserConfig();
            File.WriteAllText(UpdateInfoClass.GetFilePath(manager._appDeclare), answer["updateinfo"].ToString());
        }

        /// <summary>
        /// Sends the installed versions and receives the updates to offer and the master data types.
        /// </summary>
        public void TryServerLicenseVersion()
        {
            string versionFile = VersionInfoClass.GetFilePath(_appDeclare);
            string versions = File.Exists(versionFile) ? File.ReadAllText(versionFile) : "[]";
            string errorMessage;
            JObject answer = CallServer("LicenseVersion", new { regid = UserConfig.RegId, versions = JToken.Parse(versions) }, new ProductManage(), out errorMessage);
            if (answer == null)
            {
                return;
            }
            latestVersionUpdaterInfo = answer["latestVersionUpdaterInfo"].ToObject<VersionUpdaterInfo>();
            File.WriteAllText(MasterDataTypeClass.GetFilePath(_appDeclare), answer["datatypes"].ToString());
        }

        /// <summary>
        /// Sends a limit override request; on acceptance the server's request id is set on it.
        /// </summary>
        public void TryOverrideRequest(ref string errorMessage, ProductManage productManage, ProductManage.OverrideRequestData request)
        {
            JObject answer = CallServer("OverrideRequest", request, productManage, out errorMessage);
            if (answer != null)
            {
                request.requestid = (string)answer["requestid"];
            }
        }

        /// <summary>
        /// Asks for the answer to a limit override request and fills it into data.
        /// </summary>
        public void TryOverrideResponse(ref string errorMessage, ProductManage productManage, ProductManage.OverrideResponseData data)
        {
            JObject answer = CallServer("OverrideResponse", data, productManage, out errorMessage);
            if (answer != null)
            {
                JsonConvert.PopulateObject(answer["response"].ToString(), data);
            }
        }

        /// <summary>
        /// Sends the user's registration; on acceptance the server's answer becomes the saved registration.
        /// </summary>
        public void TryServerUserRegist(ref string errorMessage, ProductManage productManage, object registData)
        {
            JObject answer = CallServer("UserRegist", registData, productManage, out errorMessage);
            if (answer != null)
            {
                JsonConvert.PopulateObject(answer["userconfig"].ToString(), UserConfig);
                SaveUserConfig();
            }
        }

        /// <summary>
        /// Returns the server's answer when it accepts ({"result":"OK",...}); otherwise null with
        /// the reason in errorMessage.
        /// </summary>
        private JObject CallServer(string apiName, object inData, ProductManage productManage, out string errorMessage)
        {
            errorMessage = "";
            string text;
            try
            {
                text = productManage.Send(ServerUrl, apiName, inData, CreateProxy());
            }
            catch (WebException ex)
            {
                errorMessage = RefusalMessage(ex);
                return null;
            }
            catch (UriFormatException ex)
            {
                errorMessage = ex.Message;
                return null;
            }
            JObject answer = JObject.Parse(text);
            if ((string)answer["result"] == "OK")
            {
                return answer;
            }
            errorMessage = (string)answer["message"] ?? "The licence server refused the request.";
            return null;
        }

        private static string RefusalMessage(WebException ex)
        {
            if (ex.Response == null)
            {
                return ex.Message;
            }
            using (StreamReader reader = new StreamReader(ex.Response.GetResponseStream()))
            {
                string body = reader.ReadToEnd();
                try
                {
                    return (string)JObject.Parse(body)["message"] ?? ex.Message;
                }
                catch (JsonException)
                {
                    return ex.Message;
                }
            }
        }

        private static string ServerUrl
        {
            get { return ConfigurationManager.AppSettings["LicenseServerUrl"] ?? DefaultServerUrl; }
        }

        /// <summary>
        /// No proxy, the system proxy, or the proxy set by the user.
        /// </summary>
        private IWebProxy CreateProxy()
        {
            if (!ProxyOptionArgs.ProxyUse)
            {
                return null;
            }
            if (ProxyOptionArgs.ProxyFromSystemProperty)
            {
                return WebRequest.GetSystemWebProxy();
            }
            WebProxy proxy = new WebProxy(ProxyOptionArgs.ProxyAddress);
            if (ProxyOptionArgs.ProxyUserID.Length > 0)
            {
                proxy.Credentials = new NetworkCredential(ProxyOptionArgs.ProxyUserID, ProxyOptionArgs.ProxyUserPassWord);
            }
            return proxy;
        }
        #endregion

        #region Files
        private void SaveUserConfig()
        {
            WriteFile(_userConfigPath, UserConfig);
        }

        private static T ReadFile<T>(string path) where T : new()
        {
            if (!File.Exists(path))
            {
                return new T();
            }
            return JsonConvert.DeserializeObject<T>(File.ReadAllText(path)) ?? new T();
        }

        private static void WriteFile(string path, object data)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(path));
            File.WriteAllText(path, JsonConvert.SerializeObject(data, Formatting.Indented));
        }
        #endregion

        /// <summary>
        /// The registration as the server last gave it.
        /// </summary>
        public class UserConfigData
        {
            public string RegId { get; set; } = "";
            public string FName { get; set; } = "";
            public string LName { get; set; } = "";
            public string Region { get; set; } = "";
            public AppDeclare.OperationModes Authority { get; set; }
            public int DataStatusFlg { get; set; }
            public int TestDataFlg { get; set; }
            public string Expirationdate { get; set; } = "";
            public bool ApprovalFlg { get; set; }
            public bool ReappliedFlag { get; set; }
            public bool WaitForResultFlg { get; set; }
            public bool UnSentDataFlg { get; set; }
            public string FirstInstallDatetime { get; set; } = "";
        }

        /// <summary>
        /// Files the server offers for update.
        /// </summary>
        public class VersionUpdaterInfo
        {
            public List<string> applications { get; set; } = new List<string>();
            public List<string> masterfiles { get; set; } = new List<string>();
            public List<string> distfiles { get; set; } = new List<string>();
        }
    }
}
