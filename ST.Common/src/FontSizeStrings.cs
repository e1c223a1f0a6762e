/*
 * Shared font sizes for words and phonetic symbols. They are static readonly ints rather than
 * constants, so callers read them at run time.
 */
namespace ST.Common
{
    public class FontSizeStrings
    {
        public FontSizeStrings()
        { }

        //单词大小
        public static readonly int BigWordSize = 28;
        public static readonly int SmallWordSize = 15;
        //音标大小
        public static readonly int BigSoundMarkSize = 12;
        public static readonly int SmallSoundMarSize = 16;
    }
}
