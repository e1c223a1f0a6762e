/*
 * Plays one audio source at a time through the shared GlobalUser.WavePlayer and runs an action the
 * caller supplies when playback stops. Disk paths are read with AudioFileReader and network URLs
 * with MediaFoundationReader. Both paths release the previous player and stream, build a new
 * WaveOut, initialise it, subscribe the stop handler and start playing. A newer play call replaces
 * the stored action, so only the latest caller is notified.
 */
namespace ST.Common.ToolsHelper
{
    using NAudio.Wave;
    using System;
    using System.Runtime.CompilerServices;

    public class AudoiPlayHelper
    {
        private AudoiPlayHelper()
        {
        }

        private void GenerateAudioPlayer()
        {
            // The handler is attached before Play, so a stop raised as soon as playback begins is
            // still caught.
            GlobalUser.WavePlayer.PlaybackStopped += new EventHandler<StoppedEventArgs>(this.OnPlayQuestionAudioStopped);
            GlobalUser.WavePlayer.Play();
        }

        private void ReleaseWavePlayer()
        {
            if (GlobalUser.WavePlayer != null)
            {
                // Unsubscribing before Stop keeps the old player's stop event from running the
                // action that the new play call has already stored.
                GlobalUser.WavePlayer.PlaybackStopped -= new EventHandler<StoppedEventArgs>(this.OnPlayQuestionAudioStopped);
                GlobalUser.WavePlayer.Stop();
                GlobalUser.WavePlayer.Dispose();
            }
            // The reader is disposed only after the player that reads it has been stopped and
            // disposed.
            this.m_waveStream?.Dispose();
            this.m_waveStream = null;
        }

        private void InitDIskWavePlayer(string audioUrl)
        {
            this.ReleaseWavePlayer();
            GlobalUser.WavePlayer = new WaveOut();
            // A missing or unsupported file throws here, after the previous player has already
            // been released.
            WaveStream waveStream = new AudioFileReader(audioUrl);
            this.m_waveStream = waveStream;
            GlobalUser.WavePlayer.Init(waveStream);
        }

        private void InitNetWavePlayer(string audioUrl)
        {
            this.ReleaseWavePlayer();
            GlobalUser.WavePlayer = new WaveOut();
            // MediaFoundationReader accepts a URL and reads it through Windows Media Foundation,
            // which is why network sources take this path.
            WaveStream waveProvider = new MediaFoundationReader(audioUrl);
            this.m_waveStream = waveProvider;
            GlobalUser.WavePlayer.Init(waveProvider);
        }

        protected virtual void OnPlayQuestionAudioStopped(object sender, StoppedEventArgs e)
        {
            // This runs when the audio reaches its end or playback fails; a stop made by
            // ReleaseWavePlayer does not reach it because the handler is detached first.
            this.m_playStopedAction?.Invoke();
        }

        public void PlayDiskAudio(string path, Action callBack)
        {
            this.m_playStopedAction = callBack;
            this.InitDIskWavePlayer(path);
            this.GenerateAudioPlayer();
        }

        public void PlayNetAudio(string path, Action callBack)
        {
            this.m_playStopedAction = callBack;
            this.InitNetWavePlayer(path);
            this.GenerateAudioPlayer();
        }

        public static readonly AudoiPlayHelper Instance = new AudoiPlayHelper();
        private Action m_playStopedAction;
        private WaveStream m_waveStream;
    }
}
