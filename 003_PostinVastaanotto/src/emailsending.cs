/*
 * Opens a prefilled Outlook message for a package and then records the mailing in unclaimed.xml.
 * SendEmail trims the code, parses it into a PostalDelivery, fills the subject and body from
 * settings templates, and shows the message modally. It then calls UpdateXml, which appends a
 * Mailed element with the send time and receiver details under the matching Delivery node.
 * XPathLiteral quotes the code so it can go inside the XPath predicate.
 */
using Microsoft.Office.Interop.Outlook;
using System;
using System.Windows.Forms;

namespace PostinVastaanotto {
    class emailsending {        
        public void SendEmail(string code, Receiver receiver) {
            // Keeps only the text before the first space, so "ABC 123" becomes "ABC". With no
            // space, IndexOf gives -1 and Remove throws.
            int remove_this = code.IndexOf(' ');
            code = code.Remove(remove_this);

            DataParser p = new DataParser();
            PostalDelivery pp = p.ParseToPackage(code);
            Microsoft.Office.Interop.Outlook.Application oApp = new Microsoft.Office.Interop.Outlook.Application();
            Microsoft.Office.Interop.Outlook.MailItem mailItem = (Microsoft.Office.Interop.Outlook.MailItem)oApp.CreateItem(Microsoft.Office.Interop.Outlook.OlItemType.olMailItem);

            if (pp.cold)
                mailItem.Subject = ReplaceText(Properties.Settings.Default.EmailCold, pp);
            else
                mailItem.Subject = ReplaceText(Properties.Settings.Default.EmailTopic, pp);

            mailItem.To = receiver.EmailAddress;
            mailItem.Body = ReplaceText(Properties.Settings.Default.EmailText, pp);
            // The modal display blocks, so the XML is written only after the message window
            // closes.
            mailItem.Display(true);

            UpdateXml(code, receiver);
        }
        /// <summary>
        /// Every occurrence of each placeholder is replaced.
        /// </summary>
        private string ReplaceText(string textwithreplace, PostalDelivery package) {
            string ret = textwithreplace.Replace("#CODE#", package.packagecode);
            ret = ret.Replace("#RECEIVER#", package.receiver);
            ret = ret.Replace("#SENDER#", package.sender);
            return ret;
        }    
        private void UpdateXml(string code, Receiver receiver) {
            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
            doc.XmlResolver = null;

            string path = System.IO.Directory.GetCurrentDirectory();
            path += @"\unclaimed.xml";
            doc.Load(path);
            // Selects the first Delivery under Root whose PackageCode attribute equals the trimmed
            // code.
            string xmlpathnode = "/Root/Delivery[@PackageCode=" + XPathLiteral(code) + "]";
            System.Xml.XmlNode node = doc.SelectSingleNode(xmlpathnode);

            System.Xml.XmlNode mailed = doc.CreateNode(System.Xml.XmlNodeType.Element, "Mailed", null);

            System.Xml.XmlAttribute attr = doc.CreateAttribute("SendTime");
            // The send time uses the 24-hour clock.
            attr.Value = DateTime.Now.ToString("ddMMyyHHmm");
            mailed.Attributes.Append(attr);

            // GetArray returns name, department, email and phone in that order.
            string[] mail_array = receiver.GetArray();

            System.Xml.XmlNode receiver_name = doc.CreateNode(System.Xml.XmlNodeType.Element, "Name", null);
            receiver_name.InnerText = mail_array[0];

            System.Xml.XmlNode department = doc.CreateNode(System.Xml.XmlNodeType.Element, "Department", null);
            department.InnerText = mail_array[1];

            System.Xml.XmlNode email_address = doc.CreateNode(System.Xml.XmlNodeType.Element, "EmailAddress", null);
            email_address.InnerText = mail_array[2];

            System.Xml.XmlNode phone = doc.CreateNode(System.Xml.XmlNodeType.Element, "Phone", null);
            phone.InnerText = mail_array[3];
            
            mailed.AppendChild(receiver_name);
            mailed.AppendChild(department);
            mailed.AppendChild(email_address);
            mailed.AppendChild(phone);

            // If no Delivery matched, node is null and this call throws before the file is saved.
            node.AppendChild(mailed);

            doc.Save(path);
            
        }
        /// <summary>
        /// XPath 1.0 string literals have no escape character. The value is wrapped in double
        /// quotes, or in single quotes if it contains a double quote. If it has both kinds, it is
        /// split around each double quote with concat, so a"b' becomes concat("a", '"', "b'").
        /// </summary>
        private static string XPathLiteral(string value) {
            if (value.IndexOf('"') < 0)
                return "\"" + value + "\"";
            if (value.IndexOf('\'') < 0)
                return "'" + value + "'";
            return "concat(\"" + value.Replace("\"", "\", '\"', \"") + "\")";
        }
    }
}
