/*
 * Carries one audio string, set once through the constructor.
 */
namespace ST.Common
{
    public class FirstPlayAudioMessage
    {
        public string AudioStr { get; private set; }

        public FirstPlayAudioMessage(string _AudioStr)
        {
            AudioStr = _AudioStr;
        }
    }
}
