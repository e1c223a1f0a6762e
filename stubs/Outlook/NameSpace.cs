// Stand-in for Outlook's NameSpace (MAPI session), Folder, Items, Accounts and Account, written
// from the calls in MapiMailClient's MapiClient: Logon, GetDefaultFolder(10).Items, Accounts(*).SmtpAddress.
using System;
using System.Collections;
using System.Collections.Generic;

namespace Outlook
{
    public class NameSpace
    {
        internal NameSpace(Profile profile)
        {
            Profile = profile;
        }

        internal Profile Profile { get; private set; }

        // The profile is the file read when the session opens; there is no password or dialog.
        public void Logon(object profile = null, object password = null, object showDialog = null, object newSession = null)
        {
        }

        // 10 = olFolderContacts, the only default folder the callers open.
        public Folder GetDefaultFolder(int folderType)
        {
            if (folderType != 10) throw new ArgumentOutOfRangeException("folderType");
            return new Folder(Profile.ContactItems);
        }

        public Accounts Accounts
        {
            get { return new Accounts(Profile.Accounts); }
        }
    }

    public class Folder
    {
        internal Folder(IList items)
        {
            Items = new Items(items);
        }

        public Items Items { get; private set; }
    }

    public class Items : IEnumerable
    {
        private readonly IList _items;

        internal Items(IList items)
        {
            _items = items;
        }

        public IEnumerator GetEnumerator()
        {
            return _items.GetEnumerator();
        }
    }

    public class Accounts : IEnumerable
    {
        private readonly List<Account> _accounts;

        internal Accounts(List<Account> accounts)
        {
            _accounts = accounts;
        }

        public IEnumerator GetEnumerator()
        {
            return _accounts.GetEnumerator();
        }
    }

    public class Account
    {
        public string SmtpAddress { get; set; }
    }
}
