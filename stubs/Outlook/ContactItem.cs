// Stand-in for Outlook's ContactItem, DistListItem and Recipient: the entries of the contacts
// folder as MapiMailClient's MapiClient reads them (Class 40 contact, Class 69 distribution list).
using System.Collections.Generic;

namespace Outlook
{
    public class ContactItem
    {
        // 40 = olContact
        public int Class
        {
            get { return 40; }
        }

        public string FullName { get; set; }
        public string Email1DisplayName { get; set; }
        public string Email1Address { get; set; }
    }

    public class DistListItem
    {
        internal readonly List<Recipient> Members = new List<Recipient>();

        // 69 = olDistributionList
        public int Class
        {
            get { return 69; }
        }

        public string DlName { get; set; }

        public int MemberCount
        {
            get { return Members.Count; }
        }

        // 1-based, as the callers count.
        public Recipient GetMember(int index)
        {
            return Members[index - 1];
        }
    }

    public class Recipient
    {
        public string Name { get; set; }
        public string Address { get; set; }
    }
}
