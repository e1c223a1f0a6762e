/*
 * File extension constants, stored with their leading dot for name matching.
 */
namespace ST.Common
{
    public class FileSuffixs
    {
        public const string MP4 = ".mp4";
    }
}
