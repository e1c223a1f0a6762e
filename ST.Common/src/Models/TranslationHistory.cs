/*
 * Keeps a shared history of translation conversations: a lazily created instance exposes a
 * bindable collection, and replacing that collection raises PropertyChanged.
 */
using System.ComponentModel;
using System.Runtime.CompilerServices;

namespace ST.Common.Models
{
    public class TranslationHistory : INotifyPropertyChanged
    {
        public bool IsDesignTime { get; set; }

        private static TranslationHistory _current;
        private TranslationHistoryCollection _translations = new TranslationHistoryCollection();

        public TranslationHistory() { }

        /// <summary>
        /// Creates an instance on the first read if none is set; assigning null makes the next read
        /// create a fresh, empty history.
        /// </summary>
        public static TranslationHistory Current
        {
            get
            {
                if (_current == null)
                {
                    _current = new TranslationHistory();
                }
                return _current;
            }
            set
            {
                _current = value;
            }
        }

        public TranslationHistoryCollection Conversations
        {
            get
            {
                return _translations;
            }
            set
            {
                // Only replacing the whole collection notifies here; adds and removes are reported
                // by the collection's own CollectionChanged.
                _translations = value;
                this.NotifyPropertyChanged("Conversations");
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        private void NotifyPropertyChanged([CallerMemberName] string propertyName = "")
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
    }
}
