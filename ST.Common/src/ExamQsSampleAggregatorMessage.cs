/*
 * Wraps a SampleAggregator reference in a read-only message; the parameterless constructor leaves
 * it null.
 */
using VoiceRecorder.Audio;

namespace ST.Common
{
    public class ExamQsSampleAggregatorMessage
    {
        public SampleAggregator SampleAggregator { get; private set; }

        public ExamQsSampleAggregatorMessage()
        {
        }

        public ExamQsSampleAggregatorMessage(SampleAggregator sampleAggregator)
        {
            SampleAggregator = sampleAggregator;
        }
    }

}
