Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports TestHelpers
Imports Xunit

' The program's own paths; MONO_IOMAP=all maps them to /My Documents.
Public Class InventaariTests
    Implements IDisposable

    Private Const Folder As String = "\My Documents\"
    ''' <summary>
    ''' Every file the tests touch; the constructor and Dispose delete all of them so no test sees
    ''' another's data.
    ''' </summary>
    Private Shared ReadOnly Files As String() = {"received.csv", "claim.csv", "lista.csv", "rahtifirma.txt", "lahettaja.txt", "osasto.txt", "vastaanottaja.txt"}
    Private ReadOnly Form As Inventaari
    Private ReadOnly Answers As New Dialogs()

    Public Sub New()
        Directory.CreateDirectory(Folder)
        For Each name As String In Files
            File.Delete(Folder & name)
        Next
        ' Seeded out of order, to show that the form sorts its lists but appends typed values
        ' unsorted.
        File.WriteAllLines(Folder & "rahtifirma.txt", {"Posti", "DHL"})
        File.WriteAllLines(Folder & "lahettaja.txt", {"Verkkokauppa", "Amazon"})
        File.WriteAllLines(Folder & "osasto.txt", {"Talous", "IT"})
        File.WriteAllLines(Folder & "vastaanottaja.txt", {"Virtanen Matti", "Aho Liisa"})
        Form = New Inventaari()
    End Sub

    Private Sub Open()
        Form.Show()
        Application.DoEvents()
    End Sub

    ' Raises a control's protected event, as a key or a mouse press would.
    Private Shared Sub Raise(target As Control, method As String, args As EventArgs)
        ' NonPublic and Instance find protected methods such as OnKeyUp on Control; invoking one
        ' fires the target's handlers, and a wrong name yields Nothing and a
        ' NullReferenceException.
        GetType(Control).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {args})
    End Sub

    <Fact>
    Public Sub StartFillsTheSortedPickListsAndReportsAMissingOne()
        ' With this file gone, the third list stays empty and exactly one message names it.
        File.Delete(Folder & "osasto.txt")
        Open()
        Assert.Equal("WinCE Vastaanotto 1.0", Form.Text)
        Assert.Equal({"DHL", "Posti"}, Form.ComboBox1.Items.Cast(Of String)())
        ' Lists show their first sorted entry: DHL, Amazon, Aho Liisa.
        Assert.Equal("DHL", Form.ComboBox1.Text)
        Assert.Equal("Amazon", Form.ComboBox2.Text)
        Assert.Empty(Form.ComboBox3.Items)
        Assert.Equal("Aho Liisa", Form.ComboBox4.Text)
        Dim message As String = Assert.Single(Answers.Texts)
        Assert.StartsWith("Valikon oletusarvot puuttuvat: \My Documents\osasto.txt ", message)
    End Sub

    <Fact>
    Public Sub PickButtonsSwitchBetweenListAndTypedBox()
        Open()
        ' Each tuple is a pick button, its typed box and its list; clicks toggle between them,
        ' with the panel on only while the box shows.
        For Each pair In {Tuple.Create(Form.Button1, Form.TextBox2, Form.ComboBox1), Tuple.Create(Form.Button3, Form.TextBox4, Form.ComboBox2),
                          Tuple.Create(Form.Button4, Form.TextBox6, Form.ComboBox3), Tuple.Create(Form.Button5, Form.TextBox7, Form.ComboBox4)}
            pair.Item1.PerformClick()
            Assert.True(pair.Item2.Visible And Not pair.Item3.Visible And Form.InputPanel1.Enabled)
            pair.Item1.PerformClick()
            Assert.True(pair.Item3.Visible And Not pair.Item2.Visible And Not Form.InputPanel1.Enabled)
        Next
    End Sub

    <Fact>
    Public Sub EnterTrimsTypedBoxesAndReplacesSemicolons()
        Open()
        ' TextBox3 has no list but gets the same Enter handling.
        For Each box In {Form.TextBox2, Form.TextBox4, Form.TextBox6, Form.TextBox7, Form.TextBox3}
            box.Text = " Aho;Liisa "
            ' Keys other than Enter leave the text alone; Enter trims it and turns semicolons into
            ' spaces, so a typed value cannot split a field of the semicolon-separated saved line.
            Raise(box, "OnKeyUp", New KeyEventArgs(Keys.A))
            Assert.Equal(" Aho;Liisa ", box.Text)
            Raise(box, "OnKeyUp", New KeyEventArgs(Keys.Enter))
            Assert.Equal("Aho Liisa", box.Text)
        Next
    End Sub

    <Fact>
    Public Sub SavingAppendsOneLinePerShipmentAndAddsNewTypedValues()
        Open()
        Form.TextBox1.Text = "JJFI001"
        Form.Button1.PerformClick()
        Form.TextBox2.Text = "Matkahuolto"
        Form.TextBox3.Text = "Pekka"
        Form.kylma.Checked = True
        Form.Button2.PerformClick()
        ' The code and the typed carrier are cleared; the signature and kylma stay.
        Assert.Equal({"", "", "Pekka"}, {Form.TextBox1.Text, Form.TextBox2.Text, Form.TextBox3.Text})
        Assert.True(Form.kylma.Checked)
        Form.TextBox1.Text = "JJFI002"
        ' The second click returns to the list, so this line gets the default DHL.
        Form.Button1.PerformClick()
        Form.kylma.Checked = False
        Form.Button2.PerformClick()

        Dim lines As String() = File.ReadAllLines(Folder & "received.csv")
        Assert.Equal(2, lines.Length)
        ' IT precedes Talous once sorted; kylma is written as True or False.
        Assert.Matches("^\d{10};JJFI001;Matkahuolto;Amazon;IT;Aho Liisa;Pekka;True$", lines(0))
        Assert.Matches("^\d{10};JJFI002;DHL;Amazon;IT;Aho Liisa;Pekka;False$", lines(1))
        ' The typed carrier is appended last, leaving the file's order.
        Assert.Equal({"Posti", "DHL", "Matkahuolto"}, File.ReadAllLines(Folder & "rahtifirma.txt"))
        Assert.Equal({"Rivit tallennettu.", "Rivit tallennettu."}, Answers.Texts)
    End Sub

    <Fact>
    Public Sub ClearingDeletesBothFilesOnlyWhenConfirmed()
        Open()
        File.WriteAllText(Folder & "received.csv", "x")
        File.WriteAllText(Folder & "claim.csv", "x")
        ' Cancel must leave both files; OK then deletes both and adds a third message.
        Answers.Answer = DialogResult.Cancel
        Form.Button6.PerformClick()
        Assert.True(File.Exists(Folder & "received.csv") And File.Exists(Folder & "claim.csv"))
        Answers.Answer = DialogResult.OK
        Form.Button6.PerformClick()
        Assert.False(File.Exists(Folder & "received.csv") Or File.Exists(Folder & "claim.csv"))
        Assert.Equal({"Kaikki tallennetut rivit poistetaan.", "Kaikki tallennetut rivit poistetaan.", "Rivit tyhjennetty."}, Answers.Texts)
    End Sub

    <Fact>
    Public Sub RowLabelShowsOneLessThanTheLinesOfTheList()
        Open()
        Assert.True(Form.Label19.Visible)
        Assert.Equal("Rivit: 0 kpl", Form.Label19.Text)
        ' The first line is not counted: three lines give 2 while Kaikkirivit keeps 3, and a
        ' missing list shows 0.
        File.WriteAllLines(Folder & "lista.csv", {"otsikko", "a", "b"})
        ' A mouse press makes the label recount, so it can follow a list written after load.
        Raise(Form.Label19, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        Assert.Equal("Rivit: 2 kpl", Form.Label19.Text)
        Assert.Equal(3, Form.Kaikkirivit)
    End Sub

    <Fact>
    Public Sub KeyboardButtonSwitchesThePanelAndCloseButtonCloses()
        Open()
        Form.Button7.PerformClick()
        Assert.True(Form.InputPanel1.Enabled)
        Form.Button7.PerformClick()
        Assert.False(Form.InputPanel1.Enabled)
        ' Here Button8 closes; Button1 is a pick button.
        Form.Button8.PerformClick()
        Assert.True(Form.IsDisposed)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' No test moves the clock here, so Clock.Reset is not needed.
        Answers.Dispose()
        Form.Dispose()
        For Each name As String In Files
            File.Delete(Folder & name)
        Next
    End Sub
End Class
