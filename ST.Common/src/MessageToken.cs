/*
 * String keys that pair a message sender with its receivers. Only the string value matters, and
 * every value here is distinct. Several names differ from their values: InputEvent is
 * "InputCommand", OpenMisSentencesPopup is "OpenSentencesPopup", DisposeChildMispronObject is
 * "CloseChildMispronPopup", MainWindowShowToolTip is "MainWindowToolTip" and StopPlay is
 * "StopPlayCommand". Code that matches on raw strings must use these values. Because these are
 * constants, changing a value requires rebuilding every assembly that uses it.
 */
namespace ST.Common
{
    public class MessageToken
    {
        /// <summary>
        /// 强制重新开启练习
        /// </summary>
        public const string ForceRestartTrain = "ForceRestartTrain";

        /// <summary>
        /// 键盘输入事件
        /// </summary>
        public const string InputEvent = "InputCommand";

        /// <summary>
        /// 开启键盘事件监听
        /// </summary>
        public const string BeginListenKeyBoard = "BeginListenKeyBoard";

        /// <summary>
        /// 上传进度和成绩反馈给导航页
        /// </summary>
        public const string SyncUploadScoreNavi = "SyncUploadScoreNavi";

        /// <summary>
        /// 刷新该次答题中最后一题的状态
        /// </summary>
        public const string ExamLaseQsView = "ExamLaseQsView";

        /// <summary>
        /// 最后一次作业命令
        /// </summary>
        public const string LastHomeWorkCommand = "LastHomeWorkCommand";

        /// <summary>
        /// 打开导航页命令
        /// </summary>
        public const string NavigatorToken = "NavigatorToken";
        /// <summary>
        /// This is a separate key from NavigatorToken, so going back needs its own registered
        /// receiver.
        /// </summary>
        public const string NavigatorGobackToken = "NavigatorGobackToken";

        /// <summary>
        /// Opening and closing the Mispron popup use two separate keys, so a receiver that handles
        /// both must register for each one.
        /// </summary>
        public const string OpenMispronPopup = "OpenMispronPopup";
        public const string CloseMispronPopup = "CloseMispronPopup";
        /// <summary>
        /// 筛选出错句子
        /// </summary>
        public const string OpenMisSentencesPopup = "OpenSentencesPopup";
        /// <summary>
        /// Receivers match the value "CloseChildMispronPopup", not the dispose wording in the name.
        /// </summary>
        public const string DisposeChildMispronObject = "CloseChildMispronPopup";


        /// <summary>
        /// 作业模式下暂停主页面的获取评分进度轮询
        /// </summary>
        public const string PauseMainWinWaitingProgress = "PauseMainWinWaitingProgress";
        /// <summary>
        /// 考试模式下暂停考试页面的获取评分进度轮询
        /// </summary>
        public const string PauseExamQsWinWaitingProgress = "PauseExamQsWinWaitingProgress";


        /// <summary>
        /// 关闭软件
        /// </summary>
        public const string CloseSoftWare = "CloseSoftWare";
        /// <summary>
        /// 最小化软件
        /// </summary>
        public const string MinimizeSoftWare = "MinimizeSoftWare";
        /// <summary>
        /// 退出登录
        /// </summary>
        public const string LogOut = "LogOut";

        public const string StopPlay = "StopPlayCommand";

        /// <summary>
        /// 重新加载整个标签页
        /// </summary>
        public const string RefreshPaperTab = "RefreshPaperTab";

        /// <summary>
        /// 重新加载作业标签页
        /// </summary>
        public const string RefreshHomeworkPaperTab = "RefreshHomeworkPaperTab";

        /// <summary>
        /// This is a message key string, unrelated to the numeric
        /// ApiResultStatusCode.LoginVerifyFailed.
        /// </summary>
        public const string SyncLoginFailure = "SyncLoginFailure";

        /// <summary>
        /// The main window's location changes and size changes are sent under separate keys.
        /// </summary>
        public const string MainWindowLocationChanged = "MainWindowLocationChanged";

        public const string MainWindowSizeChanged = "MainWindowSizeChanged";
        /// <summary>
        /// 同时显示提示框与主界面Tooltip
        /// </summary>
        public const string MainWindowShowToolTip = "MainWindowToolTip";
        /// <summary>
        /// 同时显示提示框与背课文Tooltip
        /// </summary>
        public const string SyncQsMainWinToolTip = "SyncQsMainWinToolTip";
        /// <summary>
        /// 同步软件窗口的两种状态
        /// </summary>
        public const string WindowStateChanged = "WindowStateChanged";

        /// <summary>
        /// The Sync variants here and the Task variants below differ from OpenMispronPopup and
        /// OpenMisSentencesPopup. Each variant reaches only the receivers registered for that exact
        /// value.
        /// </summary>
        public const string OpenMispronPopupSync = "OpenMispronPopupSync";
        public const string OpenMisSentencesPopupSync = "OpenMisSentencesPopupSync";
        /// <summary>
        /// 自学模式下的错词集弹出句和错词句弹框
        /// </summary>
        public const string OpenMispronPopupTask = "OpenMispronPopupTask";
        public const string OpenMisSentencesPopupTask = "OpenMisSentencesPopupTask";

        /// <summary>
        /// 作业中提供同页刷接口
        /// </summary>
        public const string PageRefreshWork = "PageRefreshWork";

    }
}
