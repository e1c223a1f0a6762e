/*
 * Describes a target position in an exam by three indexes, plus flags for finding the first wrong
 * question and for moving on after answering.
 */
namespace ST.Common
{
    public class ExamQuestionNavigate
    {
        /// <summary>
        /// 大题序号
        /// </summary>
        public int QsIndex { get; set; }

        /// <summary>
        /// 题型序号
        /// </summary>
        public int InfoIndex { get; set; }

        /// <summary>
        /// 题目序号
        /// </summary>
        public int ItemIndex { get; set; }

        /// <summary>
        /// 是否查找第一个错题进行答题
        /// </summary>
        public bool AutoFindFirstWroungQuestion { get; set; }

        /// <summary>
        /// 答完题是否进行下一题
        /// </summary>
        public bool AutoNext = false;

        /// <summary>
        /// The constructor never sets AutoNext, so it stays false unless it is assigned afterwards.
        /// </summary>
        public ExamQuestionNavigate(int qsIndex, int infoIndex, int itemIndex, bool AutoFindFirstWroungQuestion = false)
        {
            QsIndex = qsIndex;
            InfoIndex = infoIndex;
            ItemIndex = itemIndex;
            this.AutoFindFirstWroungQuestion = AutoFindFirstWroungQuestion;
        }

        /// <summary>
        /// 是不是第一个题目
        /// </summary>
        public bool IsHead
        {
            get
            {
                // True only when all three indexes are zero: (0,0,0) is the head, while (0,0,1) is
                // not.
                return QsIndex == 0 && InfoIndex == 0 && ItemIndex == 0;
            }
        }

    }
}
