namespace ST.Common
{
    /// <summary>
    /// Icon kind names looked up as strings; each must exist in the icon pack, or no icon shows.
    /// </summary>
    public class ScoreStatusIcon
    {
        /// <summary>
        /// 时钟
        /// </summary>
        public const string WaittingScore = "ClockOutline";
        /// <summary>
        /// 成功
        /// </summary>
        public const string ScoreSucceed = "CheckCircleOutline";
        /// <summary>
        /// 警告
        /// </summary>
        public const string ScoreFailed = "AlertCircleOutline";
    }
}
