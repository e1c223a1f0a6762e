/*
 * Lists contact kinds as named constants, numbered from zero in declaration order.
 */
namespace ST.Common.Models.Chat
{
    public enum ContactType
    {
        Facebook,
        HearingImpairedUser,
        PhoneNumber,
        WindowsUser,
        GarreRex,
        AOL,
        Yahoo,
        Google
    }
}
