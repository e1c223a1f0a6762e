/*
 * Collects hardware and OS details from WMI, the environment and the primary screen, and caches
 * one device record in the static LD property. Creating the single Instance runs GetDevice first
 * and then starts a background loop. The loop only starts when LD already exists, so that order
 * matters. Every three minutes the loop re-reads free memory. When free memory has dropped, it
 * stores the new value and posts a health-log entry built from LD and the current user. The other
 * public methods each run their own WMI query, DNS lookup, ARP call or web request, and do not
 * touch the cache.
 */
using System;
using System.Linq;
using System.Text;
using System.Management;
using System.Net;
using System.Runtime.InteropServices;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using Framework.Logging;
using ST.Common.WebApi;
using ST.Models;
using ST.Models.Api;
using ST.Models.LogModels;

namespace ST.Common.ToolsHelper
{
	public class MachineInfoHelper
	{
		/// <summary>
		/// Created on first use of the type, and construction itself queries WMI and starts the
		/// background loop, so touching Instance has those effects.
		/// </summary>
		public static readonly MachineInfoHelper Instance = new MachineInfoHelper();

		[DllImport("Iphlpapi.dll")]
		private static extern int SendARP(Int32 dest, Int32 host, ref Int64 mac, ref Int32 length);
		[DllImport("Ws2_32.dll")]
		private static extern Int32 inet_addr(string ip);
		/// <summary>
		/// Interval of the update loop in milliseconds: 180000 ms is three minutes.
		/// </summary>
		private readonly int r_sleepTime = 180000;
		private MachineInfoHelper()
		{
			// Must run before StartUpdateDevicdeInfo, which returns without starting the loop
			// while LD is still null.
			GetDevice();
			StartUpdateDevicdeInfo();
		}
		/// <summary>
		/// 设备信息
		/// </summary>
		public static Log_Device LD { get; set; }
		/// <summary>
		/// 获取设备信息
		/// </summary>
		/// <returns></returns>
		public Log_Device GetDevice()
		{
			try
			{
				// Once built, the cached record is returned as is; afterwards only the update loop
				// changes it, and only its usableMemory field.
				if (LD != null)
				{
					return LD;
				}
				var memory = GetAvailablePhysicalMemory();
				// LD is assigned before its fields are filled, so if a later step throws, the
				// partly filled record stays cached. The catch then returns that record, and every
				// later call returns it too.
				LD = new Log_Device();
				LD.platform = "Windows";
				LD.systemVersion = GetSystemName() + " " + System.Environment.OSVersion.VersionString;
				LD.currentVersion = LD.version = GlobalUser.VER;
				// Joins the total from GetPhysicalMemory and the free-memory text into one display
				// string; usableMemory keeps the bare figure so the loop can parse and compare it.
				LD.maxMemory = GetPhysicalMemory() + "GB物理内存:" + memory + "KB";
				LD.usableMemory = memory;
				LD.buildNumber = GetCPUName() ?? "";
				// Read from WPF SystemParameters, so only the primary screen's size is recorded.
				LD.width = SystemParameters.PrimaryScreenWidth.ToString();
				LD.height = SystemParameters.PrimaryScreenHeight.ToString();
				return LD;
			}
			catch (Exception e)
			{
				Log4NetHelper.Error("获取设备信息失败：", e);
				return LD ?? new Log_Device();
			}
		}
		/// <summary>
		/// 获取主板的信息
		/// </summary>
		/// <returns></returns>
		private string GetBaseBoardInfo()
		{
			try
			{
				var str1 = string.Empty;
				var str2 = string.Empty;
				var str3 = string.Empty;
				// The manufacturer comes from the first board instance, while the serial number
				// and product come from the last one. Each block is guarded separately, so a
				// failure blanks only the parts it had not yet read.
				ManagementObjectSearcher query_Memory = new ManagementObjectSearcher("select * from Win32_BaseBoard");
				ManagementObjectCollection PhysicalMem = query_Memory.Get();
				try
				{
					var o = PhysicalMem.GetEnumerator();
					// On an empty collection Current throws, and str1 stays empty.
					o.MoveNext();
					ManagementBaseObject mbo = o.Current;
					str1 = mbo.GetPropertyValue("Manufacturer").ToString();
				}
				catch { }
				try
				{
					foreach (ManagementObject mo in PhysicalMem)
					{
						str2 = mo["SerialNumber"].ToString();
						str3 = mo["Product"].ToString();
					}
				}
				catch { }
				// Result has the form manufacturer-serial-product, e.g. "A-123-B", or "A--" when
				// the second block failed on its first item.
				return str1 + "-" + str2 + "-" + str3;
			}
			catch
			{
				return string.Empty;
			}
		}
		private void StartUpdateDevicdeInfo()
		{
			// Without a record there is nothing to compare against, so no loop is started; the
			// check inside the loop covers LD being set to null later through its public setter.
			if (LD == null)
			{
				return;
			}
			Task.Factory.StartNew(() =>
			{
				// Runs for the life of the process on a task-pool thread, and nothing in this
				// class stops it.
				while (true)
				{
					Thread.Sleep(r_sleepTime);
					if (LD == null)
					{
						continue;
					}
					var memory = GetAvailablePhysicalMemory();
					double oldMemory;
					// A value that fails to parse becomes 0, so an unparsable new reading counts
					// as lower than any positive stored value and triggers a send.
					double.TryParse(LD.usableMemory, out oldMemory);
					double currentMemory;
					double.TryParse(memory, out currentMemory);
					// Only a drop is reported. With stored "2048.5", a new "1900" updates LD and
					// posts. A new "2100" is skipped and LD keeps "2048.5", so later comparisons
					// are always against the lowest value seen.
					if (currentMemory >= oldMemory)
					{
						continue;
					}
					LD.usableMemory = memory;
					var log = new ST.Models.Api.Log_Data
					{
						log_desc = Log_Type.HealthCheck.ToString(),
						log_text = JsonHelper.ToJsonItem(GlobalUser.USER),
						log_device = JsonHelper.ToJson(GlobalUser.MACHINEINFO.GetDevice())
					};
					// This is the local time of the Unix epoch; subtracting it from DateTime.Now
					// gives milliseconds since the epoch. The value is sent as the text of a
					// double, which can include a fractional part.
					var offset = TimeZone.CurrentTimeZone.ToLocalTime(new DateTime(1970, 1, 1, 0, 0, 0, 0));
					var timestamp = DateTime.Now;
					var timestamp1 = (timestamp - offset).TotalMilliseconds.ToString();
					var logApi = new LogApiModel();
					logApi.headers = new headersModel();
					logApi.headers.traceId = Guid.NewGuid().ToString();
					logApi.headers.type = "health-log";
					logApi.headers.application = GlobalUser.VER;
					logApi.headers.userId = GlobalUser.USER?.UserId.ToString();
					logApi.headers.url = string.Empty;
					logApi.headers.timestamp = timestamp1;
					logApi.body = JsonHelper.ToJson(log);
					// Sent synchronously on the loop thread, and nothing in the loop catches an
					// exception here; if one is thrown, the task ends and no further checks run.
					WebApiProxy.LogLinkServer(JsonHelper.ToJson(logApi));
				}
			});
		}
		/// <summary>
		/// 获取当前主机IP地址
		/// </summary>
		/// <returns></returns>
		public string[] GetLocalIpAddress()
		{
			// Returns every address DNS lists for the local host name, IPv4 and IPv6 alike, in the
			// order DNS gives them; lookup exceptions reach the caller.
			string HostName = Dns.GetHostName(); //得到主机名
			IPAddress[] ipEntry = Dns.GetHostAddresses(HostName);
			var ipAddress = new string[ipEntry.Length];
			for (int i = 0; i < ipEntry.Length; i++)
				ipAddress[i] = ipEntry[i].ToString();
			return ipAddress;
		}
		/// <summary>
		/// 获取本机的外网IP地址
		/// </summary>
		/// <returns></returns>
		public string[] GetExtenalIpAddress()
		{
			// These defaults are returned when the page is empty or lacks the expected markers,
			// because Substring then throws and the catch leaves them untouched.
			var result = new string[] { "0.0.0.0", "" };
			var address = @"http://1212.ip138.com/ic.asp";//待获取外网IP的API
			var htmlCode = GetWebStr(address);
			try
			{
				int start = htmlCode.IndexOf("[") + 1;
				int end = htmlCode.IndexOf("]");
				result[0] = htmlCode.Substring(start, end - start);
				start = end + 2;
				end = htmlCode.IndexOf("<", start);
				result[1] = htmlCode.Substring(start, end - start);
			}
			catch (Exception) { }
			return result;
		}

		/// <summary>
		/// 获取网页源码
		/// </summary>
		/// <param name="address">网站Uri</param>
		/// <returns>网页源码</returns>
		public string GetWebStr(string address)
		{
			// Any download failure yields an empty string, which callers cannot tell apart from an
			// empty page.
			string _code = "";
			try
			{
				//建立WebClient 对象
				WebClient myWebClient = new WebClient();
				//设置编码
				myWebClient.Encoding = Encoding.Default;
				_code = myWebClient.DownloadString(address); //如果获取网站页面采用的是GB2312，则使用这句            
				myWebClient.Dispose();
			}
			catch (System.Exception) { }
			return _code;
		}
		/// <summary>
		/// 获取本机的MAC地址
		/// </summary>
		/// <returns>本机MAC地址</returns>
		public string GetLocalMac()
		{
			// Keeps the MAC of the last adapter whose IPEnabled is true, and returns null when
			// none is enabled; WMI errors are not caught.
			string str = null;
			ManagementObjectSearcher query = new ManagementObjectSearcher("select * from Win32_NetworkAdapterConfiguration");
			ManagementObjectCollection queryCol = query.Get();
			foreach (ManagementObject mo in queryCol)
			{
				if (mo["IPEnabled"].ToString() == "True")
					str = mo["MacAddress"].ToString();
			}
			return str;
		}
		/// <summary>
		/// 通过IP地址获取该用户的MAC地址
		/// </summary>
		/// <param name="ip">IP地址</param>
		/// <returns>mac地址，若失败则为空值</returns>    
		public string GetMacAddress(string ip)
		{
			// inet_addr turns the dotted address into the integer form SendARP takes.
			Int32 RemoteIP = inet_addr(ip);
			Int32 src_ip = inet_addr("0.0.0.0");
			Int64 MacAddr = 0;
			Int32 PhyAddrLen = 6;
			try
			{
				// The return code is not checked. If the call fills nothing, MacAddr stays 0 and
				// the method returns "0". The hex text has no separators and no leading zeros.
				int Res = SendARP(RemoteIP, 0, ref MacAddr, ref PhyAddrLen);
				return Convert.ToString(MacAddr, 16);
			}
			catch (Exception err)
			{
				// Only managed exceptions, such as a failure to load the native library, reach
				// here; the caller then gets an empty string.
				Console.WriteLine("Poor PC, this function not enabled ==>{0}", err.Message);
			}
			return "";
		}
		#region [ Device Information ]
		/// <summary>
		/// 获取BIOS序列号
		/// </summary>
		/// <returns></returns>
		public string GetBIOSSerialNumber()
		{
			try
			{
				// Each instance overwrites str, so the last BIOS entry wins; any error, including
				// a null serial number, returns an empty string.
				ManagementObjectSearcher searcher = new ManagementObjectSearcher("SELECT * FROM Win32_BIOS");
				string str = "";
				foreach (ManagementObject share in searcher.Get())
				{
					str = share["SerialNumber"].ToString().Trim();
				}
				return str;
			}
			catch
			{
				return "";
			}
		}
		/// <summary>
		/// 获取CPU序列号
		/// </summary>
		/// <returns></returns>
		public string GetCPUSerialNumber()
		{
			try
			{
				// Same last-wins pattern over the processors, reading ProcessorID.
				ManagementClass share = new ManagementClass("Win32_Processor");
				string str = "";
				foreach (ManagementObject searcher in share.GetInstances())
				{
					str = searcher["ProcessorID"].ToString().Trim();
				}
				return str;
			}
			catch
			{
				return "";
			}
		}
		/// <summary>
		/// 获取硬盘序列号
		/// </summary>
		/// <returns></returns>
		public string GetHardDiskSerialNumber()
		{
			try
			{
				ManagementObjectSearcher searcher = new ManagementObjectSearcher("SELECT * FROM Win32_PhysicalMedia");
				string str = "";
				// Stops after the first physical medium, so only its serial number is returned.
				foreach (ManagementObject share in searcher.Get())
				{
					str = share["SerialNumber"].ToString().Trim();
					break;
				}
				return str;
			}
			catch
			{
				return "";
			}
		}
		/// <summary>
		/// 获取网卡MAC地址
		/// </summary>
		/// <returns></returns>
		public string GetNetCardMACAddress()
		{
			try
			{
				ManagementObjectSearcher mos = new ManagementObjectSearcher("SELECT * FROM Win32_NetworkAdapterConfiguration");
				string str = "";
				// No IPEnabled filter is applied, so the last adapter's value is returned. An
				// adapter without a MAC makes ToString throw, and the method then returns an empty
				// string.
				foreach (ManagementObject mo in mos.Get())
				{
					str = mo["MacAddress"].ToString().Trim();
				}
				return str;
			}
			catch
			{
				return "";
			}
		}

		/// <summary>
		/// 获取CPU ID
		/// </summary>
		/// <returns>CPU ID</returns>
		public string GetCPUID()
		{
			string str = "";
			// Returns the last processor's ProcessorId; WMI errors propagate to the caller.
			ManagementClass share = new ManagementClass("Win32_Processor");
			ManagementObjectCollection shareInfo = share.GetInstances();
			foreach (ManagementObject queryObj in shareInfo)
			{
				str = queryObj.Properties["ProcessorId"].Value.ToString();
			}
			shareInfo.Dispose();
			share.Dispose();
			return str;
		}
		/// <summary>
		/// 获取硬盘ID
		/// </summary>
		/// <returns>硬盘ID</returns>
		public string GetDiskSerialNumber()
		{
			string str = "";
			ManagementClass share = new ManagementClass("Win32_DiskDrive");
			ManagementObjectCollection shareInfo = share.GetInstances();
			// Only the first drive is read, and a null serial number comes back as null through
			// the cast.
			foreach (ManagementObject queryObj in shareInfo)
			{
				str = (string)queryObj.Properties["SerialNumber"].Value;
				break;
			}
			shareInfo.Dispose();
			share.Dispose();
			return str;
		}
		/// <summary>
		/// 获取MAC地址
		/// </summary>
		/// <returns>MAC地址</returns>
		public string GetMacAddress()
		{
			string str = "";
			ManagementClass share = new ManagementClass("Win32_NetworkAdapterConfiguration");
			ManagementObjectCollection shareInfo = share.GetInstances();
			foreach (ManagementObject queryObj in shareInfo)
			{
				// Stops at the first IP-enabled adapter, whereas GetLocalMac keeps the last one,
				// so the two can differ on machines with several adapters.
				if ((bool)queryObj["IpEnabled"] == true)
				{
					str = queryObj["MacAddress"].ToString();
					break;
				}
			}
			shareInfo.Dispose();
			share.Dispose();
			return str;
		}

		/// <summary>
		/// 获取IP地址
		/// </summary>
		/// <returns>IP地址</returns>
		public string GetIPAddress()
		{
			string str = "";
			ManagementClass share = new ManagementClass("Win32_NetworkAdapterConfiguration");
			ManagementObjectCollection shareInfo = share.GetInstances();
			foreach (ManagementObject queryObj in shareInfo)
			{
				if ((bool)queryObj["IpEnabled"] == true)
				{
					// Only the first entry of the first IP-enabled adapter's address array is
					// returned.
					Array iPAddress = (Array)queryObj.Properties["IpAddress"].Value;
					str = iPAddress.GetValue(0).ToString();
					break;
				}
			}
			shareInfo.Dispose();
			share.Dispose();
			return str;
		}

		/// <summary>
		/// 操作系统的登录用户名
		/// </summary>
		/// <returns>登录用户名</returns>
		public string GetUserName()
		{
			return System.Environment.UserName;
		}

		/// <summary>
		/// 计算机名
		/// </summary>
		/// <returns>计算机名</returns>
		public string GetComputerName()
		{
			return System.Environment.MachineName;
		}

		/// <summary>
		/// PC类型
		/// </summary>
		/// <returns>PC类型</returns>
		public string GetSystemType()
		{
			string str = "";
			ManagementClass share = new ManagementClass("Win32_ComputerSystem");
			ManagementObjectCollection shareInfo = share.GetInstances();

			foreach (ManagementObject queryObj in shareInfo)
			{
				// The last instance's SystemType wins; errors are not caught.
				str = queryObj["SystemType"].ToString();
			}
			shareInfo.Dispose();
			share.Dispose();
			return str;
		}

		/// <summary>
		/// 操作系统名称
		/// </summary>
		/// <returns>操作系统名称</returns>
		public string GetSystemName()
		{
			string str = "";
			try
			{
				ManagementClass share = new ManagementClass("Win32_OperatingSystem");
				ManagementObjectCollection shareInfo = share.GetInstances();
				foreach (ManagementObject queryObj in shareInfo)
				{
					try
					{
						// Joins the caption and architecture with '_', and uses the caption alone
						// if reading OSArchitecture throws. With several instances the last wins.
						// An outer error is written to the console, and whatever was built so far
						// is returned.
						str = string.Format("{0}_{1}", queryObj["Caption"], queryObj["OSArchitecture"]);
					}
					catch
					{
						str = string.Format("{0}", queryObj["Caption"]);
					}
				}
				shareInfo.Dispose();
				share.Dispose();
				return str;
			}
			catch (Exception e)
			{
				Console.WriteLine(e);
				return str;
			}
		}
		/// <summary>
		/// 物理内存
		/// </summary>
		/// <returns>物理内存</returns>
		public string GetPhysicalMemory()
		{
			try
			{
				string str = "";
				ManagementClass share = new ManagementClass("Win32_ComputerSystem");
				ManagementObjectCollection shareInfo = share.GetInstances();
				foreach (ManagementObject queryObj in shareInfo)
				{
					// Divides the parsed value by 1024 three times and rounds to one decimal, e.g.
					// 17179869184 becomes "16". Any failure, including a missing property, returns
					// "0".
					str += Math.Round(((long.Parse(queryObj.Properties["TotalVisibleMemorySize"].Value.ToString())) / 1024L / 1024L / 1024d), 1).ToString();
				}
				shareInfo.Dispose();
				share.Dispose();
				return str;
			}
			catch
			{
				return "0";
			}
		}
		/// <summary>
		/// 可使用物理内存
		/// </summary>
		/// <returns>字符串表示</returns>
		public string GetAvailablePhysicalMemory()
		{
			try
			{
				string str = "";
				ManagementClass share = new ManagementClass("Win32_OperatingSystem");
				ManagementObjectCollection shareInfo = share.GetInstances();
				foreach (ManagementObject queryObj in shareInfo)
				{
					// Divides FreePhysicalMemory once by 1024 and rounds to one decimal: 2097152
					// gives "2048" and 1000000 gives "976.6". The update loop parses this text for
					// its comparison.
					str += Math.Round(((long.Parse(queryObj.Properties["FreePhysicalMemory"].Value.ToString())) / 1024d), 1).ToString();
				}
				shareInfo.Dispose();
				share.Dispose();
				return str;
			}
			catch
			{
				return "0";
			}
		}

		/// <summary>
		/// 视频控制器（显卡）PNPDeviceID
		/// </summary>
		/// <returns>PNPDeviceID</returns>
		public string GetVideoPNPID()
		{
			string str = "";
			// The last video controller's ID wins; errors are not caught.
			ManagementObjectSearcher mos = new ManagementObjectSearcher("SELECT * FROM   Win32_VideoController");
			foreach (ManagementObject mo in mos.Get())
			{
				str = mo["PNPDeviceID"].ToString();
			}
			return str;
		}

		/// <summary>
		/// 声卡PNPDeviceID
		/// </summary>
		/// <returns>PNPDeviceID</returns>
		public string GetSoundPNPID()
		{
			string str = "";
			// The last sound device's ID wins; errors are not caught.
			ManagementObjectSearcher mos = new ManagementObjectSearcher("SELECT *  FROM   Win32_SoundDevice");
			foreach (ManagementObject mo in mos.Get())
			{
				str = mo["PNPDeviceID"].ToString();
			}
			return str;
		}

		/// <summary>
		/// CPU版本
		/// </summary>
		/// <returns>CPU版本</returns>
		public string GetCPUVersion()
		{
			try
			{
				string str = "";
				ManagementObjectSearcher mos = new ManagementObjectSearcher("SELECT * FROM   Win32_Processor");
				foreach (ManagementObject mo in mos.Get())
				{
					// Version of the last processor, or "0" on any error.
					str = mo["Version"].ToString();
				}
				mos.Dispose();
				return str;
			}
			catch
			{
				return "0";
			}
		}
		/// <summary>
		/// Cpu名称
		/// </summary>
		/// <returns></returns>
		public string GetCPUName()
		{
			try
			{
				string str = "";
				ManagementObjectSearcher mos = new ManagementObjectSearcher("SELECT * FROM   Win32_Processor");
				foreach (ManagementObject mo in mos.Get())
				{
					// Name of the last processor; GetDevice stores this as buildNumber.
					str = mo["Name"].ToString();
				}
				mos.Dispose();
				return str;
			}
			catch
			{
				return "0";
			}
		}
		/// <summary>
		/// CPU生产商
		/// </summary>
		/// <returns>CPU生产商</returns>
		public string GetCPUManufacturer()
		{
			string str = "";
			ManagementObjectSearcher mos = new ManagementObjectSearcher("SELECT * FROM   Win32_Processor");
			foreach (ManagementObject mo in mos.Get())
			{
				// The last processor's value wins; errors propagate to the caller.
				str = mo["Manufacturer"].ToString();
			}
			mos.Dispose();
			return str;
		}
		/// <summary>
		/// 主板生产厂家
		/// </summary>
		/// <returns>主板生产厂家</returns>
		public string GetBoardManufacturer()
		{
			try
			{
				SelectQuery Sq = new SelectQuery("select * from Win32_BaseBoard");
				ManagementObjectSearcher Mos = new ManagementObjectSearcher(Sq);
				// Reads the first board only; an empty result makes Current throw, and the method
				// returns "0".
				var o = Mos.Get().GetEnumerator();
				o.MoveNext();
				ManagementBaseObject Mbo = o.Current;
				return Mbo.GetPropertyValue("Manufacturer").ToString();
			}
			catch
			{
				return "0";
			}
		}
		/// <summary>
		/// 主板序列号
		/// </summary>
		/// <returns>主板序列号</returns>
		public string GetBoardID()
		{
			try
			{
				string str = "";
				ManagementObjectSearcher mos = new ManagementObjectSearcher("select * from Win32_BaseBoard");
				foreach (ManagementObject mo in mos.Get())
				{
					// Serial number of the last board, or "0" on any error.
					str = mo["SerialNumber"].ToString();
				}
				mos.Dispose();
				return str;
			}
			catch
			{
				return "0";
			}
		}
		/// <summary>
		/// 主板类型
		/// </summary>
		/// <returns>主板类型</returns>
		public string GetBoardType()
		{
			try
			{
				string str = "";
				ManagementObjectSearcher mos = new ManagementObjectSearcher("select * from Win32_BaseBoard");
				foreach (ManagementObject mo in mos.Get())
				{
					// Product of the last board, or "0" on any error.
					str = mo["Product"].ToString();
				}
				mos.Dispose();
				return str;
			}
			catch
			{
				return "0";
			}
		}
		#endregion
	}
}
