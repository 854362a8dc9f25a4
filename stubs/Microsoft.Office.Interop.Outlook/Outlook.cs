// Stand-in for Outlook's interop assembly, which can't be had here. It holds only what the
// desktop program calls. Display shows and sends nothing: it writes the mail (To, Subject, Body)
// as a text file into the outbox folder under the working folder, so that a run can be read.
using System;
using System.IO;

namespace Microsoft.Office.Interop.Outlook
{
    public enum OlItemType
    {
        olMailItem = 0
    }

    public class Application
    {
        public object CreateItem(OlItemType ItemType)
        {
            return new MailItem();
        }
    }

    public class MailItem
    {
        public string To;
        public string Subject;
        public string Body;

        public void Display(bool Modal)
        {
            string outbox = Path.Combine(Directory.GetCurrentDirectory(), "outbox");
            Directory.CreateDirectory(outbox);
            string name = DateTime.Now.ToString("yyyyMMddHHmmssfff") + ".txt";
            File.WriteAllText(Path.Combine(outbox, name), "To: " + To + Environment.NewLine + "Subject: " + Subject + Environment.NewLine + Environment.NewLine + Body);
        }
    }
}
