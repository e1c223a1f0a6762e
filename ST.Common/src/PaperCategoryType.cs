namespace ST.Common
{
    /// <summary>
    /// Paper category codes; Unit is 3, so the values are not in declaration order.
    /// </summary>
    public class PaperCategoryType
    {
        /// <summary>
        /// 单元测
        /// </summary>
        public const int Unit = 3;

        /// <summary>
        /// 分层1
        /// </summary>
        public const int Stage1 = 1;

        /// <summary>
        /// 分层2
        /// </summary>
        public const int Stage2 = 2;

        /// <summary>
        /// 综合
        /// </summary>
        public const int Comprehensive = 4;
    }
}
