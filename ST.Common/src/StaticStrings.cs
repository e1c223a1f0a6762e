/*
 * Shared display text, separator characters, score thresholds and lookup tables for the client.
 * The const members are copied into callers at compile time, so changing one requires rebuilding
 * every assembly that uses it. The static readonly fields, both dictionaries and the alphabet list
 * are created once, when the type is initialised. PhoneticType builds each path by joining
 * FramePath.Resource_AT_ApplicatonHomePath with a relative static resource path. The dictionaries
 * and list are public and mutable, so a change made by any caller is seen by every other caller.
 */
using System.Collections.Generic;

namespace ST.Common
{
    public class StaticStrings
    {
        #region 临时使用
        public const string ReciteWords = "请背出课文中的单词";

        public const string WroungAnwserTips = "不正确，请仔细回想";

        /// <summary>
        /// Head and tail strings go on either side of a value, for example LetterTipsHead + "b" +
        /// LetterTipsTail. Each tail begins with two spaces, which separate it from the value.
        /// </summary>
        public const string LetterTipsHead = "单词首字母是：";

        public const string LetterTipsTail = "  请仔细回想";

        /// <summary>
        /// This uses the same head and tail layout as the letter hint, but shows the whole word.
        /// </summary>
        public const string WordTipsHead = "单词是：";

        public const string WordTipsTail = "  听一下";

        /// <summary>
        /// 参考答案
        /// </summary>
        public const string ReferenceAnswer = "参考答案";
        /// <summary>
        /// 关键点
        /// </summary>
        public const string Keypoints = "得分点";
        /// <summary>
        /// 负向关键点
        /// </summary>
        public const string NegativeKeypoints = "失分点";
        public const string NegativeReftext = "错误回答";
        /// <summary>
        /// 听力原文
        /// </summary>
        public const string Audioscript = "听力原文";
        /// <summary>
        /// 韵律
        /// </summary>
        public const string RhythmText = "韵律";

        /// <summary>
        /// 已逾期
        /// </summary>
        public const string Expired = "已逾期";
        /// <summary>
        /// 已到期
        /// </summary>
        public const string Expired2 = "已到期";
        /// <summary>
        /// 未完成
        /// </summary>
        public const string UnFinished = "未完成";
        /// <summary>
        /// 已完成
        /// </summary>
        public const string Finished = "已完成";
        /// <summary>
        /// 全部
        /// </summary>
        public const string All = "全部";


        /// <summary>
        /// 视频播放器窗口
        /// </summary>
        public const string VideoPlayerWindow = "VideoPlayerWindow";

        /// <summary>
        /// 主窗口
        /// </summary>
        public const string MainWindowName = "MetroWindowMain";
        /// <summary>
        /// 暂无数据，请联系管理员获取最新数据
        /// </summary>
        public const string NoData = "暂无数据";

        /// <summary>
        /// 暂无作业，请联系作业发布人员获取最新数据
        /// </summary>
        public const string NoHomeWork = "暂无作业";
        /// <summary>
        /// 无网络
        /// </summary>
        public const string NoNet = "无网络，请检查网络是否连接";

        /// <summary>
        /// 试题库逾期笑话书签
        /// </summary>
        public const string JokeLightName = "JokeLight";

        /// <summary>
        /// 吉小灵提示书签
        /// </summary>
        public const string JokeLightGuid = "7bb8c135-608e-4710-b353-44ee7c57dbd2";

        /// <summary>
        /// 刷新软件，获取最新试题库
        /// </summary>
        public const string ApplicationReStartGuid = "7e73d691-902a-46e4-8dca-9b229f55ac3c";

        public const string CanNotGetData = "无法获取信息";

        public const string CheckYourNoNet = "无数据，请检查网络是否连接";

        /// <summary>
        /// Caption pair for the maximize toggle; MaximizeDownText is the restore caption.
        /// </summary>
        public const string MaximizeText = "最大化";
        public const string MaximizeDownText = "还原";
        /// <summary>
        /// These are relative icon paths. The first pair climbs two folders and the pair ending in
        /// 2 climbs one, so use the pair that matches the depth of the file resolving the path.
        /// </summary>
        public const string MaximizeIconPath = "../../Resources/MaximizeWhite.png";
        public const string MaximizeBackToNormalIconPath = "../../Resources/MaximizeBackToNormalWhite.png";
        public const string MaximizeIconPath2 = "../Resources/MaximizeWhite.png";
        public const string MaximizeBackToNormalIconPath2 = "../Resources/MaximizeBackToNormalWhite.png";
        /// <summary>
        /// Chat URL template with positional placeholders {0} to {5}, meant for string.Format.
        /// Passing fewer than six arguments throws FormatException.
        /// </summary>
        public const string WebChat7moorURL = "https://webchat.7moor.com/wapchat.html?accessId={0}&fromUrl={1}&urlTitle={2}&language=ZHCN&otherParams={3}&customField={4}&clientUserId={5}";

        /// <summary>
        /// Messages for an update check that finds no newer version.
        /// </summary>
        public const string LatestVersion = "当前已经是最新版本啦!";
        public const string NoCheckedVersion = "未检查到更新！";

        public const string ClientName = "PC";

        /// <summary>
        /// 没有一个完成
        /// </summary>
        public const string BeFirstFinishHero = "没有同学完成";

        /// <summary>
        /// 全部完成
        /// </summary>
        public const string AllAreFinishHero = "全部同学已完成";

        #endregion

        /// <summary>
        /// Maps an uppercase language name to a resource file path. Lookups use the default
        /// case-sensitive comparer, so "french" finds nothing. The indexer throws
        /// KeyNotFoundException for an unknown key, while TryGetValue returns false.
        /// </summary>
        public static Dictionary<string, string> PhoneticType = new Dictionary<string, string>()
        {
            {"JAPNESE", FramePath.Resource_AT_ApplicatonHomePath + @"/static/W0020011201R.engn" },
            {"KOREAN", FramePath.Resource_AT_ApplicatonHomePath + @"/static/W0039011201R.engn" },
            {"VIETNAMESE", FramePath.Resource_AT_ApplicatonHomePath + @"/static/W0051011201R.engn" },
            {"THAI", FramePath.Resource_AT_ApplicatonHomePath + @"/static/W0054011201R.engn" },
            {"RUSSIAN", FramePath.Resource_AT_ApplicatonHomePath + @"/static/W0062011201R.engn" },
            {"FRENCH", FramePath.Resource_AT_ApplicatonHomePath + @"/static/W0033011201R.engn" },
            {"GERMAN", FramePath.Resource_AT_ApplicatonHomePath + @"/static/W0049011201R.engn" },
            {"PORTUGUESE", FramePath.Resource_AT_ApplicatonHomePath + @"/static/W0351011201R.engn" },
            {"SPANISH", FramePath.Resource_AT_ApplicatonHomePath + @"/static/W0034011201R.engn" },
            {"DUTCH", FramePath.Resource_AT_ApplicatonHomePath + @"/static/W0031011201R.engn" },
            {"SWEDISH", FramePath.Resource_AT_ApplicatonHomePath + @"/static/W0046011201R.engn" }
        };

        /// <summary>
        /// 引擎异常编码共勉
        /// </summary>
        public static Dictionary<int, string> EngineWarnCode = new Dictionary<int, string>()
        {
            { 991001, "很抱歉，本体无法检测到您的有效语音输入，请靠近麦克风再次尝试录音评测" },//没有检测到语音活动
            { 991005, "很抱歉，因长时间无语音输入，本体连接已被说说系统关闭，请检查下述可能问题：1，录音时未在10秒内开始发声，请点击页面右上角“设置”后，点击“音频”菜单进入学习设备测试，确认录音可以正常工作后再次登录系统。 2，录音时间过长，超过60秒，请在1分钟内完成每次录音过程。 3，如果系统可以自动播放提示声音却无法正常录音，请检查计算机录音功能和外设是否正常。"},//启动超时
            { 991006, "很抱歉，本体无法检测到您的有效语音输入，请靠近麦克风再次尝试录音评测" },//检测到无效静音
            { 991002, "您的发音跟录音稿差别较大，已超出自动评分系统的识别能力，系统无法对该题目进行准确评分，请参考行家点评！" }
        };

        /// <summary>
        /// Marker string for a skipped item, kept separate from the NoneAnswer text below.
        /// </summary>
        public readonly static string SkipedFlag = "pass";
        /// <summary>
        /// 未作答
        /// </summary>
        public readonly static string NoneAnswer = "未作答";
        /// <summary>
        /// Longer form of NoneAnswer, with an explanation in parentheses.
        /// </summary>
        public readonly static string NoneAnswerTips = "未作答（系统没有检测到此题的作答录音）";


        /// <summary>
        /// 分隔符
        /// </summary>
        public readonly static char SpliteFlag = '|';
        /// <summary>
        /// These are further single-character separators, so each can be passed straight to
        /// string.Split. r_StressFlag is the apostrophe character.
        /// </summary>
        public readonly static char r_spliteSymbol = '&';
        public readonly static char r_RightSlash = '/';
        public readonly static char r_StressFlag = '\'';
        public readonly static char r_GarbageSplit = '#';
        public readonly static char r_colonFlag = ':';

        /// <summary>
        /// 本地文件路径前缀
        /// </summary>
        public readonly static string PathPrefix = @"file:///";
        /// <summary>
        /// http
        /// </summary>
        public readonly static string HttpFlag = "http://";
        /// <summary>
        /// https
        /// </summary>
        public readonly static string HttpsFlag = "https://";


        public const double DifferenceHeight = 2;

        /// <summary>
        /// Pass and full marks come in two scales, and both give the same ratio: 60 out of 100 and
        /// 0.6 out of 1.0 are each 60%. Use the Small pair for scores normalised to the range 0 to
        /// 1.
        /// </summary>
        public const float PassMark = 60.0f;

        public const float PassMarkSmall = 0.6f;

        public const float FullMark = 100.0f;

        public const float FullMarkSmall = 1.0f;

        #region 结果分区间

        /// <summary>
        /// 结果的一致性
        /// </summary>
        public const double ScoreResultIntegrity = 85;

        /// <summary>
        /// 结果发音的总体一致性
        /// </summary>
        public const double ScoreOverallIntegrity = 90;

        /// <summary>
        /// 元音的一致性
        /// </summary>
        public const double ScoreVowelIntegrity = 85;

        #region 4期新增
        /// <summary>
        /// The 26 uppercase letters in order, so index 0 is "A" and index 25 is "Z".
        /// </summary>
        public static List<string> EnglishAlphabet = new List<string>()
        {
             "A","B","C","D","E","F","G",
             "H","I","J","K","L","M","N",
             "O","P","Q","R","S","T","U",
             "V","W","X","Y","Z"
        };
        #endregion
        #endregion
    }
}
