/*
 * Keeps a parcel register in XML files under the working directory. Lines of received.csv become
 * Delivery elements in unclaimed.xml. Lines of claim.csv, or rows entered by hand, move deliveries
 * into a per-day claim log, logs\ddMMyyclaimed.xml, where each entry gets a Pickup child. Two
 * marker files hold one "#code#" line per parcel code: packetcodes.txt keeps an arrived code from
 * being added to unclaimed.xml again, and ParseClaimedCodes purges every code in claimedcodes.txt
 * from unclaimed.xml. Both CSV inputs are read from the FileFolder setting and deleted once
 * processed, and each step appends a line to eventlog.log through WriteLog.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;

namespace PostinVastaanotto
{
    class DataParser
    {
        /// <summary>
        /// Processes claim.csv one line at a time. Each line needs at least three ';' fields:
        /// pickup time at 0, parcel code at 1 and claimant name at 2, which is how the code lookup
        /// and GeneratePickup read them. Whether or not claim.csv exists, the run ends in
        /// ParseClaimedCodes, so unclaimed.xml is also cleared of codes claimed earlier or by hand.
        /// </summary>
        public void ParseClaimed()
       {
            //Tää funktio lukee eLomakkeet.fi -järjestelmästä exportatun csv- tiedoston ja tietoboossin tuottaman nouto.csv- tiedoston (tulkittuna)


            DataParser.WriteLog("Parsitaan haetut paketit tiedostosta.");

            string strPostDataFile = "";
            // The setting may or may not end in a backslash, and either way exactly one separator
            // ends up before the file name; a folder setting of C:\in gives C:\in\claim.csv.
            if (!PostinVastaanotto.Properties.Settings.Default.FileFolder.EndsWith(@"\")) {
                strPostDataFile= PostinVastaanotto.Properties.Settings.Default.FileFolder + @"\claim.csv";
            }
            else
            {
                strPostDataFile = PostinVastaanotto.Properties.Settings.Default.FileFolder + @"claim.csv";
            }
            if (!File.Exists(strPostDataFile))
            {
                DataParser.WriteLog("Tiedostoa claim.csv ei löytynyt.");
                ParseClaimedCodes();
                return;
            }
            // The using block closes claim.csv also when a line or a load throws.
            using (StreamReader streamReader = new StreamReader(strPostDataFile, Encoding.Default))
            {
            XmlDocument xmlDocTakenList = new XmlDocument(); //XML-paketti, jossa noudetut paketit
            // The log name is the current date as two-digit day, month and year followed by
            // claimed.xml. An existing file for today is loaded first, so the day's earlier claims
            // are kept when it is saved again.
            string LogFile = DateTime.Today.ToString("ddMMyy") + "claimed.xml";
            // All data files except the two CSV inputs are resolved against the current working
            // directory, so starting the program from another folder reads and writes a different
            // set of files.
            string LocalDirectory = Directory.GetCurrentDirectory();
            LocalDirectory += @"\logs\";
            if (!Directory.Exists(LocalDirectory))
            {
                Directory.CreateDirectory(LocalDirectory);
            }
            LocalDirectory += LogFile;
           
            if (File.Exists(LocalDirectory))
            {
                xmlDocTakenList.Load(LocalDirectory);
            }
            else
            {
                // A new log starts as a bare Root element, which the appends below need as
                // DocumentElement.
                xmlDocTakenList.AppendChild(xmlDocTakenList.CreateElement("Root"));
            }
                XmlDocument deliveriesDoc = new XmlDocument();
            string deliveriesPath = Directory.GetCurrentDirectory();
            deliveriesPath += @"\unclaimed.xml";
            // unclaimed.xml is optional here. Without it, deliveriesDoc has no root element and
            // every line takes the first branch below.
            if (File.Exists(deliveriesPath))
            {
                deliveriesDoc.Load(deliveriesPath);
            }
            string Line;
                while ((Line = streamReader.ReadLine()) != null)
            {
                string[] linecontents = Line.Split(';');
                // If a line has fewer than two fields, this throws. claim.csv is then left in
                // place and neither XML file is saved, but codes from earlier lines may already be
                // in claimedcodes.txt.
                string packetCode = linecontents[1];
                // The XPath selects the Delivery whose PackageCode attribute equals the code, so
                // code ABC1 gives /Root/Delivery[@PackageCode="ABC1"]. The same path is used
                // against both documents.
                string findPath = "/Root/Delivery[@PackageCode=\"" + packetCode + "\"]";
                if (deliveriesDoc.DocumentElement == null)
                {
                    DataParser.WriteLog("Löydetty paketti " + packetCode + ", hakemattomien pakettien listaa ei löytynyt.");
                    // With no delivery list, a placeholder Delivery is built. Slot 0 is the
                    // current time as ddMMyyHHmm, slot 1 is the code, slots 2 to 6 are empty and
                    // slot 7 is Cold "False", which fills the eight-slot layout
                    // GenerateDropoffNode reads.
                    XmlNode deliveryNode = GenerateDropoffNode(new string[] { DateTime.Now.ToString("ddMMyyHHmm"), packetCode, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, "False" }, xmlDocTakenList);
                    deliveryNode.AppendChild(GeneratePickup(linecontents, xmlDocTakenList));
                    // The new node is not yet in the log, so this lookup only finds entries from
                    // earlier runs or earlier lines. When a code is claimed a second time, the
                    // first entry is kept and the new one is dropped.
                    if (xmlDocTakenList.SelectSingleNode(findPath) == null)
                    {
                        DataParser.WriteLog("Lisätään noodi noudettujen pakettien tiedostoon.");
                        xmlDocTakenList.DocumentElement.AppendChild(deliveryNode);
                    }
                    // The code is recorded as claimed even when the log already had it, because
                    // AddClaimedCode skips codes it already holds.
                    AddClaimedCode(packetCode);
                        continue;
                }
                XmlNode packetNode = deliveriesDoc.SelectSingleNode(findPath);
                // A code that is not in unclaimed.xml gets the same placeholder delivery as the
                // branch above.
                if (packetNode == null)
                {
                    DataParser.WriteLog("Löydetty paketti " + packetCode + ", hakemattomien listasta ei löytynyt paketin kooodia.");
                    //Ei löydetty pakettia jota nouto.csv:ssä oli listattu --> luodaan omalla tiedolla uusi paketti
                    XmlNode deliveryNode = GenerateDropoffNode(new string[] { DateTime.Now.ToString("ddMMyyHHmm"), packetCode, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, "False" }, xmlDocTakenList);
                    deliveryNode.AppendChild(GeneratePickup(linecontents, xmlDocTakenList));
                    if (xmlDocTakenList.SelectSingleNode(findPath) == null)
                    {
                        DataParser.WriteLog("Lisätään noodi noudettujen pakettien tiedostoon.");
                        xmlDocTakenList.DocumentElement.AppendChild(deliveryNode);
                    }
                    AddClaimedCode(packetCode);

                }
                else //Paketti löytyi.
                {
                    DataParser.WriteLog("Löydetty paketti " + packetCode + ", hakemattomien listasta löytyi vastaavuus.");
                    //Kopsataan löytynyt paketti 
                    XmlNode node2 = xmlDocTakenList.ImportNode(packetNode, true);
                    //Ja lisätään kopsattuun pakettiin postinvastaanottajan tunniste
                    node2.AppendChild(GeneratePickup(linecontents, xmlDocTakenList));
                    //Ja sitten (siinä tapauksessa että pakettitunniste ja postinvastaanottajan nimi eivät ole jo listassa)
                    //kirjoitetaan pakettinoodi talteen eli lisätään noudettuihin.
                    if (!xmlDocTakenList.DocumentElement.InnerXml.Contains(node2.OuterXml))
                    {
                        DataParser.WriteLog("Lisätään noodi noudettujen pakettien tiedostoon.");
                        xmlDocTakenList.DocumentElement.AppendChild(node2);
                        AddClaimedCode(packetCode);

                    }
                    // The delivery is removed from unclaimed.xml even when it was skipped as a
                    // duplicate. The removal reaches disk only through the save after the loop.
                    deliveriesDoc.DocumentElement.RemoveChild(packetNode);
                    

                }

            }
            DataParser.WriteLog("Tallennetaan noudetut tiedostoon: " + LocalDirectory);
            // The log is saved before claim.csv is deleted, so if the save throws, the input stays
            // in place for a later run.
            xmlDocTakenList.Save(LocalDirectory);
            // Closing the reader releases claim.csv before File.Delete. The using block's later
            // Dispose does nothing more on a closed reader.
            streamReader.Close();
            File.Delete(strPostDataFile);
            DataParser.WriteLog("Tallennetaan poistot tiedostoon: " + deliveriesPath);
            // unclaimed.xml is written back only when it was loaded; a document without a root
            // element cannot be saved.
            if (deliveriesDoc.DocumentElement != null)
                deliveriesDoc.Save(deliveriesPath);
            // ParseClaimedCodes loads unclaimed.xml from disk again, so it sees the removals that
            // were just saved.
            ParseClaimedCodes();
            }
    }
        /// <summary>
        /// Exports the claim log for the day given by startstring, which DateTime.Parse reads under
        /// the current culture, to a file the user picks. A string that does not parse throws
        /// before any message or dialog appears.
        /// </summary>
        public void CreateClaimedCSV(string startstring)
        {
            //Tallentaa claimed.xml-tiedoston nouto.csv-formaatissa
            DateTime startdate = DateTime.Parse(startstring);
            string logdirectory = Directory.GetCurrentDirectory();
            logdirectory += @"\logs\";
            if (!Directory.Exists(logdirectory))
            {
                System.Windows.Forms.MessageBox.Show("Logihakemisto puuttuu", "Virhetilanne", System.Windows.Forms.MessageBoxButtons.OK); //karmiva tilanne, pitäisi aina olla.
                return;
            }
            string csvContent = @"Pakettikoodi;Saaja;Kuittaaja;Noutoaika" + Environment.NewLine;
            // The file name is built the same way ParseClaimed builds it, so only a day on which
            // something was claimed has a log to export.
            string claimedfile = logdirectory + startdate.ToString("ddMMyy") + @"claimed.xml";
            XmlDocument doc = new XmlDocument();
            if (File.Exists(claimedfile))
            {
                doc.Load(claimedfile);
                //Process for selecting
                XmlNode root = doc.DocumentElement;
                // Each child of Root is read as having a PackageCode attribute and
                // Department/Receiver, Pickup/Name and Pickup/PickupDate elements. Placeholder
                // deliveries carry an empty Receiver, so their second field is empty.
                XmlNodeList nodelist = root.ChildNodes;
                foreach (XmlNode node in nodelist)
                {
                    XmlAttribute packageattribute = node.Attributes["PackageCode"];
                    string packetcode = packageattribute.InnerText;
                    string receiver = node.SelectSingleNode(@"./Department/Receiver").InnerText;
                    string claimant = node.SelectSingleNode(@"./Pickup/Name").InnerText;
                    string pickuptime = node.SelectSingleNode(@"./Pickup/PickupDate").InnerText;
                    // Values are joined with ';' as they stand, giving one row per log entry in
                    // the header's order. Code ABC1 for receiver R, claimed by N at time T, gives
                    // ABC1;R;N;T.
                    csvContent = csvContent + packetcode + ";" + receiver + ";" + claimant + ";" + pickuptime + Environment.NewLine;

                }

            }
            else
            {
                System.Windows.Forms.MessageBox.Show("Logitiedosto puuttuu", "Virhetilanne", System.Windows.Forms.MessageBoxButtons.OK); //karmiva tilanne, pitäisi aina olla. 
                return;
            }
            System.Windows.Forms.SaveFileDialog saveDialog = new System.Windows.Forms.SaveFileDialog();
            saveDialog.Filter = "CSV file|*.csv";
            saveDialog.Title = "Tallenna CSV";
            // The dialog result is not checked. A cancelled dialog leaves FileName empty,
            // File.Exists returns false for an empty path, and the check below then writes
            // nothing.
            saveDialog.ShowDialog();
            string csvfile = saveDialog.FileName;
            if (File.Exists(csvfile))
            {
                // Any existing target file is deleted first, so the export replaces it completely.
                File.Delete(csvfile);
            }
            if (csvfile != "")
            {
                StreamWriter streamWriter = new StreamWriter(csvfile);
                streamWriter.Write(csvContent);
                streamWriter.Close();
            }
        }
       

        /// <summary>
        /// Writes every delivery in unclaimed.xml, mailed or not, to unclaimed.csv in the working
        /// directory, replacing any earlier copy. Each row is built from the PostalDelivery that
        /// ParseToPackage returns for the code.
        /// </summary>
        public void CreateUnclaimedCSV()
        {
            //Tallentaa unclaimed.xml-tiedoston sisällön
            List<PostalDelivery> deliveries = ReturnUnclaimed(true);
            //Define the delimiter... or the standard, semicolon
            
            string CSVContent = "Pakettikoodi;Saaja;Sähköpostin saaja" + Environment.NewLine;
            foreach (PostalDelivery post in deliveries)
            {
                CSVContent = CSVContent + post.packagecode + ";" + post.receiver + ";" + post.emailreceiver + Environment.NewLine;
            }
            string CSV = Directory.GetCurrentDirectory() + @"\unclaimed.csv";
            if (File.Exists(CSV))
            {
                File.Delete(CSV);
            }
            StreamWriter CSVWriter = new StreamWriter(CSV);
            CSVWriter.Write(CSVContent);
            CSVWriter.Close();
        }
        /// <summary>
        /// Manual counterpart of the CSV run for a single parcel. columns follows the claim.csv
        /// layout: 0 pickup time, 1 code, 2 claimant name. It goes through the same three cases but
        /// does not call ParseClaimedCodes, and in the code-not-found case it adds the code to
        /// claimedcodes.txt only when the log gains a new entry.
        /// </summary>
        public void ParseClaimed(string[] columns)
        {
            DataParser.WriteLog("Kirjataan käsin paketti noudetuksi");
            //Tämä funktio lisää manuaaleja pakettien noudetuksi merkkejä tai luo noutotiedoston manuaalisesti annetuista parametreista
            XmlDocument xmlDocTakenList = new XmlDocument(); //XML-paketti, jossa noudetut paketit
            // Same per-day log file as the CSV run, so manual and CSV claims of one day share a
            // single log.
            string LogFile = DateTime.Today.ToString("ddMMyy") + "claimed.xml";
            string LocalDirectory = Directory.GetCurrentDirectory();
            LocalDirectory += @"\logs\";
            if (!Directory.Exists(LocalDirectory))
            {
                Directory.CreateDirectory(LocalDirectory);
            }
            LocalDirectory += LogFile;
            if (File.Exists(LocalDirectory))
            {
                xmlDocTakenList.Load(LocalDirectory);
            }
            else
            {
                xmlDocTakenList.AppendChild(xmlDocTakenList.CreateElement("Root"));
            }
            string packetCode;
            XmlDocument xmlDocDeliveryList = new XmlDocument();
            string deliveriesPath = Directory.GetCurrentDirectory();
            deliveriesPath += @"\unclaimed.xml";
            if (File.Exists(deliveriesPath))
            {
                xmlDocDeliveryList.Load(deliveriesPath);
            }
            //Luetaan rivi ja sen jälkeen luodaan nouto-XML-elementti.
            
            packetCode = columns[1];
            string findPath = "/Root/Delivery[@PackageCode=\"" + packetCode + "\"]";
            // With no unclaimed.xml, the delivery list has no root, so a placeholder delivery is
            // logged instead.
            if (xmlDocDeliveryList.DocumentElement == null)
            {
                DataParser.WriteLog("Kirjataan paketti " + packetCode + " noudetuksi, saapuneiden pakettien listaa ei löytynyt.");
                XmlNode deliveryNode = GenerateDropoffNode(new string[] { DateTime.Now.ToString("ddMMyyHHmm"), packetCode, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, "False" }, xmlDocTakenList);
                deliveryNode.AppendChild(GeneratePickup(columns, xmlDocTakenList));
                DataParser.WriteLog("Noodin lisäys kantaan");
                // A code already in today's log is not added again.
                if (xmlDocTakenList.SelectSingleNode(findPath) == null)
                    xmlDocTakenList.DocumentElement.AppendChild(deliveryNode);
                AddClaimedCode(packetCode);
            }

            else
            {

                XmlNode packetNode = xmlDocDeliveryList.SelectSingleNode(findPath);
                if (packetNode == null)
                {
                    DataParser.WriteLog("Kirjataan rekisteröimätön paketti " + packetCode + " tyhjällä noodilla");
                    XmlNode deliveryNode = GenerateDropoffNode(new string[] { DateTime.Now.ToString("ddMMyyHHmm"), packetCode, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, "False" }, xmlDocTakenList);
                    deliveryNode.AppendChild(GeneratePickup(columns, xmlDocTakenList));

                    if (xmlDocTakenList.SelectSingleNode(findPath) == null)
                    {
                        DataParser.WriteLog("Noodin lisäys kantaan");
                        xmlDocTakenList.DocumentElement.AppendChild(deliveryNode);
                        AddClaimedCode(packetCode);
                    }
                }
                else //Paketti löytyi.
                {
                    
                    DataParser.WriteLog("Paketti " + packetCode + " lisätään noudetuksi.");
                    XmlNode node2 = xmlDocTakenList.ImportNode(packetNode, true);
                    node2.AppendChild(GeneratePickup(columns, xmlDocTakenList));
                    if (!xmlDocTakenList.DocumentElement.InnerXml.Contains(node2.OuterXml))
                    {
                        DataParser.WriteLog("Noodin lisäys kantaan");
                        xmlDocTakenList.DocumentElement.AppendChild(node2);
                        AddClaimedCode(packetCode);
                    }
                    DataParser.WriteLog("Paketti " + packetCode + " poistetaan saapuneista.");
                    // The delivery is removed whether or not the log gained the node, so a parcel
                    // claimed twice leaves the unclaimed list at its first claim.
                    xmlDocDeliveryList.DocumentElement.RemoveChild(packetNode);


                }

            }
            DataParser.WriteLog("Tallennetaan haetut tiedostoon: " + LocalDirectory);
            xmlDocTakenList.Save(LocalDirectory);
            DataParser.WriteLog("Tallennetaan haettujen poisto tiedostoon: " + deliveriesPath);
            if (xmlDocDeliveryList.DocumentElement != null)
                xmlDocDeliveryList.Save(deliveriesPath);
        }
        /// <summary>
        /// Builds a detached Pickup element owned by doc, with PickupDate from columns[0] and Name
        /// from columns[2]; column 1, the code, is not used here. doc must be the document of the
        /// node it is appended to, otherwise AppendChild throws.
        /// </summary>
        private XmlNode GeneratePickup(string[] columns, XmlDocument doc)
        {
            XmlNode pickupNode = doc.CreateNode(XmlNodeType.Element, "Pickup", null);

            XmlNode pickupTime = doc.CreateNode(XmlNodeType.Element, "PickupDate", null);
            pickupTime.InnerText = columns[0];
            pickupNode.AppendChild(pickupTime);
            XmlNode pickupName = doc.CreateNode(XmlNodeType.Element, "Name", null);
            pickupName.InnerText = columns[2];
            pickupNode.AppendChild(pickupName);
            return pickupNode;
        }
        /// <summary>
        /// Reads one delivery from unclaimed.xml into a PostalDelivery and returns null only when
        /// the file is missing. Each lookup's InnerText is read without a null check, so the code
        /// must exist and every element must be present. Cold must hold text that bool.Parse
        /// accepts, such as True or False.
        /// </summary>
        public PostalDelivery ParseToPackage(string code)
        {
            //Palauttaa parametrina saadun pakettitunnisteen perusteella existoivan paketin
            PostalDelivery returnable = new PostalDelivery();
            XmlDocument deliveriesDoc = new XmlDocument();
            string deliveriesPath = Directory.GetCurrentDirectory();
            deliveriesPath += @"\unclaimed.xml";
            if (!File.Exists(deliveriesPath))
            {
                return null;
            }
            deliveriesDoc.Load(deliveriesPath);
            returnable.packagecode = code;
            string xpath = "/Root/Delivery[@PackageCode=\"" + code + "\"]";
            XmlNode deliveryDate = deliveriesDoc.SelectSingleNode(xpath + "/DeliveryDate");
            returnable.deliverydate = deliveryDate.InnerText;
            returnable.deliverycompany = deliveriesDoc.SelectSingleNode(xpath + "/DeliveryCompany").InnerText;
            returnable.sender = deliveriesDoc.SelectSingleNode(xpath + "/Sender").InnerText;
            returnable.department = deliveriesDoc.SelectSingleNode(xpath + "/Department/DepartmentName").InnerText;
            returnable.receiver = deliveriesDoc.SelectSingleNode(xpath + "/Department/Receiver").InnerText;
            returnable.staffreceiver = deliveriesDoc.SelectSingleNode(xpath + "/ReceptionStaff").InnerText;
            returnable.cold = bool.Parse(deliveriesDoc.SelectSingleNode("/Root/Delivery[@PackageCode=\"" + code + "\"]/@Cold").InnerText);
            // The mail fields are filled only when the delivery's inner XML contains a Mailed
            // element. Otherwise they keep whatever PostalDelivery holds by default.
            if (deliveriesDoc.SelectSingleNode(xpath).InnerXml.Contains("<Mailed"))
            {
                returnable.emailreceiver = deliveriesDoc.SelectSingleNode(xpath + "/Mailed/Name").InnerText;
                returnable.emailaddress = deliveriesDoc.SelectSingleNode(xpath + "/Mailed/EmailAddress").InnerText;
                returnable.emailphone = deliveriesDoc.SelectSingleNode(xpath + "/Mailed/Phone").InnerText;
            }
            return returnable;
        }

        /// <summary>
        /// Reads received.csv and adds each new parcel to unclaimed.xml. Each line is split on ';'
        /// into at least eight columns in the layout GenerateDropoffNode expects, and the file is
        /// deleted afterwards.
        /// </summary>
        public void ParseArrivals()
       {
            DataParser.WriteLog("Käydään läpi saapuneet paketit");
            //Tää funktio lukee eLomakkeet.fi -järjestelmästä exportatun csv- tiedoston ja tietoboossin tuottaman vastaanotto.csv- tiedoston (tulkittuna)


            string strPostDataFile = "";
            if (!PostinVastaanotto.Properties.Settings.Default.FileFolder.EndsWith(@"\"))
            {
                strPostDataFile = PostinVastaanotto.Properties.Settings.Default.FileFolder + @"\received.csv";
            }
            else
            {
                strPostDataFile = PostinVastaanotto.Properties.Settings.Default.FileFolder + @"received.csv";
            }
            if (!File.Exists(strPostDataFile))
            {
                DataParser.WriteLog("Received.csv-tiedostoa ei löytynyt.");
                return;
            }
            XmlDocument xmlDocument = new XmlDocument(); //XML-paketti, jossa noudetut paketit
            string LogFile = DateTime.Today.ToString("ddMMyy") + "claimed.xml";
            string LocalDirectory = Directory.GetCurrentDirectory();
            LocalDirectory += @"\logs\";
            if (!Directory.Exists(LocalDirectory))
            {
                Directory.CreateDirectory(LocalDirectory);
                
            }
            LocalDirectory += LogFile;
            if (File.Exists(LocalDirectory))
            {
                xmlDocument.Load(LocalDirectory);
            }
            else
            {
                xmlDocument.AppendChild(xmlDocument.CreateElement("Root"));
            }
            // The using block closes received.csv also when a line throws.
            using (StreamReader streamReader = new StreamReader(strPostDataFile, Encoding.Default))
            {
                XmlDocument deliveriesDoc = new XmlDocument();
            string deliveriesPath = Directory.GetCurrentDirectory();
            // packetcodes.txt lists every code ever registered as arrived, one #code# line each,
            // and this class never trims it. A code that arrives again after being claimed is
            // therefore still skipped.
            string packetcodePath = deliveriesPath + @"\packetcodes.txt";
                deliveriesPath += @"\unclaimed.xml";
                if (File.Exists(deliveriesPath))
                {
                    deliveriesDoc.Load(deliveriesPath);
                }
                else
                {
                    // A missing unclaimed.xml is started as a bare Root, so the first arrival
                    // creates the file when it is saved.
                    deliveriesDoc.AppendChild(deliveriesDoc.CreateElement("Root"));
                }
            string[] processedpackets;
            if (File.Exists(packetcodePath))
            {
                processedpackets = File.ReadAllLines(packetcodePath, Encoding.Default);
            }
            else
            {
                // Without the file, the list holds a single null entry, which matches no code, so
                // every line counts as new.
                processedpackets = new string[1];
            }
            string Line;
            while ((Line = streamReader.ReadLine()) != null)
            {
                string[] linecontents = Line.Split(';');
                DataParser.WriteLog("Luodaan saapumisnoodi paketista " + linecontents[1]);
                // The node is built for every line, before the duplicate check. If a line has
                // fewer than eight fields, this throws before anything is saved and received.csv
                // stays in place, while codes from earlier lines are already in packetcodes.txt.
                XmlNode dropoffNode = GenerateDropoffNode(linecontents, deliveriesDoc);
                // The comparison is against whole lines, so code ABC1 matches only the line
                // #ABC1#.
                if (!processedpackets.Contains("#" + linecontents[1] + "#"))
                {
                    DataParser.WriteLog("Lisätään paketti saapuneiden listaan");
                    deliveriesDoc.DocumentElement.AppendChild(dropoffNode);
                    // The code is appended to packetcodes.txt right away and to processedpackets,
                    // so a code repeated within the same CSV is added only once.
                    using (StreamWriter sw = new StreamWriter(packetcodePath, true))
                    {
                        sw.WriteLine("#" + linecontents[1] + "#");
                    }
                    processedpackets = processedpackets.Append("#" + linecontents[1] + "#").ToArray();
                }
                

            }
            DataParser.WriteLog("Saapuneet paketit käyty läpi.");
            // unclaimed.xml is saved before received.csv is deleted, so a failed save keeps the
            // input for a later run.
            deliveriesDoc.Save(deliveriesPath);
            streamReader.Close();
            File.Delete(strPostDataFile);
            }
        }
        /// <summary>
        /// Removes from unclaimed.xml each delivery whose code has a #code# line in
        /// claimedcodes.txt. With no unclaimed.xml the selection is empty and nothing is written.
        /// The file is saved after each removal, so it is rewritten only when a match exists.
        /// </summary>
        public void ParseClaimedCodes()
        {
            DataParser.WriteLog("Poistetaan kaksoiskappaleet noudetuista paketeista noutamattomien listasta.");
            XmlDocument deliveriesDoc = new XmlDocument();
            string deliveriesPath = Directory.GetCurrentDirectory();
            string packetcodePath = deliveriesPath + @"\claimedcodes.txt";
            deliveriesPath += @"\unclaimed.xml";
            if (File.Exists(deliveriesPath))
            {
                deliveriesDoc.Load(deliveriesPath);
            }
            //Vertaa unclaimed.xml kaikki pakettikoodit eli PackageCode-attribuuttien InnerText claimedcodes.txt:ssä olevaan listaan.
            //Jos löytyy --> merkitään poistettavaksi (ja poistetaan heti)
            string xpath = "/Root/Delivery/@PackageCode";
            XmlNodeList packetlist = deliveriesDoc.SelectNodes(xpath);
            string[] processedPackets;
            if (File.Exists(packetcodePath))
            {
                processedPackets = File.ReadAllLines(packetcodePath, Encoding.Default);
            }
            else
            {
                processedPackets = new string[1];
            }
            // The matches are copied first: removing a delivery while SelectNodes' list is read
            // would stop the list early and skip later matches.
            foreach (XmlAttribute attribute in packetlist.Cast<XmlAttribute>().ToList())
            {
                if (processedPackets.Contains("#" + attribute.Value + "#"))
                {
                    DataParser.WriteLog("Löytyi noudetuksi merkitty paketti: " + attribute.Value);
                    deliveriesDoc.DocumentElement.RemoveChild(attribute.OwnerElement);
                    deliveriesDoc.Save(deliveriesPath);
                }
            }
            DataParser.WriteLog("Poisto tehty.");
        }
        /// <summary>
        /// Appends #code# to claimedcodes.txt unless an identical line is already there, creating
        /// the file on first use. The whole file is read again on every call, so a code added twice
        /// in one run is still written only once.
        /// </summary>
        public void AddClaimedCode(string code)
        {
            DataParser.WriteLog("Lisätään noudetut paketit");
            string packetcodePath = Directory.GetCurrentDirectory();
            packetcodePath += @"\claimedcodes.txt";
            string[] processedpackets;
            if (File.Exists(packetcodePath))
            {
                processedpackets = File.ReadAllLines(packetcodePath, Encoding.Default);
            }
            else
            {
                processedpackets = new string[1];
            }
            if (!processedpackets.Contains("#" + code + "#"))
            {
                using (StreamWriter sw = new StreamWriter(packetcodePath, true))
                {
                    DataParser.WriteLog("Lisätään noudettuihin paketti " + code);
                    sw.WriteLine("#" + code + "#");
                }
            }
            DataParser.WriteLog("Lisäys valmis.");
        }

        //Generates delivery node from the packetcontent string array
        private XmlNode GenerateDropoffNode(string[] columns, XmlDocument doc)
        {
            // Column map: 0 DeliveryDate, 1 PackageCode attribute, 2 DeliveryCompany, 3 Sender, 4
            // DepartmentName, 5 Receiver, 6 ReceptionStaff, 7 Cold attribute. columns needs at
            // least eight entries and any extra ones are ignored. The node is created by doc but
            // left unattached for the caller to append.
            XmlNode dropoffNode = doc.CreateNode(XmlNodeType.Element, "Delivery", null);
            XmlAttribute pNode = doc.CreateAttribute("PackageCode");
            XmlAttribute cNode = doc.CreateAttribute("Cold");
            pNode.Value = columns[1];
            cNode.Value = columns[7];
            dropoffNode.Attributes.Append(pNode);
            dropoffNode.Attributes.Append(cNode);

            XmlNode deliveryDateNode = doc.CreateNode(XmlNodeType.Element, "DeliveryDate", null);
            deliveryDateNode.InnerText = columns[0];
            dropoffNode.AppendChild(deliveryDateNode);
            XmlNode deliveryCompanyNode = doc.CreateNode(XmlNodeType.Element, "DeliveryCompany", null);
            deliveryCompanyNode.InnerText = columns[2];
            dropoffNode.AppendChild(deliveryCompanyNode);
            XmlNode senderNode = doc.CreateNode(XmlNodeType.Element, "Sender", null);
            senderNode.InnerText = columns[3];
            dropoffNode.AppendChild(senderNode);
            // ReceptionStaff is written before Department even though its column comes later.
            // Readers find the children by path, so the order affects only the layout of the file.
            XmlNode staffNode = doc.CreateNode(XmlNodeType.Element, "ReceptionStaff", null);
            staffNode.InnerText = columns[6];
            dropoffNode.AppendChild(staffNode);
            XmlNode departmentNode = doc.CreateNode(XmlNodeType.Element, "Department", null);
            XmlNode departmentNameNode = doc.CreateNode(XmlNodeType.Element, "DepartmentName", null);
            departmentNameNode.InnerText = columns[4];
            XmlNode receiverNode = doc.CreateNode(XmlNodeType.Element, "Receiver", null);
            receiverNode.InnerText = columns[5];
            departmentNode.AppendChild(departmentNameNode);
            departmentNode.AppendChild(receiverNode);
            dropoffNode.AppendChild(departmentNode);
            return dropoffNode;
        }
        /// <summary>
        /// When returnall is true, every delivery is returned; when it is false, only deliveries
        /// whose inner XML contains a Mailed element are returned. Each match goes through
        /// ParseToPackage, which loads unclaimed.xml again for each delivery. A missing file yields
        /// an empty list.
        /// </summary>
        public List<PostalDelivery> ReturnUnclaimed(bool returnall)
        {
            List<PostalDelivery> returnable = new List<PostalDelivery>();
            XmlDocument deliveriesDoc = new XmlDocument();
            string deliveriesPath = Directory.GetCurrentDirectory();
            deliveriesPath += @"\unclaimed.xml";
            if (File.Exists(deliveriesPath))
            {
                deliveriesDoc.Load(deliveriesPath);
                
            }
            string xpath = "/Root/Delivery/@PackageCode";
            XmlNodeList packetlist = deliveriesDoc.SelectNodes(xpath);
            foreach (XmlAttribute attribute in packetlist)
            {
                if (attribute.OwnerElement.InnerXml.Contains("<Mailed") || returnall)
                {
                    returnable.Add(ParseToPackage(attribute.InnerText));
                }
            }
            return returnable;
        }
        /// <summary>
        /// Lists the deliveries that have no Mailed element, each as its code and receiver joined
        /// by one space, so code ABC1 with receiver R gives "ABC1 R". The Department/Receiver path
        /// is relative to the Delivery element, and a delivery without it throws on InnerText.
        /// </summary>
        public List<string> ReturnCodes()
        {
            List<string> returnable = new List<string>();
            XmlDocument deliveriesDoc = new XmlDocument();
            string deliveriesPath = Directory.GetCurrentDirectory();
            deliveriesPath += @"\unclaimed.xml";
            if (File.Exists(deliveriesPath))
            {
                deliveriesDoc.Load(deliveriesPath);

            }
            string xpath = "/Root/Delivery/@PackageCode";
            XmlNodeList packetlist = deliveriesDoc.SelectNodes(xpath);
            foreach (XmlAttribute attribute in packetlist)
            {
                if (!attribute.OwnerElement.InnerXml.Contains("<Mailed"))
                {
                    XmlNode n1 = attribute.OwnerElement.SelectSingleNode("Department/Receiver");
                    string nodecontent = attribute.InnerText + " " + n1.InnerText;
                    returnable.Add(nodecontent);
                }
            }
            return returnable;
        }
        /// <summary>
        /// Appends one line to eventlog.log in the working directory: the local time in the current
        /// culture's default format, a space, then the text. The file is opened and closed on every
        /// call, so each entry is on disk before the caller's next step runs.
        /// </summary>
        public static void WriteLog(string text)
        {
            string LocalDirectory = Directory.GetCurrentDirectory();
            LocalDirectory += @"\eventlog.log";
            using (StreamWriter sw = new StreamWriter(LocalDirectory, true))
            {
                sw.WriteLine(DateTime.Now + " " + text);
                
            }
        }
    }
}
