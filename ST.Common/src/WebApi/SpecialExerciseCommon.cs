namespace ST.Common.WebApi
{
    /// <summary>
    /// Scoring progresses NoScore, Scoring, then ScoreSuccess or ScoreFailure.
    /// </summary>
    public enum ScoreType
    {
        /// <summary>
        /// 未作答
        /// </summary>
        NoScore,
        /// <summary>
        /// 像语言云正在上传答案
        /// </summary>
        Scoring,
        /// <summary>
        /// 上传答案并获取成绩成功
        /// </summary>
        ScoreSuccess,
        /// <summary>
        /// 上传答案并获取成绩失败
        /// </summary>
        ScoreFailure
    }




    /// <summary>
    /// Values are part of SysCache.CurrentID, so renumbering changes cache keys.
    /// </summary>
    public enum MenuType
    {
        /// <summary>
        /// 主页面
        /// </summary>
        Main = 0,

        /// <summary>
        /// 个性化训练模块
        /// </summary>
        Train = 1,

        /// <summary>
        /// 每日任务模块
        /// </summary>
        Task = 2,

        /// <summary>
        /// 模拟考试模块
        /// </summary>
        Exam =3,

        /// <summary>
        /// 作业点评模块
        /// </summary>
        Sync = 4,

        /// <summary>
        /// 跟卷学习模块
        /// </summary>
        PaperSync = 5,

        /// <summary>
        /// 体验完整模块
        /// </summary>
        TyFullVer =6,
    }

}
