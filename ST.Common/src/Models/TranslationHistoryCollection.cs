/*
 * Names an observable collection of conversations, adding nothing beyond ObservableCollection's
 * change notifications.
 */
using System.Collections.ObjectModel;

namespace ST.Common.Models
{
    public class TranslationHistoryCollection : ObservableCollection<TranslationConversation>
    {
        public TranslationHistoryCollection() { }
    }
}
