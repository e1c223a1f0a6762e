/*
 * Posts log entries to the log server in the background. Each call queues a task that builds a
 * LogApiModel with a new trace id, the log type, the application version, the current user id and
 * a milliseconds-since-epoch timestamp. The task serializes the model and passes it to
 * WebApiProxy.LogLinkServer. The caller returns at once, and any exception inside the task is
 * discarded.
 */
using System;
using System.Threading.Tasks;
using Framework.Logging;
using ST.Common.WebApi;
using ST.Models;
using ST.Models.Api;
using ST.Models.LogModels;

namespace ST.Common.ToolsHelper
{
	public class NetLogHelper
	{
		/// <summary>
		/// 发送错误日志
		/// </summary>
		/// <param name="log_Type"></param>
		/// <param name="errorText"></param>
		public static void UpdateErrorLog(Log_Type log_Type, string errorText)
		{
			Task.Factory.StartNew(() =>
			{
				try
				{
					var offset = TimeZone.CurrentTimeZone.ToLocalTime(new DateTime(1970, 1, 1, 0, 0, 0, 0));
					var timestamp = DateTime.Now;
					var timestamp1 = (timestamp - offset).TotalMilliseconds.ToString();
					var logApi = new LogApiModel();
					logApi.headers = new headersModel();
					logApi.headers.traceId = Guid.NewGuid().ToString();
					logApi.headers.type = log_Type.ToString();
					logApi.headers.application = GlobalUser.VER;
					// Null when no user is signed in.
					logApi.headers.userId = GlobalUser.USER?.UserId.ToString();
					logApi.headers.url = string.Empty;
					logApi.headers.timestamp = timestamp1;
					// The error text is the body here, and it is written to the local log only
					// after the send returns without throwing.
					logApi.body = errorText;
					WebApiProxy.LogLinkServer(JsonHelper.ToJson(logApi));
					Log4NetHelper.Error(errorText);
				}
				catch { }

			});
		}
		/// <summary>
		/// 发送错误日志
		/// </summary>
		/// <param name="log_Type"></param>
		/// <param name="requiredParameter">必传参数</param>
		/// <param name="errorText"></param>
		public static void UpdateErrorLog2(Log_Type log_Type, string requiredParameter, string errorText)
		{
			Task.Factory.StartNew(() =>
			{
				try
				{
					var offset = TimeZone.CurrentTimeZone.ToLocalTime(new DateTime(1970, 1, 1, 0, 0, 0, 0));
					var timestamp = DateTime.Now;
					var timestamp1 = (timestamp - offset).TotalMilliseconds.ToString();
					var logApi = new LogApiModel();
					logApi.headers = new headersModel();
					// Here the error text goes in headers.info and the required parameter becomes
					// the body; nothing is written to the local log.
					logApi.headers.info = errorText;
					logApi.headers.traceId = Guid.NewGuid().ToString();
					logApi.headers.type = log_Type.ToString();
					logApi.headers.application = GlobalUser.VER;
					logApi.headers.userId = GlobalUser.USER?.UserId.ToString();
					logApi.headers.url = string.Empty;
					logApi.headers.timestamp = timestamp1;
					logApi.body = requiredParameter;
					WebApiProxy.LogLinkServer(JsonHelper.ToJson(logApi));
				}
				catch { }
			});
		}
	}
}
