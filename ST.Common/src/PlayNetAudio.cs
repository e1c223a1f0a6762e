/*
 * Keeps one shared MP3 streaming player behind a singleton. Play(url) disposes any current player
 * and starts a new one for the address. Play, Pause and the stop methods then act on that player,
 * and they do nothing before the first Play(url).
 */
using Framework.Recorder;
using NAudio.Wave;
using System;

namespace ST.Common
{
    public class PlayNetAudio
    {
        public static readonly PlayNetAudio Instance = new PlayNetAudio();

        private MP3Streaming m_audioPlayer;
        private PlayNetAudio() { }

        public EventHandler<StoppedEventArgs> OnPlayStoped;

        public void Play(string url)
        {
            if (m_audioPlayer != null)
            {
                m_audioPlayer.Dispose();
            }

            m_audioPlayer = new MP3Streaming();
            // The new player gets the handler as it is now, so OnPlayStoped must be set before
            // this call.
            m_audioPlayer.OnPlayStoped = OnPlayStoped;
            m_audioPlayer.Play(url);
        }

        public bool Stoped
        {
            get
            {
                if (m_audioPlayer == null)
                {
                    return true;
                }

                return m_audioPlayer.AudioPlaybackState == StreamingPlaybackState.Stopped;
            }
        }

        public void Play()
        {
            if (m_audioPlayer != null)
            {
                m_audioPlayer.Play();
            }
        }

        public void Pause()
        {
            if (m_audioPlayer != null)
            {
                m_audioPlayer.Pause();
            }
        }

        public void StopPlayback()
        {
            // Raises the stop handler directly with a fresh sender and null arguments, then clears
            // it so later players start without one; StopPlay, by contrast, only disposes.
            OnPlayStoped?.Invoke(new object(), new StoppedEventArgs(null));
            OnPlayStoped = null;
            if (m_audioPlayer != null)
            {
                m_audioPlayer.Dispose();
            }
        }

        public void StopPlay()
        {
            if (m_audioPlayer != null)
            {
                m_audioPlayer.Dispose();
            }
        }
    }
}
