' Records one semicolon-separated row per save into received.csv in the device's My Documents
' folder, and keeps four pick-list text files up to date with values typed by hand. Each of the
' four fields has a combo box filled from its pick-list file at load, plus a text box that a
' toggle button shows in the combo box's place. Whichever control is visible at save time supplies
' the value, and a typed value is also appended to its pick list. Enter in a text box trims it,
' turns semicolons into spaces and, for some boxes, hides the soft keyboard or moves focus on. A
' line count of lista.csv is shown in Label19 and refreshed on load, focus, activation, a tap on
' the label, saving and clearing.
Imports System.IO
Imports Microsoft.WindowsCE.Forms

Partial Public Class Inventaari

    ''' <summary>
    ''' Total line count of lista.csv from the last haerivit call, including the first line that the
    ''' label leaves out; 0 when the file could not be opened.
    ''' </summary>
    Public Kaikkirivit As Long

    Public Shared Sub Main()
        ' Runs the message loop on a new form and returns once that form closes, as Button8 does.
        Application.Run(New Inventaari())
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox1.Focus()
    End Sub

    Private Sub Form1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        TextBox1.Focus()

        haerivit()

    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Counts rows first, then fills the combo boxes. The number given to HaeCombo picks the
        ' combo box, and it is the same numbering TallennaCombo uses to pick the file.
        haerivit()
        HaeCombo("rahtifirma", 1)
        HaeCombo("lahettaja", 2)
        HaeCombo("osasto", 3)
        HaeCombo("vastaanottaja", 4)

    End Sub

    Private Sub TextBox2_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

    End Sub

    Private Sub haerivit()

        Dim rivit As Integer
        Dim sReader As StreamReader

        rivit = 0
        ' Any exception is swallowed and the count reached so far is kept, so a missing file shows
        ' 0.
        Try
            'basic error handling 

            sReader = New StreamReader("\My Documents\lista.csv")
            Dim sNextLine As String
            Do

                sNextLine = sReader.ReadLine
                If sNextLine Is Nothing = False Then
                    rivit = rivit + 1
                End If
            Loop Until sNextLine Is Nothing
            sReader.Close()
        Catch ex As Exception
        End Try

        Kaikkirivit = rivit
        ' The label shows one less than the total: a 5-line file gives Kaikkirivit 5 and "Rivit: 4
        ' kpl". An empty file gives 0 and 0, never -1.
        If rivit > 0 Then
            rivit = rivit - 1
        End If

        Label19.Text = "Rivit: " & rivit & " kpl"

    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Appends one row of eight fields: timestamp, TextBox1, the four chosen fields, TextBox3 and
    ''' the kylma state. Seven semicolons separate them, with none after the last. FileMode.Append
    ''' creates received.csv if it is missing.
    ''' </summary>
    Private Sub TallennaKaikki()

        Dim tiedostopath As String

        tiedostopath = "\My Documents\received.csv"

        ' Using closes received.csv also when a pick-list write below throws.
        Using fs As New System.IO.FileStream(tiedostopath, IO.FileMode.Append, IO.FileAccess.Write)
        Dim re As String

        Dim sw As New System.IO.StreamWriter(fs)
        ' Ten digits: day, month, two-digit year, 24-hour hour and minute. Two saves in the same
        ' minute get the same timestamp.
        re = Format(Now, "ddMMyyHHmm")

        Dim rivit As String

        rivit = re & ";"
        rivit = rivit & TextBox1.Text & ";"
        ' A visible text box means the value was typed, so it is also passed to TallennaCombo for
        ' the pick list. That happens before the row is written, so if TallennaCombo throws, for
        ' example because the pick-list file cannot be opened, no row is written.
        If TextBox2.Visible = True Then
            rivit = rivit & TextBox2.Text & ";"
            TallennaCombo(1, TextBox2.Text)
        Else
            rivit = rivit & ComboBox1.Text & ";"
        End If

        If TextBox4.Visible = True Then
            rivit = rivit & TextBox4.Text & ";"
            TallennaCombo(2, TextBox4.Text)
        Else
            rivit = rivit & ComboBox2.Text & ";"
        End If

        If TextBox6.Visible = True Then
            rivit = rivit & TextBox6.Text & ";"
            TallennaCombo(3, TextBox6.Text)
        Else
            rivit = rivit & ComboBox3.Text & ";"

        End If

        If TextBox7.Visible = True Then
            rivit = rivit & TextBox7.Text & ";"
            TallennaCombo(4, TextBox7.Text)
        Else
            rivit = rivit & ComboBox4.Text & ";"
        End If

        rivit = rivit & TextBox3.Text & ";"

        ' Written as the literal text True or False rather than a localized boolean.
        If kylma.Checked = True Then
            rivit = rivit & "True"
        Else
            rivit = rivit & "False"
        End If

        sw.WriteLine(rivit)

        sw.Close()
        End Using

        ' Clears only the four typed fields; TextBox1 is cleared by the caller and TextBox3 is
        ' kept.
        haerivit()
        TextBox2.Text = ""
        TextBox4.Text = ""

        TextBox6.Text = ""
        TextBox7.Text = ""

    End Sub

    Private Sub TextBox2_KeyUp1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyUp
        ' Keys other than Enter leave the text untouched.
        If Not e.KeyCode = Keys.Enter Then Exit Sub
        ' Semicolons become spaces so a typed value cannot add an extra field to the row
        ' TallennaKaikki builds.
        If TextBox2.TextLength > 0 Then TextBox2.Text = Replace(TextBox2.Text.Trim, ";", " ")
        InputPanel1.Enabled = False
    End Sub

    Private Sub TextBox3_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If Not e.KeyCode = Keys.Enter Then Exit Sub
        If TextBox3.TextLength > 0 Then
            TextBox3.Text = Replace(TextBox3.Text.Trim, ";", " ")
            TextBox4.Focus()
        End If
    End Sub

    Private Sub TextBox4_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If Not e.KeyCode = Keys.Enter Then Exit Sub
        If TextBox4.TextLength > 0 Then
            TextBox4.Text = Replace(TextBox4.Text.Trim, ";", " ")
        End If
    End Sub

    Private Sub TextBox6_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If Not e.KeyCode = Keys.Enter Then Exit Sub
        If TextBox6.TextLength > 0 Then
            TextBox6.Text = Replace(TextBox6.Text.Trim, ";", " ")
            TextBox7.Focus()
        End If
    End Sub

    Private Sub TextBox7_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If Not e.KeyCode = Keys.Enter Then Exit Sub
        If TextBox7.TextLength > 0 Then
            TextBox7.Text = Replace(TextBox7.Text.Trim, ";", " ")
        End If
    End Sub

    Private Sub TextBox1_KeyUp1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyUp
        If Not e.KeyCode = Keys.Enter Then Exit Sub
        ' Focus moves on only when the box has text; an empty box keeps focus.
        If TextBox1.TextLength > 0 Then
            TextBox1.Text = Replace(TextBox1.Text.Trim, ";", " ")
            TextBox4.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Swaps TextBox2 and ComboBox1, and the visible one decides what TallennaKaikki saves. Showing
    ''' the text box also shows the soft keyboard and focuses the box, while going back to the combo
    ''' hides it. Text in the hidden box is kept.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        'Rahtifirma
        If TextBox2.Visible = True Then

            TextBox2.Visible = False
            ComboBox1.Visible = True
            InputPanel1.Enabled = False

        Else

            TextBox2.Visible = True
            ComboBox1.Visible = False
            InputPanel1.Enabled = True
            TextBox2.Focus()

        End If

    End Sub

    ''' <summary>
    ''' Same swap for TextBox4 and ComboBox2.
    ''' </summary>
    Private Sub Button3_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        'Lahettaja
        If TextBox4.Visible = True Then

            TextBox4.Visible = False
            ComboBox2.Visible = True
            InputPanel1.Enabled = False

        Else

            TextBox4.Visible = True
            ComboBox2.Visible = False
            InputPanel1.Enabled = True
            TextBox4.Focus()

        End If


    End Sub

    ''' <summary>
    ''' Same swap for TextBox6 and ComboBox3.
    ''' </summary>
    Private Sub Button4_Click_2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        'Osasto
        If TextBox6.Visible = True Then

            TextBox6.Visible = False
            ComboBox3.Visible = True
            InputPanel1.Enabled = False

        Else

            TextBox6.Visible = True
            ComboBox3.Visible = False
            InputPanel1.Enabled = True
            TextBox6.Focus()

        End If


    End Sub

    ''' <summary>
    ''' Same swap for TextBox7 and ComboBox4.
    ''' </summary>
    Private Sub Button5_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        'Vastaanottaja
        If TextBox7.Visible = True Then

            TextBox7.Visible = False
            ComboBox4.Visible = True
            InputPanel1.Enabled = False

        Else

            TextBox7.Visible = True
            ComboBox4.Visible = False
            InputPanel1.Enabled = True
            TextBox7.Focus()

        End If
    End Sub

    ''' <summary>
    ''' ComNro 1 to 4 selects the pick-list file, which must already exist because it is opened for
    ''' reading first. Carriage returns are stripped before splitting on line feeds, so CRLF and LF
    ''' files compare alike. For example, "A\r\nB\r\n" splits into "A", "B" and "", so "B" is found
    ''' and "C" would be appended.
    ''' </summary>
    Private Sub TallennaCombo(ByVal ComNro As Long, ByVal sisalto As String)

        Dim tiedosto As String

        Select Case ComNro
            Case 1
                tiedosto = "\My Documents\rahtifirma.txt"
            Case 2
                tiedosto = "\My Documents\lahettaja.txt"
            Case 3
                tiedosto = "\My Documents\osasto.txt"
            Case 4
                tiedosto = "\My Documents\vastaanottaja.txt"
        End Select

        Dim objReader As IO.StreamReader
        objReader = New IO.StreamReader(tiedosto)
        Dim sLine As String

        sLine = objReader.ReadToEnd()

        objReader.Close()

        ' The value is matched against whole lines, so a value contained in an existing longer
        ' entry is still appended. An empty value matches the empty text after a final line
        ' break, so it adds no entry.
        If Array.IndexOf(Split(sLine.Replace(vbCr, ""), vbLf), sisalto) = -1 Then

            Dim fs As New System.IO.FileStream(tiedosto, IO.FileMode.Append, IO.FileAccess.Write)
            Dim sw As New System.IO.StreamWriter(fs)

            sw.WriteLine(sisalto)
            sw.Close()

        End If
    End Sub

    ''' <summary>
    ''' Reads every line, sorts them, adds each to the combo box chosen by ComNro and shows the
    ''' first sorted entry as the combo text. For example, lines "b" and "a" give items a, b with
    ''' text a. Duplicate lines are all added.
    ''' </summary>
    Private Sub HaeCombo(ByVal TiedostoNimi As String, ByVal ComNro As Long)

        Dim list As New ArrayList
        Dim osa As Boolean
        Dim laht As Boolean
        Dim vast As Boolean
        Dim rahti As Boolean

        osa = False
        laht = False
        vast = False
        rahti = False

        Try

            Dim objReader As IO.StreamReader
            ' Combo items are loaded only here, so values appended later by TallennaCombo appear
            ' in the list only on the next load.
            objReader = New IO.StreamReader("\My Documents\" & TiedostoNimi & ".txt")
            Dim sLine As String

            Do

                sLine = objReader.ReadLine()
                If sLine Is Nothing = False Then
                    list.Add(sLine)
                End If

            Loop Until sLine Is Nothing
            objReader.Close()

            ' ArrayList.Sort uses the default comparer, which orders strings by culture-aware
            ' comparison.
            list.Sort()
            Dim tulos As String

            For Each tulos In list

                If ComNro = 1 Then
                    ComboBox1.Items.Add(tulos)
                End If
                If ComNro = 2 Then
                    ComboBox2.Items.Add(tulos)
                End If
                If ComNro = 3 Then
                    ComboBox3.Items.Add(tulos)
                End If
                If ComNro = 4 Then
                    ComboBox4.Items.Add(tulos)
                End If

                ' Each flag lets only the first sorted entry set the displayed text.
                If ComNro = 1 And rahti = False Then
                    ComboBox1.Text = tulos
                    rahti = True
                End If

                If ComNro = 2 And laht = False Then
                    ComboBox2.Text = tulos
                    laht = True
                End If

                If ComNro = 3 And osa = False Then
                    ComboBox3.Text = tulos
                    osa = True
                End If

                If ComNro = 4 And vast = False Then
                    ComboBox4.Text = tulos
                    vast = True
                End If


            Next tulos

        Catch ex As Exception
            ' On any read error the combo box keeps whatever was added before the error, and the
            ' message names the file path.
            MessageBox.Show("Valikon oletusarvot puuttuvat: " & "\My Documents\" & TiedostoNimi & ".txt " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' A tap on the count label refreshes it.
    ''' </summary>
    Private Sub Label19_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label19.MouseDown
        haerivit()
    End Sub

    ''' <summary>
    ''' Activation also refreshes the count, so it stays current after returning from other windows.
    ''' </summary>
    Private Sub Inventaari_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        haerivit()
    End Sub

    ''' <summary>
    ''' After OK, deletes received.csv and claim.csv; Cancel deletes nothing. Either way the count
    ''' is refreshed, and it comes from lista.csv, which is not deleted here.
    ''' </summary>
    Private Sub Button6_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        'Tyhjennä
        Dim tiedosto As String
        Dim tiedosto2 As String
        Dim tied As FileInfo
        Dim kuittaukset As FileInfo

        tiedosto = "\My Documents\received.csv"
        tied = New FileInfo(tiedosto)
        tiedosto2 = "\My Documents\claim.csv"
        kuittaukset = New FileInfo(tiedosto2)
        If MessageBox.Show("Kaikki tallennetut rivit poistetaan.", "Vastaanotto", MessageBoxButtons.OKCancel, MessageBoxIcon.None, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.OK Then

            Try

                ' If the first Delete throws, claim.csv is not deleted and the error is shown
                ' instead of the confirmation.
                tied.Delete()
                kuittaukset.Delete()
                MessageBox.Show("Rivit tyhjennetty.", "Vastaanotto", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)

            Catch ex As Exception
                MessageBox.Show("Rivien tyhjennys epäonnistui: " & ex.Message, "Vastaanotto", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
            End Try

        Else

        End If

        haerivit()
        TextBox1.Focus()
        Exit Sub

    End Sub

    ''' <summary>
    ''' Saves, then clears TextBox1 and confirms. If TallennaKaikki throws, the exception leaves the
    ''' handler before the confirmation is shown.
    ''' </summary>
    Private Sub Button2_Click_2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        'lahetys
        TallennaKaikki()
        TextBox1.Text = ""
        TextBox1.Focus()
        MessageBox.Show("Rivit tallennettu.", "Vastaanotto", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
    End Sub

    ''' <summary>
    ''' Shows or hides the soft keyboard by hand.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        'näppäimistö
        If InputPanel1.Enabled = True Then
            InputPanel1.Enabled = False
        Else
            InputPanel1.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter hides the soft keyboard and keeps focus in TextBox4.
    ''' </summary>
    Private Sub TextBox4_KeyUp1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyUp
        If Not e.KeyCode = Keys.Enter Then Exit Sub
        If TextBox4.TextLength > 0 Then
            TextBox4.Text = Replace(TextBox4.Text.Trim, ";", " ")
        End If
        InputPanel1.Enabled = False
    End Sub

    ''' <summary>
    ''' Enter hides the soft keyboard and keeps focus in TextBox6.
    ''' </summary>
    Private Sub TextBox6_KeyUp1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyUp
        If Not e.KeyCode = Keys.Enter Then Exit Sub
        If TextBox6.TextLength > 0 Then
            TextBox6.Text = Replace(TextBox6.Text.Trim, ";", " ")
        End If
        InputPanel1.Enabled = False
    End Sub

    ''' <summary>
    ''' Enter hides the keyboard and moves focus to TextBox3. Its GotFocus handler shows the
    ''' keyboard again, so it stays up for TextBox3.
    ''' </summary>
    Private Sub TextBox7_KeyUp1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyUp
        If Not e.KeyCode = Keys.Enter Then Exit Sub
        If TextBox7.TextLength > 0 Then
            TextBox7.Text = Replace(TextBox7.Text.Trim, ";", " ")

        End If
        InputPanel1.Enabled = False
        TextBox3.Focus()
    End Sub

    ''' <summary>
    ''' Enter hides the soft keyboard and leaves focus in TextBox3.
    ''' </summary>
    Private Sub TextBox3_KeyUp1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyUp
        If Not e.KeyCode = Keys.Enter Then Exit Sub
        If TextBox3.TextLength > 0 Then
            TextBox3.Text = Replace(TextBox3.Text.Trim, ";", " ")
        End If
        InputPanel1.Enabled = False
    End Sub

    ''' <summary>
    ''' Focusing TextBox3 always brings the soft keyboard up, whether by tap or from TextBox7.
    ''' </summary>
    Private Sub TextBox3_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.GotFocus
        InputPanel1.Enabled = True
    End Sub

    ''' <summary>
    ''' Closing the form ends Application.Run in Main.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Me.Close()
    End Sub
End Class
