/*
 * Models one two-language translation conversation for data binding: primary and secondary
 * languages, timestamps and an ordered list of translations. Translate looks up language codes by
 * index, awaits the translation service and appends the result to Translations. The two wrapper
 * methods pick the direction by swapping languages and indices. Each property setter raises
 * PropertyChanged with its own name.
 */
using ST.Common.Lib;
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Threading.Tasks;

namespace ST.Common.Models
{
    public class TranslationConversation : INotifyPropertyChanged
    {
        private DateTime _changed;
        /// <summary>
        /// Defaults to construction time on the local clock, while _changed stays at
        /// default(DateTime) until assigned.
        /// </summary>
        private DateTime _created = DateTime.Now;
        /// <summary>
        /// Both languages start as new Language objects, so reading one before assignment does not
        /// yield null.
        /// </summary>
        private Language _primaryLanguage = new Language();
        private Language _secondaryLanguage = new Language();
        private ObservableCollection<Translation> _translations = new ObservableCollection<Translation>();

        public TranslationConversation() { }

        public TranslationConversation(Language sourceLanguage, Language targetLanguage)
        {
            PrimaryLanguage = sourceLanguage;
            SecondaryLanguage = targetLanguage;
        }

        public DateTime Changed
        {
            get
            {
                return this._changed;
            }

            set
            {
                this._changed = value;
                this.NotifyPropertyChanged("Changed");
            }
        }

        public DateTime Created
        {
            get
            {
                return this._created;
            }

            set
            {
                this._created = value;
                this.NotifyPropertyChanged("Created");
            }
        }

        public Translation LastTranslation
        {
            get
            {
                // Null when the conversation has no translations yet.
                return this.Translations.LastOrDefault();
            }
        }

        public Language PrimaryLanguage
        {
            get
            {
                return this._primaryLanguage;
            }

            set
            {
                this._primaryLanguage = value;
                this.NotifyPropertyChanged("PrimaryLanguage");
            }
        }

        public Language SecondaryLanguage
        {
            get
            {
                return this._secondaryLanguage;
            }

            set
            {
                this._secondaryLanguage = value;
                this.NotifyPropertyChanged("SecondaryLanguage");
            }
        }

        public ObservableCollection<Translation> Translations
        {
            get
            {
                return _translations;
            }

            set
            {
                _translations = value;
                this.NotifyPropertyChanged("Translations");
            }
        }

        public string LastSourceContent()
        {
            // Returns an empty string instead of indexing an empty list; with three items it reads
            // index 2.
            if (this.Translations.Count() > 0)
            {
                return this.Translations[this.Translations.Count() - 1].SourceContent;
            }
            return string.Empty;
        }

        public string LastTargetContent()
        {
            if (this.Translations.Count() > 0)
            {
                return this.Translations[this.Translations.Count() - 1].TargetContent;
            }
            return string.Empty;
        }

        /// <summary>
        /// iIndex and jIndex alone choose the codes sent to the service, so an out-of-range index
        /// throws before any call. The Language arguments are only stored on the result. If the
        /// service call throws, nothing is appended. The returned value is the Translations
        /// collection itself.
        /// </summary>
        public async Task<ObservableCollection<Translation>> Translate(string content, Language sourceLanguage, Language targetLanguage, bool isInverseTranslation, int iIndex, int jIndex)
        {
            string sourceCode = LanguageCode.TTSCode[iIndex];
            string targetCode = LanguageCode.TTSCode[jIndex];

            var translationService = new TranslationService();
            // The collection is captured before the await, so if Translations is replaced
            // meanwhile the result lands in the old collection.
            var translations = Translations;
            Translation translation = new Translation
            {
                Created = DateTime.Now,
                SourceContent = content,
                TargetContent = await translationService.Translate(content, sourceCode, targetCode, true)
            };
            translation.SourceLanguage = sourceLanguage;
            translation.TargetLanguage = targetLanguage;
            // Records the direction so consumers can tell secondary-to-primary entries apart.
            translation.IsSecondarySource = isInverseTranslation;
            translations.Add(translation);

            return translations;
        }

        public async Task<ObservableCollection<Translation>> TranslatePrimarySource(string content, Language sourceLanguage, Language targetLanguage, int iIndex, int jIndex)
        {
            return await Translate(content, sourceLanguage, targetLanguage, false, iIndex, jIndex);
        }

        public async Task<ObservableCollection<Translation>> TranslateSecondarySource(string content, Language sourceLanguage, Language targetLanguage, int iIndex, int jIndex)
        {
            // Swaps both languages and indices to translate from secondary to primary; with iIndex
            // 0 and jIndex 3 the source code is TTSCode[3] and the target TTSCode[0].
            return await Translate(content, targetLanguage, sourceLanguage, true, jIndex, iIndex);
        }

        public event PropertyChangedEventHandler PropertyChanged;

        private void NotifyPropertyChanged([CallerMemberName] string propertyName = "")
        {
            // Skips raising when no handler is attached, avoiding a null invocation.
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
    }
}
