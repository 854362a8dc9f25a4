Imports System.IO
Imports System.Windows.Forms
Imports TestHelpers
Imports Xunit

' The program's own paths; MONO_IOMAP=all maps them to /My Documents.
Public Class InventaariTests
    Implements IDisposable

    ''' <summary>
    ''' The constructor and Dispose both delete these files, so each test starts and ends with no
    ''' claims and no list.
    ''' </summary>
    Private Const Claims As String = "\My Documents\claim.csv"
    Private Const List As String = "\My Documents\lista.csv"
    Private ReadOnly Form As Inventaari
    ''' <summary>
    ''' Confirms each message box with OK and keeps its text for the save test.
    ''' </summary>
    Private ReadOnly Answers As New Dialogs()

    Public Sub New()
        Directory.CreateDirectory("\My Documents")
        File.Delete(Claims)
        File.Delete(List)
        Form = New Inventaari()
    End Sub

    Private Sub Open()
        Form.Show()
        ' Pumps pending messages so start-up work and the dialog timer run before the assertions.
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub StartOpensTheFormWithItsFieldsAndButtons()
        Open()
        Assert.Equal("WinCE Nouto 1.0", Form.Text)
        Assert.True(Form.TextBox1.Visible And Form.TextBox3.Visible)
        Assert.Equal({"Koodi", "Nimikirjoitus", "Näppäimistö", "Sulje", "Tallenna lähetys"},
                     {Form.Label7.Text, Form.Label2.Text, Form.Button7.Text, Form.Button1.Text, Form.Button2.Text})
    End Sub

    <Fact>
    Public Sub SavingAppendsOneClaimLinePerPickupAndKeepsTheSignature()
        ' Pins the local clock to hour 13, which "HH" shows as 13 where a 12-hour format would
        ' give 01; Dispose resets the zone.
        Clock.SetHour(13)
        Open()
        Form.TextBox1.Text = "JJFI001"
        Form.TextBox3.Text = "Virtanen"
        Form.Button2.PerformClick()
        ' Saving empties the code but keeps the signature, so the second pickup reuses Virtanen.
        Assert.Equal("", Form.TextBox1.Text)
        Assert.Equal("Virtanen", Form.TextBox3.Text)
        Form.TextBox1.Text = "JJFI002"
        Form.Button2.PerformClick()

        Dim lines As String() = File.ReadAllLines(Claims)
        Assert.Equal(2, lines.Length)
        ' Each line is a ten-digit stamp, the code, the signature, then an empty field after the
        ' last semicolon.
        Assert.Matches("^\d{10};JJFI001;Virtanen;$", lines(0))
        Assert.Matches("^\d{10};JJFI002;Virtanen;$", lines(1))
        Assert.StartsWith(Now.ToString("ddMMyyHH"), lines(0))
        Assert.Equal({"Kuittaus tallennettu.", "Kuittaus tallennettu."}, Answers.Texts)
    End Sub

    <Fact>
    Public Sub KeyboardButtonSwitchesTheInputPanelAndTheSignatureFieldTurnsItOn()
        Open()
        Form.Button7.PerformClick()
        Assert.True(Form.InputPanel1.Enabled)
        Form.Button7.PerformClick()
        Assert.False(Form.InputPanel1.Enabled)
        ' Focusing the signature box turns the panel on; DoEvents lets the focus event run.
        Form.TextBox3.Focus()
        Application.DoEvents()
        Assert.True(Form.InputPanel1.Enabled)
    End Sub

    <Fact>
    Public Sub CloseButtonClosesTheProgram()
        Open()
        Form.Button1.PerformClick()
        Assert.True(Form.IsDisposed)
    End Sub

    <Fact>
    Public Sub LoadCountsTheLinesOfTheListAndAMissingListCountsZero()
        Open()
        Assert.Equal(0, Form.Kaikkirivit)
        File.WriteAllLines(List, {"a", "b", "c"})
        ' The count is taken at load, and the first form loaded before the list existed, so a
        ' second form is needed.
        Using second As New Inventaari()
            second.Show()
            Assert.Equal(3, second.Kaikkirivit)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Resets the time zone even when a test never moved it.
        Clock.Reset()
        Answers.Dispose()
        Form.Dispose()
        File.Delete(Claims)
        File.Delete(List)
    End Sub
End Class
