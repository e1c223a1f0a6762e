/*
 * Carries a single key string, fixed at construction.
 */
namespace ST.Common
{
    public class ExamKeyBoardMessage
    {
        public string Key { get; private set; }

        public ExamKeyBoardMessage(string _Key)
        {
            Key = _Key;
        }
    }
}
