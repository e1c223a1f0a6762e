using ST.Common.WebApi;
using ST.Models.Paper;
using System.Collections.Generic;

namespace ST.Common.Caches
{
    /// <summary>
    /// 缓存数据模型
    /// </summary>
    public class DataModel
    {
        /// <summary>
        /// 试卷信息
        /// </summary>
        public Paper_Info paper_Info;
        /// <summary>
        /// 试卷按大类型（跟读、背读、默写...）排序
        /// </summary>
        public List<PaperTypeList> paperTypeLists;
        /// <summary>
        /// 试卷Item数据
        /// </summary>
        public List<Exam_Attend_Result_Item> exam_Attend_Result_Items;
        /// <summary>
        /// 试卷
        /// </summary>
        public Exam_Attend exam_Attend;

    }
}
