/*
 * Distinguishes instant-message conversations from telephone calls; InstantMessage, as zero, is
 * the default.
 */
namespace ST.Common.Models.Chat
{
    public enum ConversationType
    {
        InstantMessage,
        TelephoneCall
    }
}
