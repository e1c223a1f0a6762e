/*
 * Hex colour strings for answer feedback, hint text and four rating levels. Most are #RRGGBB, but
 * CorrectGreen and WroungRed use #AARRGGBB with a leading FF alpha byte, so they are fully opaque.
 */
namespace ST.Common
{
    public class ControlColors
    {
        /// <summary>
        /// 错误答案--红色
        /// </summary>
        public const string WroungAnwser = "#FC393E";

        /// <summary>
        /// 提示语--灰色
        /// </summary>
        public const string NormalTips = "#909090";

        /// <summary>
        /// The four rating colours run from BadColor up to VeryGoodColor.
        /// </summary>
        public const string BadColor = "#f44116";

        public const string MiddleColor = "#ff8414";

        public const string GoodColor = "#1394fa";

        public const string VeryGoodColor = "#41b612";

        /// <summary>
        /// 正确颜色
        /// </summary>
        public const string CorrectGreen = "#FF27CA3A";

        /// <summary>
        /// 错误颜色
        /// </summary>
        public const string WroungRed = "#FFF8374E";
    }
}
