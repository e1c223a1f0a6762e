// Stand-in for the Outlook mail profile: the accounts and contacts of this user, read from
// Outlook.xml in the user data folder (LocalApplicationData\Contoso Climate\SelectionTool\UserDatas),
// for example:
//   <Outlook PickupDirectory="/path/to/outbox">
//     <Account SmtpAddress="me@example.com" />
//     <Contact FullName="Ann Lee" Email1DisplayName="Ann" Email1Address="ann@example.com" />
//     <DistList DlName="Team"><Member Name="Bob" Address="bob@example.com" /></DistList>
//   </Outlook>
// PickupDirectory names the folder that sent mails are written to (default: UserDatas\Outbox).
// A missing file is a profile with no accounts and no contacts.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Xml.Linq;

namespace Outlook
{
    internal class Profile
    {
        internal readonly List<Account> Accounts = new List<Account>();
        internal readonly ArrayList ContactItems = new ArrayList();
        internal string PickupDirectory;

        internal static string UserDataDirectory
        {
            get
            {
                return Path.Combine(Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Contoso Climate"), "SelectionTool"), "UserDatas");
            }
        }

        internal static string DefaultPath
        {
            get { return Path.Combine(UserDataDirectory, "Outlook.xml"); }
        }

        internal static Profile Load(string path)
        {
            Profile profile = new Profile();
            profile.PickupDirectory = Path.Combine(UserDataDirectory, "Outbox");
            if (!File.Exists(path)) return profile;

            XElement root = XDocument.Load(path).Root;
            string pickup = (string)root.Attribute("PickupDirectory");
            if (!string.IsNullOrEmpty(pickup)) profile.PickupDirectory = pickup;
            foreach (XElement e in root.Elements())
            {
                switch (e.Name.LocalName)
                {
                    case "Account":
                        profile.Accounts.Add(new Account { SmtpAddress = (string)e.Attribute("SmtpAddress") ?? "" });
                        break;
                    case "Contact":
                        profile.ContactItems.Add(new ContactItem
                        {
                            FullName = (string)e.Attribute("FullName") ?? "",
                            Email1DisplayName = (string)e.Attribute("Email1DisplayName") ?? "",
                            Email1Address = (string)e.Attribute("Email1Address") ?? ""
                        });
                        break;
                    case "DistList":
                        DistListItem list = new DistListItem { DlName = (string)e.Attribute("DlName") ?? "" };
                        foreach (XElement m in e.Elements("Member"))
                        {
                            list.Members.Add(new Recipient { Name = (string)m.Attribute("Name") ?? "", Address = (string)m.Attribute("Address") ?? "" });
                        }
                        profile.ContactItems.Add(list);
                        break;
                }
            }
            return profile;
        }
    }
}
