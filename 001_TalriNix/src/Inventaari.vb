' A Windows CE form that appends one timestamped record of two text box values to claim.csv and
' keeps a count of the lines in lista.csv. Saving runs from Button2 through TallennaKaikki, which
' then calls haerivit. Loading, gaining focus, activating and the delete-confirmation handler also
' call haerivit, so Kaikkirivit holds the latest count. Button7 turns the soft input panel on or
' off, and Button1 closes the form.
Option Strict On
Option Explicit On

Imports System
Imports System.IO

Imports System.Windows.Forms
Imports Microsoft.WindowsCE.Forms


Partial Public Class Inventaari
    Inherits System.Windows.Forms.Form

    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New Inventaari)
    End Sub

    Public Sub New()
        MyBase.New()

        'Tämä kutsu vaaditaan Windows Form -suunnittelijaa varten.
        InitializeComponent()

    End Sub

    Public Kaikkirivit As Long

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        TextBox1.Text = ""
        TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' This handler and the Activated handler both recount, so the number is current whenever the
    ''' user comes back to this form.
    ''' </summary>
    Private Sub Form1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        TextBox1.Focus()
        Me.haerivit()
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.haerivit()
    End Sub

    Private Sub TextBox2_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

    End Sub

    Private Sub haerivit()

        Dim sReader As System.IO.StreamReader
        Dim sNextLine As String
        Dim Rivilaskuri As Integer = 0

        Try
            ' Opening a missing file throws, and the empty Catch swallows the error, so the count
            ' stays 0.
            sReader = New StreamReader("\My Documents\lista.csv")
            Do
                'loop until null is encountered
                sNextLine = sReader.ReadLine()
                If sNextLine Is Nothing Then Exit Do
                Rivilaskuri = Rivilaskuri + 1
            Loop

            sReader.Close()
        Catch ex As Exception

        End Try
        ' Kaikkirivit stores the raw line count, including any header line. A file with a header
        ' and three data lines gives 4.
        Kaikkirivit = Rivilaskuri
        If Rivilaskuri > 0 Then
            Rivilaskuri = Rivilaskuri - 1
        End If

    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)


    End Sub

    Private Sub TallennaKaikki()

        Dim tiedostonimi As String

        tiedostonimi = "\My Documents\claim.csv"

        ' FileMode.Append creates the file if it is missing and writes at its end, so each save
        ' adds exactly one line.
        Dim fs As New FileStream(tiedostonimi, FileMode.Append, FileAccess.Write)

        Dim w As StreamWriter = New StreamWriter(fs)

        Dim rivi As String
        ' HH is the 24-hour clock, so 14:05 ends in 1405 and 02:05 in 0205.
        rivi = Format(Now, "ddMMyyHHmm")

        ' The record is the ten-digit timestamp, then TextBox1, then TextBox3, with each field
        ' followed by a semicolon.
        rivi = rivi + ";"

        rivi = rivi + Me.TextBox1.Text + ";"
        rivi = rivi + Me.TextBox3.Text + ";"

        w.WriteLine(rivi)


        ' Closing the writer flushes the line and closes the underlying FileStream.
        w.Close()

        ' This recounts lista.csv, not the claim file just written.
        Me.haerivit()

    End Sub

    Private Sub Label19_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Me.haerivit()

    End Sub

    Private Sub Inventaari_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Me.haerivit()
    End Sub

    Private Sub Button6_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim filePath As String = "\My Documents\lista.csv"
        Dim file As FileInfo = New FileInfo(filePath)
        ' Only OK deletes the file. The recount below runs in either case, and it gives 0 after a
        ' successful delete.
        If MessageBox.Show("Kaikki tallennetut rivit poistetaan.", "Vastaanotto", MessageBoxButtons.OKCancel, MessageBoxIcon.None, MessageBoxDefaultButton.Button1) = DialogResult.OK Then
            Try
                file.Delete()

            Catch ex As Exception

            End Try
        Else

        End If
        Me.haerivit()
        TextBox1.Focus()
    End Sub

    Private Sub Button2_Click_2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' The save runs before TextBox1 is cleared so the record captures its text. TextBox3 is
        ' left as it was.
        Me.TallennaKaikki()
        Me.TextBox1.Text = ""

        TextBox1.Focus()
        MessageBox.Show("Kuittaus tallennettu.", "Nouto", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)


    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If InputPanel1.Enabled Then
            InputPanel1.Enabled = False
        Else
            InputPanel1.Enabled = True

        End If
    End Sub

    Private Sub TextBox3_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.GotFocus
        Me.InputPanel1.Enabled = True
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub Button1_Click_2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
