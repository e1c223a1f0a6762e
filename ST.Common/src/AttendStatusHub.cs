/*
 * Integer attendance status filters numbered 0 to 3: all, unfinished, finished, expired.
 */
namespace ST.Common
{
    public class AttendStatusHub
    {
        public const int All = 0;
        public const int UnFinished = 1;
        public const int Finished = 2;
        public const int Expired = 3;
    }
}
