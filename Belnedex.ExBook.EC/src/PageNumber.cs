/*
 * Keeps a page counter that starts at 1 and may be shown with a text prefix, optionally linked to
 * a second counter that advances with it.
 */
namespace Belnedex.ExBook.EC
{
    /// <summary>
    /// 連番のページ番号を扱うクラス
    /// </summary>
    public class PageNumber
    {
        /// <summary>
        /// Linked counter; IncrementNumber advances it too, so a chain of links all advance
        /// together.
        /// </summary>
        private PageNumber _serialPageNumber = null;
        private int _number = 1;
        private string _numberPrefix;

        /// <summary>
        /// ページ番号を初期化します。
        /// </summary>
        public PageNumber()
        {
        }

        /// <summary>
        /// ページ番号情報を初期化します。
        /// </summary>
        /// <param name="numberPrefix">ページ番号に付けられる記号です。</param>
        public PageNumber(string numberPrefix, PageNumber serialPageNumber)
        {
            this._numberPrefix = numberPrefix;
            this._serialPageNumber = serialPageNumber;
        }

        /// <summary>
        /// ページ番号情報を取得します。
        /// </summary>
        public object Number
        {
            get
            {
                object number = null;
                // With prefix "P" and number 3 the result is the string "P3"; with a null or empty
                // prefix it is the int 3, boxed.
                if (this._numberPrefix != null
                    && this._numberPrefix.Length != 0)
                {
                    number = this._numberPrefix + _number.ToString();
                }
                else
                {
                    number = this._number;
                }

                return number;
            }
        }

        /// <summary>
        /// 連動するページ情報を取得します。
        /// </summary>
        /// <returns>連動ページ情報</returns>
        public object SerialNumber
        {
            get
            {
                object number = null;
                // Null when no counter is linked.
                if (this._serialPageNumber != null)
                {
                    number = this._serialPageNumber.Number;
                }

                return number;

            }
        }

        /// <summary>
        /// ページ番号を次に進めます。
        /// </summary>
        public void IncrementNumber()
        {
            this._number++;

            if (_serialPageNumber != null)
            {
                this._serialPageNumber.IncrementNumber();
            }
        }
    }
}
