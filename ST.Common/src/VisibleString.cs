/*
 * Visibility state names held as string constants: visible, hidden, collapsed.
 */
namespace ST.Common
{
    public class VisibleString
    {
        public const string Visible = "Visible";
        public const string Hidden = "Hidden";
        public const string Collapsed = "Collapsed";
    }
}
