// Stand-in for Outlook's MailItem and Attachments, as MapiMailClient's MapiClient fills and sends them:
// To/CC/BCC ("; "-separated), Subject, Body, Attachments.Add(path, 1), SendUsingAccount, Send.
// Send writes the mail as an .eml file into the profile's pickup folder through
// System.Net.Mail's SmtpClient (SpecifiedPickupDirectory), with X-Sender/X-Receiver envelope headers.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Mail;

namespace Outlook
{
    public class MailItem
    {
        private readonly Profile _profile;

        internal MailItem(Profile profile)
        {
            _profile = profile;
            Attachments = new Attachments();
        }

        public string To { get; set; }
        public string CC { get; set; }
        public string BCC { get; set; }
        public string Subject { get; set; }
        public string Body { get; set; }
        public Attachments Attachments { get; private set; }

        // An Account, or its SMTP address.
        public object SendUsingAccount { get; set; }

        public void Send()
        {
            Account account = SendUsingAccount as Account;
            string from = account != null ? account.SmtpAddress : Convert.ToString(SendUsingAccount);
            if (string.IsNullOrEmpty(from) && _profile.Accounts.Count > 0) from = _profile.Accounts[0].SmtpAddress;
            if (string.IsNullOrEmpty(from)) throw new InvalidOperationException("No account to send from.");

            using (MailMessage message = new MailMessage())
            {
                message.From = new MailAddress(from);
                AddAddresses(message.To, To);
                AddAddresses(message.CC, CC);
                AddAddresses(message.Bcc, BCC);
                message.Subject = Subject ?? "";
                message.Body = Body ?? "";
                // The envelope, as a pickup service reads it: Bcc recipients are kept only here.
                message.Headers.Add("X-Sender", from);
                foreach (MailAddress receiver in message.To.Concat(message.CC).Concat(message.Bcc))
                {
                    message.Headers.Add("X-Receiver", receiver.Address);
                }
                foreach (string path in Attachments.Paths)
                {
                    message.Attachments.Add(new Attachment(path));
                }

                Directory.CreateDirectory(_profile.PickupDirectory);
                using (SmtpClient client = new SmtpClient())
                {
                    client.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory;
                    client.PickupDirectoryLocation = _profile.PickupDirectory;
                    client.Send(message);
                }
            }
        }

        private static void AddAddresses(MailAddressCollection collection, string addresses)
        {
            if (string.IsNullOrEmpty(addresses)) return;
            foreach (string address in addresses.Split(';'))
            {
                if (address.Trim().Length > 0) collection.Add(address.Trim());
            }
        }
    }

    public class Attachments
    {
        internal readonly List<string> Paths = new List<string>();

        // 1 = olByValue: the file is copied into the mail.
        public void Add(object source, object type = null)
        {
            Paths.Add(Convert.ToString(source));
        }
    }
}
