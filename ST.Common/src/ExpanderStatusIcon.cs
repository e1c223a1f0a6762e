/*
 * Icon names for an expander's expanded-up and collapsed-down states.
 */
namespace ST.Common
{
    public class ExpanderStatusIcon
    {
        public const string ExpandUp = "AppleKeyboardControl";
        public const string ExpandDown = "ExpandMore";
    }
}
