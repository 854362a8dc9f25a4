/*
 * Drives the PostHandling form end to end with xUnit. Each test writes arrival or claim lines into
 * the import folder and opens the form. It then types into and clicks the form's private controls,
 * which it reaches through reflection. Results are read back from the form's code list and grids,
 * and from the files the program leaves in the working folder: unclaimed.xml, the day's claimed
 * log, claimedcodes.txt, eventlog.log and outbox. The answers object must be given its reply or
 * save path before the click that raises the dialog.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Xml.Linq;
using PostinVastaanotto;
using PostinVastaanotto.Properties;
using TestHelpers;
using Xunit;

// Each test works in a folder of its own: the program keeps its files in the working folder and
// imports from the folder in FileFolder. The people come from the directory stand-in in stubs/ldap.
public class PostHandlingTests : IDisposable
{
    /// <summary>
    /// Day part of the claimed log's name in ddMMyy, so today's log is
    /// logs/&lt;Today&gt;claimed.xml.
    /// </summary>
    static readonly string Today = DateTime.Today.ToString("ddMMyy");
    /// <summary>
    /// A fresh folder under the temp path for each test instance, so one test's files never reach
    /// another.
    /// </summary>
    readonly string work = Path.Combine(Path.GetTempPath(), "postroom-" + Guid.NewGuid().ToString("N"));
    readonly string inbox;
    readonly string start = Directory.GetCurrentDirectory();
    /// <summary>
    /// Supplies replies to the form's dialogs through Answer and SaveAs, and collects the message
    /// texts that asserts compare through Texts.
    /// </summary>
    readonly Dialogs answers = new Dialogs();
    PostHandling form;

    public PostHandlingTests()
    {
        inbox = Path.Combine(work, "inbox");
        Directory.CreateDirectory(inbox);
        Directory.SetCurrentDirectory(work);
        // Reset returns every user setting to its default, so templates or a folder saved by an
        // earlier test don't carry over. FileFolder is then pointed at this test's inbox before
        // any form reads it.
        Settings.Default.Reset();
        Settings.Default.FileFolder = inbox;
    }

    /// <summary>
    /// Creating and showing the form runs its start-up import, so arrival and claim files must be
    /// written before Open. DoEvents lets the messages queued by Show run first.
    /// </summary>
    void Open()
    {
        form = new PostHandling();
        form.Show();
        Application.DoEvents();
    }

    T Get<T>(string field)
    {
        // Reads a private instance field of the form by name. A misspelt name makes GetField
        // return null, and the call then throws a NullReferenceException.
        return (T)typeof(PostHandling).GetField(field, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
    }

    // Clicks a button on its tab, which a click needs to be shown first.
    void Click(string button)
    {
        Button b = Get<Button>(button);
        Get<TabControl>("Interface").SelectedTab = (TabPage)b.Parent;
        b.PerformClick();
        // Runs the messages the click queued, so the asserts that follow see the updated controls.
        Application.DoEvents();
    }

    void Type(string box, string text)
    {
        Get<TextBoxBase>(box).Text = text;
    }

    void Arrive(params string[] lines)
    {
        // The file name is always received.csv, so a second call overwrites the first. The fields
        // are split on ';'. As the asserts show, the code is second, the sender fourth and the
        // receiver sixth, and a True last field picks the cold mail topic.
        File.WriteAllLines(Path.Combine(inbox, "received.csv"), lines);
    }

    string[] Codes()
    {
        // Each entry reads "code receiver", for example "A1 Virta Maija". Only parcels not yet
        // mailed or claimed appear.
        return Get<ComboBox>("FirstCodeCombo").Items.Cast<object>().Select(i => i.ToString()).ToArray();
    }

    string[] Rows(string grid)
    {
        // Gives one string per row with the cell values joined by '|'. The empty row kept for
        // adding is left out.
        return Get<DataGridView>(grid).Rows.Cast<DataGridViewRow>().Where(r => !r.IsNewRow)
            .Select(r => string.Join("|", r.Cells.Cast<DataGridViewCell>().Select(c => c.Value))).ToArray();
    }

    void Search(string first, string last)
    {
        Type("FirstRecipientNameSearch", first);
        Type("FirstRecipientLastNameSearch", last);
        Click("FirstSearchButton");
    }

    void Pick(int row, string name = "FirstReceiverGrid")
    {
        DataGridView grid = Get<DataGridView>(name);
        // Setting CurrentCell is how a row is chosen; the send and claim buttons act on the
        // current row.
        grid.CurrentCell = grid.Rows[row].Cells[0];
    }

    /// <summary>
    /// The search returns a single person, so row 0 is that person. The mail goes to the parcel
    /// selected in the code list, and because a mailed parcel leaves the list, a second call mails
    /// the next parcel.
    /// </summary>
    void MailTheChosenParcelToMaija()
    {
        Search("Maija", "Virta");
        Pick(0);
        Click("FirstSendMail");
    }

    static XElement Delivery(string file, string code)
    {
        // Returns the Delivery whose PackageCode equals code, or null if there is none;
        // SingleOrDefault throws if more than one matches.
        return XElement.Load(file).Elements("Delivery").SingleOrDefault(d => (string)d.Attribute("PackageCode") == code);
    }

    [Fact]
    public void StartImportsArrivalsAndClaimsAndListsTheUnmailedParcels()
    {
        // Codes in packetcodes.txt are written between '#' signs. Listing OLD1 there keeps its
        // arrival out of both the code list and unclaimed.xml.
        File.WriteAllLines("packetcodes.txt", new[] { "#OLD1#" });
        Arrive("1512260459;A1;DHL;Amazon;IT;Virta Maija;Pekka;True", "1512260500;A2;Posti;Verkkokauppa;Talous;Matti Virtanen;Pekka;False",
            "1512260501;OLD1;Posti;Verkkokauppa;Talous;Aho Liisa;Pekka;False");
        // Claim lines are time;code;name with a trailing empty field. A2 matches an arrival, while
        // X9 matches none.
        File.WriteAllLines(Path.Combine(inbox, "claim.csv"), new[] { "1512261030;A2;Kalle;", "1512261031;X9;Ville;" });
        Open();

        Assert.Equal(new[] { "Viestin lähetys", "Hakemattoma", "Asetukset" }, Get<TabControl>("Interface").TabPages.Cast<TabPage>().Select(t => t.Text));
        Assert.Equal(new[] { "A1 Virta Maija" }, Codes());
        Assert.Equal(new[] { "A1" }, XElement.Load("unclaimed.xml").Elements("Delivery").Select(d => (string)d.Attribute("PackageCode")));
        string log = Path.Combine("logs", Today + "claimed.xml");
        XElement claimed = Delivery(log, "A2");
        // The receiver sits under Department in the claimed entry and is copied from the arrival
        // line.
        Assert.Equal("Matti Virtanen", (string)claimed.Element("Department").Element("Receiver"));
        Assert.Equal("Kalle", (string)claimed.Element("Pickup").Element("Name"));
        Assert.Equal("1512261030", (string)claimed.Element("Pickup").Element("PickupDate"));
        // An unknown code is still logged as picked up, and the event log notes that it was not in
        // the unclaimed list.
        Assert.Equal("Ville", (string)Delivery(log, "X9").Element("Pickup").Element("Name"));
        Assert.Equal(new[] { "#A2#", "#X9#" }, File.ReadAllLines("claimedcodes.txt"));
        // Both imported files are removed from FileFolder once they have been read.
        Assert.Empty(Directory.GetFiles(inbox));
        Assert.Contains("Löydetty paketti X9, hakemattomien listasta ei löytynyt", File.ReadAllText("eventlog.log"));
    }

    [Fact]
    public void RefreshImportsFilesThatArrivedAfterStart()
    {
        Open();
        Assert.Empty(Codes());
        // This file arrives after Open, so only the refresh button's import brings A1 into the
        // list.
        Arrive("1512260459;A1;DHL;Amazon;IT;Virta Maija;Pekka;True");
        Click("FirstButtonRefresh");
        Assert.Equal(new[] { "A1 Virta Maija" }, Codes());
    }

    [Fact]
    public void ChoosingAParcelSplitsItsReceiverIntoTheSearchNames()
    {
        Arrive("1512260459;A1;DHL;Amazon;IT;Aho Liisa Maria;Pekka;True", "1512260500;A2;Posti;Amazon;IT;Virta Maija;Pekka;False",
            "1512260501;A3;Posti;Amazon;IT;Kalle;Pekka;False");
        Open();
        ComboBox codes = Get<ComboBox>("FirstCodeCombo");
        // The receiver's first word goes into the first-name box and the rest into the last-name
        // box. "Aho Liisa Maria" gives "Aho" and "Liisa Maria", and a single word leaves the last
        // name empty.
        Assert.Equal("Aho", Get<TextBox>("FirstRecipientNameSearch").Text);
        Assert.Equal("Liisa Maria", Get<TextBox>("FirstRecipientLastNameSearch").Text.Trim());
        // Changing SelectedIndex fills both boxes again from the newly chosen parcel.
        codes.SelectedIndex = 1;
        Assert.Equal("Virta", Get<TextBox>("FirstRecipientNameSearch").Text);
        Assert.Equal("Maija", Get<TextBox>("FirstRecipientLastNameSearch").Text);
        codes.SelectedIndex = 2;
        Assert.Equal("Kalle", Get<TextBox>("FirstRecipientNameSearch").Text);
        Assert.Equal("", Get<TextBox>("FirstRecipientLastNameSearch").Text);
    }

    [Fact]
    public void SearchListsThePeopleWhoseNamesBeginSoAndReplacesEarlierRows()
    {
        Open();
        // Both names act as prefixes. Rows are sorted before comparing because the query doesn't
        // fix the directory's order.
        Search("Ma", "Virta");
        Assert.Equal(new[] { "Virtanen Matti|Talous|matti.virtanen@posti.local|0401234567", "Virta Maija|IT|maija.virta@posti.local|0407654321" },
            Rows("FirstReceiverGrid").OrderByDescending(r => r));
        // Letter case doesn't matter, and this search's rows replace the two earlier ones.
        Search("li", "AHO");
        Assert.Equal(new[] { "Aho Liisa|Henkilöstö|liisa.aho@posti.local|0405556667" }, Rows("FirstReceiverGrid"));
        Search("Matti", "Aho");
        Assert.Empty(Rows("FirstReceiverGrid"));
        // A '*' is escaped before the query, so it matches only a literal asterisk and finds
        // nobody, with no problem message.
        Search("*", "*");
        Assert.Empty(Rows("FirstReceiverGrid"));
        Assert.Empty(answers.Texts);
    }

    [Fact]
    public void SearchWithTheDirectoryDownShowsAProblem()
    {
        Open();
        // Killing the directory server makes the search fail. The finally block restarts it so
        // later tests can still search.
        string ldap = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/ldap/start-slapd.sh"));
        Process slapd = Process.GetProcessById(int.Parse(File.ReadAllText("/tmp/postroom-ldap/slapd.pid")));
        slapd.Kill();
        slapd.WaitForExit(5000);
        try
        {
            Search("Ma", "Virta");
        }
        finally
        {
            Process.Start("bash", ldap).WaitForExit();
        }
        Assert.Equal(new[] { "Ongelma haussa. Tarkista haettava nimi." }, answers.Texts);
    }

    [Fact]
    public void SendingMailsTheChosenPersonAndMarksTheParcelMailed()
    {
        Clock.SetHour(13);
        Arrive("1512260459;A1;DHL;Amazon;IT;Virta Maija;Pekka;True", "1512260500;A2;Posti;Verkkokauppa;Talous;Matti Virtanen;Pekka;False");
        Open();
        // The templates are filled in at send time. #CODE#, #RECEIVER# and #SENDER# come from the
        // arrival line, and a parcel whose last field is True takes the cold topic.
        Type("ThirdEmailColdTopic", "Kylmä #CODE#");
        Type("ThirdEmailTopic", "Paketti #CODE#");
        Type("ThirdEmailMessage", "Hei #RECEIVER#, #CODE# lähettäjältä #SENDER#");
        Search("Ma", "Virta");
        Pick(Array.IndexOf(Rows("FirstReceiverGrid"), "Virta Maija|IT|maija.virta@posti.local|0407654321"));
        Click("FirstSendMail");
        // Mailing A1 removes it from the code list, but it stays in unclaimed.xml and on the
        // second tab.
        Assert.Equal(new[] { "A2 Matti Virtanen" }, Codes());
        Get<TabControl>("Interface").SelectedIndex = 1;
        Assert.Equal(new[] { "A1|Virta Maija|maija.virta@posti.local|0407654321" }, Rows("SecondNotClaimedDataView"));
        Get<TabControl>("Interface").SelectedIndex = 0;
        Pick(Array.IndexOf(Rows("FirstReceiverGrid"), "Virtanen Matti|Talous|matti.virtanen@posti.local|0401234567"));
        Click("FirstSendMail");
        Assert.Empty(Codes());
        Assert.Empty(answers.Texts);

        // Mail files are named by write time, so sorting by name puts them in send order.
        string[] mails = Directory.GetFiles("outbox").OrderBy(f => f).Select(File.ReadAllText).ToArray();
        string nl = Environment.NewLine;
        Assert.Equal("To: maija.virta@posti.local" + nl + "Subject: Kylmä A1" + nl + nl + "Hei Virta Maija, A1 lähettäjältä Amazon", mails[0]);
        Assert.Equal("To: matti.virtanen@posti.local" + nl + "Subject: Paketti A2" + nl + nl + "Hei Matti Virtanen, A2 lähettäjältä Verkkokauppa", mails[1]);
        XElement mailed = Delivery("unclaimed.xml", "A1").Element("Mailed");
        // SendTime begins with the current day and hour in ddMMyyHH and ends in two more digits.
        Assert.Matches("^" + DateTime.Now.ToString("ddMMyyHH") + @"\d\d$", (string)mailed.Attribute("SendTime"));
        Assert.Equal(new[] { "Virta Maija", "IT", "maija.virta@posti.local", "0407654321" }, mailed.Elements().Select(e => e.Value));
        // Sending also stores the typed cold topic in Settings.Default.
        Assert.Equal("Kylmä #CODE#", Settings.Default.EmailCold);

        Get<TabControl>("Interface").SelectedIndex = 1;
        // A2's row shows the directory's display name of the person mailed, "Virtanen Matti", not
        // the arrival line's "Matti Virtanen".
        Assert.Equal(new[] { "A1|Virta Maija|maija.virta@posti.local|0407654321", "A2|Virtanen Matti|matti.virtanen@posti.local|0401234567" },
            Rows("SecondNotClaimedDataView"));
    }

    [Fact]
    public void SendingWithNobodyChosenShowsAProblemAndWritesNothing()
    {
        Arrive("1512260459;A1;DHL;Amazon;IT;Virta Maija;Pekka;True");
        Open();
        // With no directory row chosen, the send gives one message, writes no mail and puts no
        // Mailed mark on A1.
        Click("FirstSendMail");
        Assert.StartsWith("Ongelma lähetyksessä.", Assert.Single(answers.Texts));
        Assert.False(Directory.Exists("outbox"));
        Assert.Null(Delivery("unclaimed.xml", "A1").Element("Mailed"));
    }

    [Fact]
    public void ClaimingOnTheFirstTabMovesTheParcelToTodaysLogOnlyWhenConfirmed()
    {
        Arrive("1512260459;A1;DHL;Amazon;IT;Virta Maija;Pekka;True", "1512260500;A2;Posti;Verkkokauppa;Talous;Matti Virtanen;Pekka;False");
        Open();
        Type("FirstClaimText", "Kalle");
        // Answering No leaves A1 in unclaimed.xml; only Yes moves it to the log.
        answers.Answer = DialogResult.No;
        Click("FirstConfirmClaimed");
        Assert.NotNull(Delivery("unclaimed.xml", "A1"));
        answers.Answer = DialogResult.Yes;
        Click("FirstConfirmClaimed");

        Assert.Null(Delivery("unclaimed.xml", "A1"));
        Assert.Equal(new[] { "A2 Matti Virtanen" }, Codes());
        XElement pickup = Delivery(Path.Combine("logs", Today + "claimed.xml"), "A1").Element("Pickup");
        Assert.Equal("Kalle", (string)pickup.Element("Name"));
        Assert.Equal(new[] { "#A1#" }, File.ReadAllLines("claimedcodes.txt"));
    }

    [Fact]
    public void ClaimingOnTheUnclaimedTabRemovesTheMailedParcelAndAnUnknownCodeIsUnregistered()
    {
        Arrive("1512260459;A1;DHL;Amazon;IT;Virta Maija;Pekka;True", "1512260500;A2;Posti;Verkkokauppa;Talous;Matti Virtanen;Pekka;False");
        Open();
        // The first call mails A1 and the second mails A2, so both appear on the second tab.
        MailTheChosenParcelToMaija();
        MailTheChosenParcelToMaija();
        Get<TabControl>("Interface").SelectedIndex = 1;
        Type("SecondName", "Liisa");
        answers.Answer = DialogResult.Yes;
        // Row 1 is A2. Claiming it asks for confirmation and records the name typed in SecondName.
        Pick(1, "SecondNotClaimedDataView");
        Click("SecondPickedUp");

        Assert.Equal(new[] { "A1|Virta Maija|maija.virta@posti.local|0407654321" }, Rows("SecondNotClaimedDataView"));
        XElement claimed = Delivery(Path.Combine("logs", Today + "claimed.xml"), "A2");
        // The claimed entry keeps its Mailed record.
        Assert.Equal("maija.virta@posti.local", (string)claimed.Element("Mailed").Element("EmailAddress"));
        Assert.Equal("Liisa", (string)claimed.Element("Pickup").Element("Name"));
        Assert.Equal(new[] { "A1" }, XElement.Load("unclaimed.xml").Elements("Delivery").Select(d => (string)d.Attribute("PackageCode")));

        // ParseClaimed takes one claim already split into time, code and name. X8 is in no list,
        // so it is logged as unregistered.
        new DataParser().ParseClaimed(new[] { "1512261030", "X8", "Ville" });
        Assert.Equal("Ville", (string)Delivery(Path.Combine("logs", Today + "claimed.xml"), "X8").Element("Pickup").Element("Name"));
        Assert.Contains("Kirjataan rekisteröimätön paketti X8", File.ReadAllText("eventlog.log"));
    }

    [Fact]
    public void ClaimedCsvExportsTheDaysLogOrReportsAMissingLog()
    {
        Arrive("1512260459;A1;DHL;Amazon;IT;Virta Maija;Pekka;True");
        File.WriteAllLines(Path.Combine(inbox, "claim.csv"), new[] { "1512261030;A1;Kalle;" });
        Open();
        answers.SaveAs = Path.Combine(work, "haetut.csv");
        // The date is typed in the current culture's short format and chooses which day's log is
        // exported.
        Type("SecondStartDate", DateTime.Today.ToString("d"));
        Click("SecondClaimedCSVButton");
        Assert.Equal(new[] { "Pakettikoodi;Saaja;Kuittaaja;Noutoaika", "A1;Virta Maija;Kalle;1512261030" }, File.ReadAllLines(answers.SaveAs));

        Type("SecondStartDate", DateTime.Today.AddDays(-1).ToString("d"));
        Click("SecondClaimedCSVButton");
        // Yesterday has no claimed log, so the export shows only this message.
        Assert.Equal(new[] { "Logitiedosto puuttuu" }, answers.Texts);
    }

    [Fact]
    public void SavedSettingsComeBackAtTheNextStartAndItImportsFromTheNewFolder()
    {
        Open();
        string other = Path.Combine(work, "other");
        Directory.CreateDirectory(other);
        File.WriteAllLines(Path.Combine(other, "received.csv"), new[] { "1512260459;B1;DHL;Amazon;IT;Virta Maija;Pekka;True" });
        Type("ThirdFolderAddress", other);
        Type("ThirdEmailTopic", "T");
        Type("ThirdEmailColdTopic", "C");
        Type("ThirdEmailMessage", "M");
        Click("ThirdSaveSettings");
        form.Dispose();
        // A new Settings instance reads the stored user config, so this checks that the values
        // were saved and not only held in Settings.Default.
        Settings stored = new Settings();
        Assert.Equal(new[] { other, "T", "C", "M" }, new[] { stored.FileFolder, stored.EmailTopic, stored.EmailCold, stored.EmailText });

        Open();
        Assert.Equal(new[] { other, "T", "C", "M" },
            new[] { "ThirdFolderAddress", "ThirdEmailTopic", "ThirdEmailColdTopic", "ThirdEmailMessage" }.Select(b => Get<TextBoxBase>(b).Text));
        // B1 comes from the new folder, so the second start imported from the saved FileFolder.
        Assert.Equal(new[] { "B1 Virta Maija" }, Codes());
    }

    [Fact]
    public void WarningTimerWarnsOnceADayAfterThreeWhenMailedParcelsWait()
    {
        Arrive("1512260459;A1;DHL;Amazon;IT;Virta Maija;Pekka;True");
        Open();
        // The timer's handler is private, so it is called directly instead of waiting for the
        // timer.
        MethodInfo tick = typeof(PostHandling).GetMethod("WarningTimer_Tick", BindingFlags.NonPublic | BindingFlags.Instance);
        tick.Invoke(form, new object[] { null, EventArgs.Empty });
        Assert.Empty(answers.Texts);
        MailTheChosenParcelToMaija();
        // A Warningdate of today marks the day's warning as already given, so nothing is shown.
        Settings.Default.Warningdate = Today;
        tick.Invoke(form, new object[] { null, EventArgs.Empty });
        Assert.Empty(answers.Texts);

        Settings.Default.Warningdate = "";
        tick.Invoke(form, new object[] { null, EventArgs.Empty });
        tick.Invoke(form, new object[] { null, EventArgs.Empty });
        // The warning comes only from 15 o'clock on, so the expected result depends on when the
        // test runs. The first of the two ticks stores today's date, which keeps the second
        // silent.
        if (DateTime.Now.Hour >= 15)
        {
            Assert.Equal(new[] { "Listan paketteja ei ole noudettu. Ota yhteyttä saajiin." }, answers.Texts);
            Assert.Equal(1, Get<TabControl>("Interface").SelectedIndex);
            // Reload reads the stored value, which checks that the date was saved and not only
            // set.
            Settings.Default.Reload();
            Assert.Equal(Today, Settings.Default.Warningdate);
        }
        else
        {
            Assert.Empty(answers.Texts);
        }
    }

    [Fact]
    public void UnclaimedCsvListsEveryUnclaimedParcel()
    {
        Arrive("1512260459;A1;DHL;Amazon;IT;Virta Maija;Pekka;True", "1512260500;A2;Posti;Verkkokauppa;Talous;Matti Virtanen;Pekka;False");
        Open();
        MailTheChosenParcelToMaija();
        // The third column is the mailed person's name, empty for A2, which was never mailed.
        new DataParser().CreateUnclaimedCSV();
        Assert.Equal(new[] { "Pakettikoodi;Saaja;Sähköpostin saaja", "A1;Virta Maija;Virta Maija", "A2;Matti Virtanen;" },
            File.ReadAllLines("unclaimed.csv"));
    }

    [Fact]
    public void ClaimsWithoutAnUnclaimedListAreLoggedAsUnregistered()
    {
        File.WriteAllLines(Path.Combine(inbox, "claim.csv"), new[] { "1512261031;X9;Ville;" });
        Open();
        // With no unclaimed.xml, both the imported claim and this direct claim still go to today's
        // log in the order they came.
        new DataParser().ParseClaimed(new[] { "1512261030", "X8", "Kalle" });

        string log = Path.Combine("logs", Today + "claimed.xml");
        Assert.Equal("Ville", (string)Delivery(log, "X9").Element("Pickup").Element("Name"));
        Assert.Equal("Kalle", (string)Delivery(log, "X8").Element("Pickup").Element("Name"));
        Assert.Equal(new[] { "#X9#", "#X8#" }, File.ReadAllLines("claimedcodes.txt"));
        Assert.Empty(Directory.GetFiles(inbox));
    }

    [Fact]
    public void ClaimingTheLastParcelOnTheFirstTabEmptiesTheListAndAnotherClaimDoesNothing()
    {
        Arrive("1512260459;A1;DHL;Amazon;IT;Virta Maija;Pekka;True");
        Open();
        answers.Answer = DialogResult.Yes;
        Click("FirstConfirmClaimed");
        Assert.Empty(Codes());
        // The list is empty now, so the second claim shows a message and adds nothing to
        // claimedcodes.txt.
        Click("FirstConfirmClaimed");
        Assert.Single(answers.Texts);
        Assert.Equal(new[] { "#A1#" }, File.ReadAllLines("claimedcodes.txt"));
    }

    public void Dispose()
    {
        // Resets Clock so an hour set by one test doesn't reach the next.
        Clock.Reset();
        answers.Dispose();
        if (form != null) form.Dispose();
        // The starting folder is restored before the work folder is deleted.
        Directory.SetCurrentDirectory(start);
        Directory.Delete(work, true);
    }
}
