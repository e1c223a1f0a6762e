namespace ST.Common.Models
{
    /// <summary>
    /// One dictation kept in the history (DictationHistoryCollection).
    /// </summary>
    public class Dictation
    {
    }
}
