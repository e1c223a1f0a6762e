/*
 * Scores an audio file with the engine from Framework.Engine. The public StartScore stores its
 * parameters, file name and result callback in the single instance. It then synchronously
 * configures EngineProvider, starts a session, streams the file in chunks and stops the session.
 * Results arrive through ScoreCallBack, which turns the engine's message into a ScoreRoot and
 * passes it to the stored callback. Because these fields are shared, a second call replaces the
 * callback of the first.
 */
using System;
using System.Text;
using Framework.Engine;
using ST.Common.WebApi;
using ST.Models.Audio;
using ST.Models.Common;
using ST.Models.Score;
using Framework.Logging;
using static System.Net.Mime.MediaTypeNames;
using System.IO;

namespace ST.Common.ToolsHelper
{
	public class ScoreHelper
	{
		#region[Base]
		public static readonly ScoreHelper Instance = new ScoreHelper();
		private ScoreHelper()
		{ }
		#endregion
		#region[Field]
		/// <summary>
		/// Replaced by a new engine on every scoring run.
		/// </summary>
		private static IEngine m_engine;
		private string m_audioFileFullName;
		private BaseEngineStartUpParameter m_startParameter;
		private Action<ScoreRoot> m_callBack;
		#endregion
		#region[Method]
		/// <summary>
		/// 生成测评对象
		/// </summary>
		private void GenerateScoreEngine()
		{
			EngineProvider.AppKey = "YOUR_APP_KEY";
            EngineProvider.SecretKey = "YOUR_SECRET_KEY";
            EngineProvider.ServerUri = "ws://engine.example:6035";
			EngineProvider.ServerTimeout = "60000";
			m_engine = EngineProvider.GetEngine(false);
		}
		/// <summary>
		/// 开始测评
		/// </summary>
		private void StartScore()
		{
			GenerateScoreEngine();
			// These audio settings are fixed here and override whatever the caller set for these
			// fields.
			m_startParameter.audioType = "mp3";
			m_startParameter.sampleRate = 16000;
			m_startParameter.compress = "1";
			string id = string.Empty;
			// Held in a static field so the delegate stays reachable while the engine can still
			// call it.
			callback = new EngineDelegete.EngineCallback(ScoreCallBack);
			// Falls back to "99999" when no user is signed in or the user has no mobile number.
			m_engine.Start(m_startParameter, ref id, callback, IntPtr.Zero, GlobalUser.USER?.Mobile ?? "99999");
			try
			{
			using (Stream file = new FileStream(m_audioFileFullName, FileMode.Open, FileAccess.Read))
			{
				var RIFF = new byte[44];
				var buffer = new byte[1024];
				var c = 0;
				// The first 44 bytes go into RIFF and are never fed, so the engine receives only
				// the data after them.
				file.Read(RIFF, 0, RIFF.Length);
				// Feeds 1024-byte blocks; e.g. 2592 bytes after the header go in as 1024, 1024 and
				// 544.
				while ((c = file.Read(buffer, 0, buffer.Length)) > 0)
				{
					// Only the bytes read in this pass are fed.
					if (c < buffer.Length)
					{
						// An exact-size copy keeps leftover bytes from the previous block out of
						// the last feed.
						var chunk = new byte[c];
						Array.Copy(buffer, chunk, c);
						m_engine.Feed(chunk);
					}
					else
					{
						m_engine.Feed(buffer);
					}
				}
			}
			}
			finally
			{
				// Stop runs even when opening or reading the file throws; an exception from Start
				// itself happens before the try, so Stop does not run for it.
				m_engine.Stop();
			}
		}
        private static EngineDelegete.EngineCallback callback = null;

        private int ScoreCallBack(IntPtr usrdata, string record_id, int type, byte[] message, int size)
		{
			try
			{
				// Only type 1 messages are parsed; other types are acknowledged with 1 and
				// ignored.
				if (type == 1)
				{
					var str = System.Text.Encoding.UTF8.GetString(message, 0, size);
					// Single quotes become double quotes before parsing, so a message like
					// {'score':90} parses as JSON.
					var response = JsonHelper.FromJson<ScoreRoot>(str.Replace("'", "\""));
					m_callBack?.Invoke(response);
				}
				return 1;
			}
			catch
			{
				// A decoding or parsing failure reports null to the caller and returns 0 to the
				// engine.
				m_callBack?.Invoke(null);
				return 0;
			}
		}
		#endregion
		#region[Public-Method]
		/// <summary>
		/// 开始测评
		/// </summary>
		public void StartScore(BaseEngineStartUpParameter startParameter, string audioFileFullName, Action<ScoreRoot> callBack)
		{
			m_startParameter = startParameter;
			m_audioFileFullName = audioFileFullName;
			m_callBack = callBack;
			StartScore();
		}
		#endregion
	}
}
