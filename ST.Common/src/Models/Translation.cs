/*
 * Models one translation for data binding: source and target text, their languages, creation and
 * change times, and a secondary-source flag. Each setter stores the value and raises
 * PropertyChanged with the property's name, even if the value is unchanged. IsSecondarySource is
 * the one property that raises nothing.
 */
using System;
using System.ComponentModel;

namespace ST.Common.Models
{
    public class Translation : INotifyPropertyChanged
    {
        #region Public Properties
        /// <summary>
        /// Defaults to local time at construction; no setter here updates it when content or
        /// languages change.
        /// </summary>
        private DateTime _changed = DateTime.Now;
        public DateTime Changed
        {
            get
            {
                return _changed;
            }
            set
            {
                _changed = value;
                NotifyPropertyChanged("Changed");
            }
        }

        /// <summary>
        /// Read from DateTime.Now separately from Changed, so the two may differ slightly on a new
        /// instance.
        /// </summary>
        private DateTime _created = DateTime.Now;
        public DateTime Created
        {
            get
            {
                return _created;
            }
            set
            {
                _created = value;
                NotifyPropertyChanged("Created");
            }
        }

        /// <summary>
        /// Setting this raises no PropertyChanged event, so a binding sees a new value only when it
        /// rereads the property.
        /// </summary>
        private bool _isSecondarySource = false;
        public bool IsSecondarySource
        {
            get
            {
                return _isSecondarySource;
            }
            set
            {
                _isSecondarySource = value;
            }
        }

        /// <summary>
        /// Starts empty, whereas TargetContent starts null until assigned.
        /// </summary>
        private string _sourceContent = string.Empty;
        public string SourceContent
        {
            get
            {
                return _sourceContent;
            }
            set
            {
                _sourceContent = value;
                NotifyPropertyChanged("SourceContent");
            }
        }

        /// <summary>
        /// Defaults to a blank Language, as does TargetLanguage, so it is non-null until a caller
        /// assigns null.
        /// </summary>
        private Language _sourceLanguage = new Language();
        public Language SourceLanguage
        {
            get
            {
                return _sourceLanguage;
            }
            set
            {
                _sourceLanguage = value;
                NotifyPropertyChanged("SourceLanguage");
            }
        }

        private string _targetContent;
        public string TargetContent
        {
            get
            {
                return _targetContent;
            }
            set
            {
                _targetContent = value;
                NotifyPropertyChanged("TargetContent");
            }
        }

        private Language _targetLanguage = new Language();
        public Language TargetLanguage
        {
            get
            {
                return _targetLanguage;
            }
            set
            {
                _targetLanguage = value;
                NotifyPropertyChanged("TargetLanguage");
            }
        }
        #endregion

        #region Events

        public event PropertyChangedEventHandler PropertyChanged;
        /// <summary>
        /// Changes notification handler
        /// </summary>
        private void NotifyPropertyChanged([System.Runtime.CompilerServices.CallerMemberName] String propertyName = "")
        {
            // With no subscribers the event field is null and the notification is skipped.
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
        #endregion
    }
}
