/*
 * Records microphone audio into a file through one shared recorder held on GlobalUser, then hands
 * the file path to a callback the caller supplies when recording stops. Each start call first
 * stores the callback and stops any playback. It then tears down the previous recorder and creates
 * a fresh one wired to OnRecorderStopped. Finally it starts monitoring and then recording on the
 * new recorder.
 */
namespace ST.Common.ToolsHelper
{
    using Framework.Logging;
    using NAudio.Wave;
    using System;
    using System.IO;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using VoiceRecorder.Audio;

    public class AudioMediaHelper
    {
        private const string RecordFileExtension = "UNREADABLE_STRING_4848";
        private const string RecorderStoppedLogFormat = "UNREADABLE_STRING_4860 {0}";

        /// <summary>
        /// The record time passed to the recorder keeps the last value given, so StartRecord(cb,
        /// 10) followed by StartRecord(cb) still records with 10.
        /// </summary>
        private int m_recordTime = 5;
        private AudioMediaHelper()
        {
        }

        private void BeginMonitoring(bool isSend = true)
        {
            // The null-conditional calls make these steps no-ops when no recorder exists, though
            // RecorderStart always assigns one before calling here.
            GlobalUser.Recorder?.Stop();
            GlobalUser.Recorder?.SetRecordTime(this.m_recordTime);
            GlobalUser.Recorder?.BeginMonitoring(0);
        }

        private void BeginRecording(bool isView = true)
        {
            // A path is generated only when none is set, so once it is assigned, every later
            // recording writes to that same file until a caller clears RecordFileFullPath.
            if (string.IsNullOrEmpty(this.RecordFileFullPath))
            {
                this.RecordFileFullPath = Path.Combine(GlobalUser.AUDIODATAFOLDER, Guid.NewGuid().ToString() + RecordFileExtension);
            }
            GlobalUser.Recorder.BeginRecording(this.RecordFileFullPath);
        }

        private void OnRecorderStopped(object sender, EventArgs e)
        {
            if (e != null)
            {
                // Any non-null event args are logged as an error, and the callback then fires
                // either way with the current path.
                Log4NetHelper.Error(string.Format(RecorderStoppedLogFormat, e));
            }
            this.m_callBack?.Invoke(this.RecordFileFullPath);
        }

        private void RecorderStart()
        {
            GlobalUser.WavePlayer?.Stop();
            if (GlobalUser.Recorder != null)
            {
                // The handler is detached before the old recorder is stopped, so stopping it
                // cannot reach OnRecorderStopped and call the new caller's callback for the old
                // recording.
                GlobalUser.Recorder.Stopped -= new EventHandler(this.OnRecorderStopped);
                GlobalUser.Recorder.Stop();
                ((object)GlobalUser.Recorder as IDisposable)?.Dispose();
            }
            GlobalUser.Recorder = new AudioRecorder();
            GlobalUser.Recorder.Stopped += new EventHandler(this.OnRecorderStopped);
            this.BeginMonitoring(false);
            this.BeginRecording(false);
        }

        public void StartRecord(Action<string> callBack)
        {
            this.m_callBack = callBack;
            this.RecorderStart();
        }

        public void StartRecord(Action<string> callBack, int recordTime)
        {
            this.m_recordTime = recordTime;
            this.m_callBack = callBack;
            this.RecorderStart();
        }

        /// <summary>
        /// This single shared instance holds all state (callback, path, record time), and the
        /// private constructor keeps other instances from being made.
        /// </summary>
        public static readonly AudioMediaHelper Instance = new AudioMediaHelper();

        public string RecordFileFullPath;
        private Action<string> m_callBack;
    }
}
