/*
 * An observable list of Dictation items that raises change events on add, remove or reset; it
 * starts empty or filled from a sequence.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace ST.Common.Models
{
    public class DictationHistoryCollection : ObservableCollection<Dictation>
    {
        public DictationHistoryCollection()
        { }
        public DictationHistoryCollection(IEnumerable<Dictation> sourceList) : base(sourceList)
        { }
    }
}
