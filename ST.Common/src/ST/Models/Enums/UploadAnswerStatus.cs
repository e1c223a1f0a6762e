namespace ST.Models.Enums
{
    /// <summary>
    /// 分数状态
    /// </summary>
    public enum UploadAnswerStatus
    {
        /// <summary>
        /// 待评分
        /// </summary>
        WaittingScore,
        /// <summary>
        /// 像语言云评分中
        /// </summary>
        Scoreing,
        /// <summary>
        /// 像语言云评分成功
        /// </summary>
        ScoreSucceed,
        /// <summary>
        /// 像语言云评分失败
        /// </summary>
        ScoreFailed,
    }
}
