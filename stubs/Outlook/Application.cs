// Stand-in for Outlook.Application, the mail program that MapiMailClient (MapiClient) creates by
// CreateObject("Outlook.Application") and drives by late binding. Mono's CreateObject finds this
// class by its full name in the assemblies beside the caller.
namespace Outlook
{
    public class Application
    {
        private NameSpace _session;

        // The MAPI session: the profile read from Outlook.xml in the user data folder.
        public NameSpace Session
        {
            get
            {
                if (_session == null) _session = new NameSpace(Profile.Load(Profile.DefaultPath));
                return _session;
            }
        }

        public NameSpace GetNamespace(string type)
        {
            if (type != "MAPI") throw new System.ArgumentException("Unknown namespace type: " + type, "type");
            return Session;
        }

        // 0 = olMailItem, the only item type the callers create.
        public MailItem CreateItem(int itemType)
        {
            if (itemType != 0) throw new System.ArgumentOutOfRangeException("itemType");
            return new MailItem(Session.Profile);
        }
    }
}
