/*
 * Holds print page margins as integers, plus header and footer distances that fall back to the top
 * and bottom margins when their use flags are off. It also tracks whether any value changed since
 * the Saved flag was last set. The four margin setters and the header and footer setters clear
 * Saved only when the new value differs, so assigning the same value keeps it true. Clone gives a
 * copy that carries the current Saved state.
 */
using System.Windows.Forms;

namespace Belnedex.ExBook.EC
{
    public class PrintPageMargin
    {
         private int _left = 20;
        public int Left
        {
            get { return _left; }
            set { if(_left != value) { _left = value; _saved = false; } }
        }

        private int _top = 20;
        public int Top
        {
            get { return _top; }
            set { if( _top != value) { _top = value; _saved = false; } }
        }

        private int _right = 5;
        public int Right
        {
            get { return _right; }
            set { if(_right != value) { _right = value; _saved = false; } }
        }

        private int _bottom = 5;
        public int Bottom
        {
            get { return _bottom; }
            set { if(_bottom != value) { _bottom = value; _saved = false; } }
        }

        private int _header = 10;
        public int Header
        {
            // When UseHeader is false this returns the top margin, while the stored header value
            // is kept for when the flag is turned back on.
            get { if( _useHeader == false) return _top; return _header; }
            set { if( _header != value) { _header = value; _saved = false; } }
        }

        private int _footer = 10;
        public int Footer
        {
            // Same fallback as Header: with the flag off, Bottom is returned.
            get { if( _useFooter == false) return _bottom;  return _footer; }
            set { if( _footer != value) { _footer = value; _saved = false; } }
        }

        private bool _useHeader = true;
        public bool UseHeader
        {
            get { return _useHeader; }
            // Changing the flag does not clear Saved, even though it changes what Header returns.
            set { _useHeader = value; }
        }

        private bool _useFooter = true;
        public bool Usefooter
        {
            get { return _useFooter; }
            set { _useFooter = value; }
        }

        /// <summary>
        /// Decimal division keeps fractions: the default Left of 20 gives 2.0, and the default
        /// Right of 5 gives 0.5.
        /// </summary>
        public decimal Left_cm { get { return (decimal)Left / 10; } }
        public decimal Top_cm { get { return (decimal)Top / 10; } }
        public decimal Right_cm { get { return (decimal)Right / 10; } }
        public decimal Bottom_cm { get { return (decimal)Bottom / 10; } }

        private bool _saved = true;
        public bool Saved
        {
            get { return _saved; }
            set { _saved = value; }
        }

        public PrintPageMargin Clone()
        {
            // Every field is a value type, so the copy is fully independent of this instance,
            // Saved flag included.
            return ( this.MemberwiseClone() as PrintPageMargin);
        }
    }
}
