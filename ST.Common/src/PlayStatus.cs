namespace ST.Common
{
    /// <summary>
    /// Playback states as strings, used where the view binds text instead of an enum.
    /// </summary>
    public class PlayStatus
    {
        public const string Play = "Play";
        public const string Pause = "Pause";
    }
}
