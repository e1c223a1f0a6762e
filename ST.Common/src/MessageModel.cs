/*
 * Defines two read-only messages: one carries a target, an overall score and an item id, and the
 * other carries a target, a ScoreRoot result and a type string. Values are set only by the full
 * constructors, and the empty constructors leave nulls and zero.
 */
using ST.Models.Score;

namespace ST.Common
{
    /// <summary>
    /// 同步给互动中心更新积分
    /// </summary>
    public class SyncUploadScoreCallbckMessage
    {
        /// <summary>
        /// 目标
        /// </summary>
        public string ModelTarget { get; private set; }
        /// <summary>
        /// 得分
        /// </summary>
        public float Overall { get; private set; }
        /// <summary>
        /// 结果Id
        /// </summary>
        public string Item_Id { get; private set; }

        public SyncUploadScoreCallbckMessage()
        {
        }

        /// <summary>
        /// Stores the three values without checks; null strings pass through unchanged.
        /// </summary>
        public SyncUploadScoreCallbckMessage(string modelTarget, float overall, string item_id)
        {
            ModelTarget = modelTarget;
            Overall = overall;
            Item_Id = item_id;
        }
    }

    /// <summary>
    /// 同步评测结果
    /// </summary>
    public class SyncScoreCallbckMessage
    {
        /// <summary>
        /// 目标
        /// </summary>
        public string ModelTarget { get; private set; }

        /// <summary>
        /// 评测结果
        /// </summary>
        public ScoreRoot ScoreResult { get; private set; }

        public string EType { get; private set; }

        public SyncScoreCallbckMessage()
        {
        }

        /// <summary>
        /// Stores the target, the result and the type as given, without validating any of them.
        /// </summary>
        public SyncScoreCallbckMessage(string modelTarget, ScoreRoot scoreResult, string eType)
        {
            ModelTarget = modelTarget;
            ScoreResult = scoreResult;
            EType = eType;
        }
   

    }
}
