/*
 * Carries a playing time, a total time and a prompt text, all read-only after construction. A call
 * with no arguments binds to the empty constructor, leaving 0, 0 and null.
 */
namespace ST.Common
{
    public class ExamQsCmdMessage
    {
        public int PlayingTime { get; private set; }

        public int TotalTime { get; private set; }

        public string PromptCommandText { get; private set; }

        public ExamQsCmdMessage()
        {
        }

        public ExamQsCmdMessage(int playingTime = 1, int totalTime = 1, string promptCommandText = "命令")
        {
            PlayingTime = playingTime;
            TotalTime = totalTime;
            PromptCommandText = promptCommandText;
        }
    }
}
