/*
 * Text alignment names held as string constants, spelled exactly as compared.
 */
namespace ST.Common
{
    public class TextAlignString
    {
        public const string Left = "Left";
        public const string Right = "Right";
        public const string Center = "Center";
        public const string Justify = "Justify";
    }
}
