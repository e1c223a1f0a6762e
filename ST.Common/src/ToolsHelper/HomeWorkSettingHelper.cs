/*
 * Decides whether the current homework attempt may go ahead, from the redo and resubmit flags, a
 * score threshold (ratio_setting), exam_status and status of an attendance record.
 * AnalysisHomeworkSetting reads GlobalUser.CurEventListPaperModel.exam_attend and
 * AnalysisSyncHomeworkSetting reads GlobalUser.SelectExamAttend, then both run the same rule
 * table, so a change to one should be matched in the other. Each starts from false and only ever
 * sets true, so the result is true when any branch's conditions hold.
 */
using ST.Common.ToolsHelper;
using ST.Models;
using ST.Models.Paper;

namespace ST.Common.ToolsHelper
{
    /// <summary>
    /// 手机端作业设置处理帮助类
    /// </summary>
    public class HomeWorkSettingHelper
    {
        /// <summary>
        /// 作业设置解析
        /// </summary>
        public static bool AnalysisHomeworkSetting()
        {
            bool blnCanGo = false;
            EventList.Event_Exam_Attend model = GlobalUser.CurEventListPaperModel.exam_attend;
            // A missing ratio_setting is written as 0 onto the model, so every comparison below
            // treats it as "no threshold" and falls into the <= 0 branches.
            if (!model.ratio_setting.HasValue)
                model.ratio_setting = 0;
            // With redo and resubmit both allowed and a positive threshold, an attempt whose
            // exam_status is not "0" passes only while ratio_score is below ratio_setting; for
            // example ratio_setting 80 with ratio_score 60 gives true, with ratio_score 85 gives
            // false.
            if (model.CanRedo && model.CanReSubmit && model.ratio_setting > 0)
            {
                if (model.exam_status == "0")
                {
                    blnCanGo = true;
                }else if (model.ratio_score < model.ratio_setting)
                {
                    blnCanGo = true;
                }
            }
            // Without a threshold, the score is not checked and status alone decides once
            // exam_status is not "0".
            if (model.CanRedo && model.CanReSubmit && model.ratio_setting <= 0)
            {
                if (model.exam_status == "0")
                {
                    blnCanGo = true;
                }
                else
                {
                    if(model.status != "3")//如果不是批改完成
                    {
                        blnCanGo = true;
                    }
                }
            }
            // When resubmit is off, only exam_status "0" passes, whatever ratio_setting holds, so
            // this block and the next give the same result.
            if (model.CanRedo && (!model.CanReSubmit) && model.ratio_setting <= 0)
            {
                if (model.exam_status == "0")
                {
                    blnCanGo = true;
                }
            }
            if (model.CanRedo && (!model.CanReSubmit) && model.ratio_setting > 0)
            {
                if (model.exam_status == "0")
                {
                    blnCanGo = true;
                }
            }
            // Without redo, neither ratio_setting nor exam_status is checked; status alone
            // decides.
            if ((!model.CanRedo) && model.CanReSubmit)
            {
                if (model.status != "3")
                {
                    blnCanGo = true;
                }
            }
            // With neither flag set, exam_status must be "0" and status must differ from "3".
            if ((!model.CanRedo) && (!model.CanReSubmit))
            {
                if (model.exam_status == "0")
                {
                    if (model.status != "3")
                    {
                        blnCanGo = true;
                    }
                }
            }
            return blnCanGo;
        }


        /// <summary>
        /// 作业设置解析
        /// </summary>
        public static bool AnalysisSyncHomeworkSetting()
        {
            bool blnCanGo = false;
            // Same rule table as AnalysisHomeworkSetting, applied to a different record; keep the
            // two in step.
            Exam_Attend model = GlobalUser.SelectExamAttend;
            // Defaulting ratio_setting to 0 here changes the model itself, so later reads of it
            // see 0 rather than null.
            if (!model.ratio_setting.HasValue)
                model.ratio_setting = 0;
            if (model.CanRedo && model.CanReSubmit && model.ratio_setting > 0)
            {
                if (model.exam_status == "0")
                {
                    blnCanGo = true;
                }
                else if (model.ratio_score < model.ratio_setting)
                {
                    blnCanGo = true;
                }
            }
            if (model.CanRedo && model.CanReSubmit && model.ratio_setting <= 0)
            {
                if (model.exam_status == "0")
                {
                    blnCanGo = true;
                }
                else
                {
                    if (model.status != "3")
                    {
                        blnCanGo = true;
                    }
                }
            }
            if (model.CanRedo && (!model.CanReSubmit) && model.ratio_setting <= 0)
            {
                if (model.exam_status == "0")
                {
                    blnCanGo = true;
                }
            }
            if (model.CanRedo && (!model.CanReSubmit) && model.ratio_setting > 0)
            {
                if (model.exam_status == "0")
                {
                    blnCanGo = true;
                }
            }
            if ((!model.CanRedo) && model.CanReSubmit)
            {
                if (model.status != "3")
                {
                    blnCanGo = true;
                }
            }
            if ((!model.CanRedo) && (!model.CanReSubmit))
            {
                if (model.exam_status == "0")
                {
                    if (model.status != "3")
                    {
                        blnCanGo = true;
                    }
                }
            }
            return blnCanGo;
        }
    }
}
