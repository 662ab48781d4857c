Imports System.IO
Imports OpenQA.Selenium
Imports OpenQA.Selenium.Chrome
Imports System.Speech.Synthesis
Imports System.Text

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only the first two characters of verze matter to the loader: they are compared with the
    ''' first two characters of field 4 in each file's checksum row.
    ''' </summary>
    Private verze As String
    'Memtabulky slouží pro načtení vstupních souborů a pro ukládání vět
    Private column As DataColumn
    Private view As DataView
    ''' <summary>
    ''' Set to 1 whenever an input line is rejected. The summary then clears it and writes one extra
    ''' blank line.
    ''' </summary>
    Private Zapis As Boolean
    Private Stanice As String
    ''' <summary>
    ''' A value above zero makes the CheckBox2 handler call UlozData(False) after NactiDefinice.
    ''' </summary>
    Private ZpracovanoVet As Integer
    ''' <summary>
    ''' Counts input files rolled back because their checksum did not match. Any nonzero count
    ''' switches CheckBox1 on after loading.
    ''' </summary>
    Public SouborZmenen As Integer
    'Mluvení strojového hlasu
    'Složka se Sloučenými daty z aktuální verze programu
    Private MojeSlozka As String
    'Jde o inicalizační cyklus programu
    Private Inicializace As Boolean
    Private dragging As Boolean
    Private dragCursorPoint As Point
    Private dragFormPoint As Point
    ''' <summary>
    ''' Typed Object and assigned straight to BackColor, so it must hold a Color value when night
    ''' mode is turned on.
    ''' </summary>
    Private DuoCerna As Object
    ''' <summary>
    ''' Also an Object given to BackColor, here as the day-mode background of the text boxes.
    ''' </summary>
    Private CornSilk As Object

    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents Timer4 As System.Windows.Forms.Timer
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Timer7 As System.Windows.Forms.Timer
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' AppActivate sits in its own Try, so a failed activation does not prevent NactiDefinice from
    ''' running. Data is saved only when ZpracovanoVet is positive.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
        Try
            AppActivate(BrowserProcID)
        Catch ex As Exception
        End Try
        Try
            NactiDefinice()
            If ZpracovanoVet > 0 Then UlozData(False)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CheckBox3_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox3.CheckedChanged
        Try
            ' The flag is raised before Timer3 starts, so Mluvi is already True when the timer
            ' fires.
            Mluvi = 1
            Timer3.Start()
            AppActivate(BrowserProcID)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Checked means night mode. The form becomes borderless, so the drag handlers are then the
    ''' only way to move it. The controls are raised above RichTextBox1 and recoloured. Unchecked
    ''' restores the sizable border and the system colours.
    ''' </summary>
    Private Sub CheckBox6_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox6.CheckedChanged
        Try
            If CheckBox6.Checked Then
                Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
                If Me.WindowState = FormWindowState.Normal Then
                    ' Setting CheckBox7 raises its CheckedChanged. That handler applies the window
                    ' state that is already current, so the size does not change.
                    CheckBox7.Checked = 0
                End If

                If Me.WindowState = FormWindowState.Maximized Then
                    CheckBox7.Checked = 1
                End If
                ' CheckBox7 is shown only in night mode, because the borderless window has no
                ' caption buttons for maximizing.
                CheckBox7.Visible = 1
                CheckBox7.BackColor = Color.DimGray
                CheckBox7.ForeColor = Color.Cornsilk
                RichTextBox1.BringToFront()
                TextBox2.BringToFront()
                TextBox3.BringToFront()
                CheckBox6.BringToFront()
                CheckBox7.BringToFront()
                Button2.BringToFront()
                PictureBox1.BringToFront()
                PictureBox2.BringToFront()
                ' PictureBox2 appears only when CheckBox4 is also checked. Leaving night mode
                ' always hides it.
                If CheckBox4.Checked = True Then
                    PictureBox2.Visible = 1
                End If
                PictureBox2.BackColor = DuoCerna
                PictureBox1.BackColor = DuoCerna
                RichTextBox1.BackColor = DuoCerna
                TextBox1.BackColor = DuoCerna
                TextBox2.BackColor = DuoCerna
                TextBox3.BackColor = DuoCerna
                TextBox4.BackColor = DuoCerna
                ' The caption names the mode a click switches to: "Den" while night mode is on,
                ' "Noc" while it is off.
                CheckBox6.Text = "Den"
                CheckBox6.BackColor = Color.DimGray
                Button2.BackColor = Color.DimGray
                RichTextBox1.ForeColor = Color.Khaki
                TextBox1.ForeColor = Color.Cornsilk
                TextBox2.ForeColor = Color.Cornsilk
                TextBox3.ForeColor = Color.Cornsilk
                TextBox4.ForeColor = Color.Cornsilk
                CheckBox6.ForeColor = Color.Cornsilk
                Button2.ForeColor = Color.Cornsilk
            Else
                Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
                PictureBox2.Visible = 0
                CheckBox7.Visible = 0
                RichTextBox1.SendToBack()
                PictureBox1.BackColor = SystemColors.Window
                RichTextBox1.BackColor = SystemColors.Window
                TextBox1.BackColor = CornSilk
                TextBox2.BackColor = CornSilk
                TextBox3.BackColor = CornSilk
                TextBox4.BackColor = CornSilk
                CheckBox6.Text = "Noc"
                CheckBox6.BackColor = SystemColors.ButtonFace
                Button2.BackColor = SystemColors.ButtonFace
                RichTextBox1.ForeColor = SystemColors.WindowText
                TextBox1.ForeColor = SystemColors.WindowText
                TextBox2.ForeColor = SystemColors.WindowText
                TextBox3.ForeColor = SystemColors.WindowText
                TextBox4.ForeColor = SystemColors.WindowText
                CheckBox6.ForeColor = SystemColors.ControlText
                Button2.ForeColor = SystemColors.ControlText
            End If
            AppActivate(BrowserProcID)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only restoring returns focus to the browser. Maximizing leaves focus on this form.
    ''' </summary>
    Private Sub CheckBox7_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox7.CheckedChanged
        Try
            If CheckBox7.Checked Then
                Me.WindowState = FormWindowState.Maximized
            Else
                Me.WindowState = FormWindowState.Normal
                AppActivate(BrowserProcID)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A drag starts only when the window is in normal state, night mode is on and BlockDragging is
    ''' off. Screen positions are saved rather than e.Location, so moving the form does not shift
    ''' the reference point.
    ''' </summary>
    Private Sub Form1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox2.MouseDown, TextBox3.MouseDown, PictureBox1.MouseDown
        If Me.WindowState = FormWindowState.Normal And CheckBox6.Checked And BlockDragging = 0 Then
            Me.dragging = True
            Me.dragCursorPoint = Cursor.Position
            Me.dragFormPoint = Me.Location
        End If
    End Sub

    ''' <summary>
    ''' This drag start ignores BlockDragging, so PictureBox2 can always move the window in night
    ''' mode.
    ''' </summary>
    Private Sub PictureBox2_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox2.MouseDown
        If Me.WindowState = FormWindowState.Normal And CheckBox6.Checked Then
            Me.dragging = True
            Me.dragCursorPoint = Cursor.Position
            Me.dragFormPoint = Me.Location
        End If
    End Sub

    Private Sub Form1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox2.MouseMove, TextBox3.MouseMove, PictureBox1.MouseMove, PictureBox2.MouseMove
        If dragging Then
            ' Example: the drag starts with the cursor at (500,300) and the form at (100,100).
            ' When the cursor reaches (520,310), dif is (20,10) and the form moves to (120,110).
            Dim dif As Point = Point.Subtract(Cursor.Position, New Size(Me.dragCursorPoint))
            Me.Location = Point.Add(Me.dragFormPoint, New Size(dif))
        End If
    End Sub

    ''' <summary>
    ''' Releasing the button over any of the four controls ends the drag.
    ''' </summary>
    Private Sub Form1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox2.MouseUp, TextBox3.MouseUp, PictureBox1.MouseUp, PictureBox2.MouseUp
        Try
            If dragging Then
                dragging = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged
        Try
            AppActivate(BrowserProcID)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Acts once: the timer stops itself, then hands off to Timer3 with Mluvi already set.
    ''' </summary>
    Private Sub Timer4_Tick(sender As Object, e As EventArgs) Handles Timer4.Tick
        Timer4.Stop()
        Mluvi = 1
        Timer3.Start()
    End Sub

    ''' <summary>
    ''' Stopping Timer3 first makes each timer start produce a single utterance. Mluvi is cleared
    ''' after the Try, so it is reset even when speaking throws, for example when ComboBox1 has no
    ''' selected item.
    ''' </summary>
    Private Sub Promluv(sender As Object, e As EventArgs) Handles Timer3.Tick
        Timer3.Stop()
        Mluvi = 1

        Try
            ' The greeting replaces the sentence only for a female voice. With uzivatel "abc", the
            ' spoken text becomes "Hello abc , how are you?".
            If precti.Contains("my name is Jalravia") And speaker.Voice.Gender = VoiceGender.Female Then precti = "Hello" & osloveni & ", how are you?"
            ' Czech names are respelled before speaking, for example "Jitka" becomes "Yitka".
            precti = precti.Replace("František", "Frantishek").Replace("Matěj", "Maatteyy").Replace("Kateřina", "Katerina").Replace("Žofie", "Zoffiea").Replace("Jitka", "Yitka")
            ' The "Bez hlasu" item skips speech, but Mluvi is still cleared at the end.
            If ComboBox1.SelectedItem.ToString <> "Bez hlasu" Then
                If CheckBox4.Checked Then StartStop()
                If CheckBox3.Checked Then
                    ' The slow mode speaks at rate -3 with " - " between words. Afterwards the
                    ' rate goes back to TrackBar1's value, one lower for voices whose name
                    ' contains "Justin".
                    speaker.Rate = -3 : speaker.Speak(precti.Replace(" ", " - ")) : If speaker.Voice.Name.ToString.Contains("Justin") Then speaker.Rate = TrackBar1.Value - 1 Else speaker.Rate = TrackBar1.Value
                Else
                    speaker.Speak(precti)
                End If
                If CheckBox4.Checked Then Timer7.Start()
            End If
        Catch ex As Exception
        End Try
        Mluvi = 0
    End Sub

    ''' <summary>
    ''' Builds the table schema, then loads every Vety*.csv in MojeSlozka. Each file is checked
    ''' against a control row and rolled back as a whole if its totals disagree. Finally the
    ''' lowercased, newest-first copy in lower is built. Any exception outside the per-line Try
    ''' closes the form.
    ''' </summary>
    Private Sub VytvorTabulky()
        'Tato procedura vytvoří strukturuy tabulek table (jako výstup ze zpracování vstupních souborů) 
        'a lower (pro ukládání vět jakožto primárních dat). Tyto tabulky nemají být odvozeny od stávajících 
        'podkladových tabulek, protože ty mají strukturu podle struktury souboru Vety%.csv, která se u různých 
        'verzí liší. Struktura podkladových tabulek je pevně dána verzí programu. Pokud se naimportují strukturně 
        'odlišné tabulky, dojde ke zhroucení programu.
        Try
            '2. Založí primární status u tabulky table
            column = New DataColumn()
            ' Cas is a DateTime column, so each text timestamp is converted when it is assigned. A
            ' line whose timestamp cannot be converted throws inside the per-line Try and is
            ' rejected.
            column.DataType = Type.GetType("System.DateTime")
            column.ColumnName = "Cas"
            column.ReadOnly = False
            column.Unique = True
            table.Columns.Add(column)

            '3. Postupně se přidají všechny zbývající položky k tabulce table.
            column = New DataColumn()
            ' Column order matters: file fields are copied by position, as Cas, Overeno, Kurz,
            ' Dovednost, Typ, Anglicky, Cesky. A valid line therefore has exactly seven fields.
            column.DataType = Type.GetType("System.String")
            column.ColumnName = "Overeno"
            column.AutoIncrement = False
            column.Caption = "Overeno"
            column.ReadOnly = False
            column.Unique = False
            table.Columns.Add(column)

            column = New DataColumn()
            column.DataType = Type.GetType("System.String")
            column.ColumnName = "Kurz"
            column.AutoIncrement = False
            column.Caption = "Kurz"
            column.ReadOnly = False
            column.Unique = False
            table.Columns.Add(column)

            column = New DataColumn()
            column.DataType = Type.GetType("System.String")
            column.ColumnName = "Dovednost"
            column.AutoIncrement = False
            column.Caption = "Dovednost"
            column.ReadOnly = False
            column.Unique = False
            table.Columns.Add(column)

            column = New DataColumn()
            column.DataType = Type.GetType("System.String")
            column.ColumnName = "Typ"
            column.AutoIncrement = False
            column.Caption = "Typ"
            column.ReadOnly = False
            column.Unique = False
            table.Columns.Add(column)

            column = New DataColumn()
            column.DataType = Type.GetType("System.String")
            column.ColumnName = "Anglicky"
            column.AutoIncrement = False
            column.Caption = "Anglicky"
            column.ReadOnly = False
            column.Unique = False
            table.Columns.Add(column)

            column = New DataColumn()
            column.DataType = Type.GetType("System.String")
            column.ColumnName = "Cesky"
            column.AutoIncrement = False
            column.Caption = "Cesky"
            column.ReadOnly = False
            column.Unique = False
            table.Columns.Add(column)
            'Nakonec se definuje primární klíč u tabulky table
            Dim PrimaryKeyColumns(0) As DataColumn
            PrimaryKeyColumns(0) = table.Columns("Cas")
            table.PrimaryKey = PrimaryKeyColumns

            Dim FilePath As String
            Dim FileDialog As String
            FilePath = MojeSlozka
            FileDialog = "Vety*.csv"

            'Jsou nalezeny soubory všechny soubory Vety* .csv ve složce Files
            If Directory.GetFiles(FilePath, FileDialog).Length = 0 Then
                AppActivate(MujProcID)
                MessageBox.Show("Nebyl nalezen žádný soubor " & FileDialog & " . Žádné věty nebudou naimportovány. Případné nové věty budou při ukončení programu uloženy do souboru Vety.csv ." & vbCrLf, "Nebyly nalezeny žádné věty.", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                RichTextBox1.AppendText("Zpracovávám vstupní soubory." & vbCrLf & vbCrLf)
                RichTextBox1.ScrollToCaret()
            End If

            For Each DataFile As String In Directory.GetFiles(FilePath, FileDialog)
                NactiSoubor(DataFile, FileDialog)
            Next

            ' Without a value from Vety.csv, Stanice falls back to the current local time as a
            ' digit string.
            If Stanice = "" Then Stanice = String.Format("{0:yyyMMddHHmmss}", Now())
            ' Contains yields a Boolean compared with 0, so osloveni is set only when the
            ' lowercased name does not contain "no name".
            If uzivatel.ToLower.Contains("no name") = 0 Then osloveni = " " & uzivatel & " "
            ' The summary and the building of lower run only when CheckBox1 was not set by the
            ' Vety.csv flag.
            If CheckBox1.Checked = 0 Then
                If Zapis = 1 Then
                    Zapis = 0
                    RichTextBox1.AppendText(vbCrLf)
                End If
                RichTextBox1.AppendText("Hotovo, bylo nalezeno " & table.Rows.Count.ToString & " vět." & vbCrLf & vbCrLf)
                RichTextBox1.AppendText("Doporučuji aktivovat funkci HLEDAT VĚTY VE VŠECH ZDROJÍCH." & vbCrLf & "Aktivujete ji tlačítkem HLEDAT VĚTY." & vbCrLf & vbCrLf)
                RichTextBox1.ScrollToCaret()
                VytvorLower()

                If SouborZmenen > 0 Then
                    RichTextBox1.AppendText("Některý soubor s větami byl vynechán. Aktivuji funkci HLEDAT VĚTY pro stažení globálních dat." & vbCrLf & vbCrLf)
                    CheckBox1.Checked = 1
                    RichTextBox1.ScrollToCaret()
                End If
            End If
            ' Inicializace is cleared before the toggle, so the CheckBox1 handler sees loading as
            ' finished.
            Inicializace = 0
            If CheckBox1.Checked Then
                ' Switching off and then on raises CheckedChanged even when the box was already
                ' checked.
                CheckBox1.Checked = 0 : CheckBox1.Checked = 1
            End If
        Catch ex As Exception
            ' The error path still assigns Stanice, ends the browser session and ignores its
            ' errors, shows the message in front of the other windows, and closes the form.
            If Stanice = "" Then Stanice = String.Format("{0:yyyMMddHHmmss}", Now())
            Try : driver.Quit() : Catch exx As Exception : End Try
            AppActivate(MujProcID)
            MessageBox.Show("Došlo k chybě při vytváření tabulek pro ukládání vět. Program bude ukončen." & vbCrLf & ex.Message, "Chyba při vytváření tabulek.", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()

        End Try


    End Sub


    ' Reads one Vety*.csv file into table. A file whose character total differs from its control row
    ' is rolled back as a whole; bad lines are rejected.
    Private Sub NactiSoubor(DataFile As String, FileDialog As String)
        Dim WordsSum As Long
        Dim WordsSumFiles As Long
        ' Both totals restart for every file, so one file's checksum never mixes with
        ' another's.
        WordsSum = 0 : WordsSumFiles = 0
        ' Commits the rows of the previous file that passed. A later RejectChanges can
        ' then undo only the current file's rows.
        table.AcceptChanges()      'Commit předchozího načteného souboru
        'Tady se načítají věty
        Using vFILE As New Microsoft.VisualBasic.FileIO.TextFieldParser(DataFile, System.Text.Encoding.GetEncoding("Windows-1250"))
            vFILE.TextFieldType = FileIO.FieldType.Delimited
            ' Whitespace is not trimmed, so the character totals include surrounding
            ' spaces. The values stored at the row copy are trimmed.
            vFILE.TrimWhiteSpace = False
            vFILE.SetDelimiters(";")
            ' The first record is read and discarded as a header. A file holding only a
            ' header yields totals of 0 and 0 and passes with no rows.
            Dim delimitedFields() As String = vFILE.ReadFields()
            While Not (vFILE.EndOfData)
                Try
                    delimitedFields = vFILE.ReadFields()
                    'Hlídání počtu polí : 
                    If delimitedFields.Length <> table.Columns.Count Then
                        RichTextBox1.AppendText("Řádka " & delimitedFields(0) & " má nesprávný počet polí a bude vyřazena." & vbCrLf)
                        RichTextBox1.ScrollToCaret()
                        Zapis = 1
                        For z As Integer = 0 To delimitedFields.Length - 1
                            WordsSum = WordsSum + delimitedFields(z).Length
                        Next
                    ElseIf delimitedFields(5).Contains("Za hodinu se opět zapn") Or delimitedFields(5).Contains("They will be back in 1 hour.") Or delimitedFields(6).Contains("Za hodinu se opět zapn") Or delimitedFields(6).Contains("They will be back in 1 hour.") Then
                        RichTextBox1.AppendText("Řádka " & delimitedFields(0) & " není korektní větou kurzu a bude vyřazena." & vbCrLf)
                        RichTextBox1.ScrollToCaret()
                        Zapis = 1
                        For z As Integer = 0 To delimitedFields.Length - 1
                            WordsSum = WordsSum + delimitedFields(z).Length
                        Next
                    Else
                        ' For these Typ prompts, Overeno becomes "0" before the row is
                        ' stored and before lengths are summed. A field of "12" therefore
                        ' contributes 1 character, not 2.
                        If delimitedFields(4) = "Napište v ceštine" Or delimitedFields(4) = "Napište v anglictine" Or delimitedFields(4) = "Preložte" Or
                        delimitedFields(4) = "Reknete tuto vetu" Or delimitedFields(4) = "Vyberte chybející slovo" Or delimitedFields(4) = "Seradte slova, která slyšíte" Then
                            delimitedFields(1) = 0
                        End If

                        row = table.NewRow()
                        For i As Integer = 0 To delimitedFields.Length - 1
                            row(i) = delimitedFields(i).Trim
                        Next
                        ' The row whose Cas text equals "11.11.2222 11:11:11.11" is the
                        ' control row. It is never stored and never counted; field 5 holds
                        ' the expected character total.
                        If String.Format("{0:dd.MM.yyyy HH:mm:ss.ff}", delimitedFields(0)) = "11.11.2222 11:11:11.11" Then
                            ' Val gives 0 for non-numeric text, so a malformed total
                            ' causes a mismatch unless the file's counted total is also 0.
                            WordsSumFiles = Val(delimitedFields(5))
                            ' When the first two characters of Typ differ from verze, the
                            ' expected total is replaced by 666. The file then passes only
                            ' if its counted total happens to equal that number.
                            If delimitedFields(4).Trim.Substring(0, 2) <> verze.Substring(0, 2) Then WordsSumFiles = 666
                            ' Only the file named exactly Vety.csv (the pattern without
                            ' its asterisk) supplies Stanice, uzivatel and the CheckBox1
                            ' flag "-1".
                            If Path.GetFileName(DataFile) = FileDialog.Replace("*", "") Then
                                Stanice = delimitedFields(6)
                                If delimitedFields(2).Trim <> "" And delimitedFields(2).Trim <> "Config" Then uzivatel = delimitedFields(2)
                                If delimitedFields(1) = "-1" Then CheckBox1.Checked = True
                            End If
                        Else
                            ' The first row seen with a given timestamp wins, across all
                            ' files. Later duplicates are skipped but still counted in the
                            ' total. Apostrophes are doubled so the filter string stays
                            ' valid.
                            If table.Select("Cas = '" & delimitedFields(0).Replace("'", "''") & "'").Length = 0 Then
                                table.Rows.Add(row)
                            End If
                            For z As Integer = 0 To delimitedFields.Length - 1
                                WordsSum = WordsSum + delimitedFields(z).Length
                            Next
                        End If
                    End If
                Catch vex As Exception
                    ' A line the reader cannot parse is named by its own first field.
                    If TypeOf vex Is FileIO.MalformedLineException Then delimitedFields = vFILE.ErrorLine.Split(";"c)
                    RichTextBox1.AppendText("Řádka " & delimitedFields(0) & " není platná a bude vyřazena. " & vex.Message & vbCrLf)
                    RichTextBox1.ScrollToCaret()
                    Zapis = 1
                End Try
                ' Lets the form repaint and show log lines while a long file is read.
                Application.DoEvents()
            End While
            ' Example: data lines totalling 120 characters with "120" in the control row
            ' keep their rows. Without a control row the expected total stays 0, so any
            ' file with content is rolled back.
            If WordsSum <> WordsSumFiles Then
                table.RejectChanges()      'Žádný v načteném souboru se neuložil z důvodu pochybnosti o kvalitě souboru
                SouborZmenen += 1
                RichTextBox1.AppendText(WordsSum & vbCrLf & WordsSumFiles & vbCrLf)
                RichTextBox1.AppendText("Soubor " & DataFile & " byl pozměněn nebo pochází z jiné verze. Žádné věty z tohoto souboru nebyly načteny." & " " & vbCrLf & vbCrLf)
                RichTextBox1.ScrollToCaret()
            End If
        End Using
    End Sub

    ' Builds lower, the lowercased copy of table sorted newest first, in which sentences are looked up.
    Private Sub VytvorLower()
        'Pro tabulku Lower a její uživatelský formulář se odstraní sloupec Status a seřadí se podle data poslední editace
        lower = view.ToTable(False, "Cas", "Overeno", "Kurz", "Dovednost", "Typ", "Anglicky", "Cesky")

        lower.Columns("Cas").DataType = Type.GetType("System.DateTime")           'Zbavení se stringového datového typu pro vyhledávání
        lower.DefaultView.Sort = "Cas DESC"                                    'Nově vytvořená view se seřadí podle sloupce time
        ' Copying the sorted DefaultView gives a table whose rows are physically in
        ' newest-first order.
        lower = lower.DefaultView.ToTable                                      'Nově vytvořená view se zkopíruje na DataTable Lower
        ' Only lower's text is lowercased. table keeps the original casing.
        For Each row As DataRow In lower.Rows
            row("Anglicky") = row("Anglicky").ToString.ToLower
            row("Cesky") = row("Cesky").ToString.ToLower
        Next
    End Sub


    ''' <summary>
    ''' The start: the data folder, the sentence tables, the selector definitions, the voice and
    ''' reading-mode lists, Chrome on the site's start page, the timers that run by themselves and
    ''' the greeting, spoken through ComboBox1's voice choice and Timer3.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Inicializace = True
        konec = True
        MujProcID = Process.GetCurrentProcess().Id
        verze = My.Application.Info.Version.ToString
        MojeSlozka = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "DuoBooster")
        Directory.CreateDirectory(MojeSlozka)
        uzivatel = "No Name"
        osloveni = " "
        table = New DataTable("Vety")
        view = New DataView(table)
        Dovednosti = New List(Of Object())
        Alternativy = New List(Of String)
        OknaProhlizece = New List(Of String)
        PouzitoBankaHlas = New List(Of String)
        Nalezeno = {""}
        NalezenoRep = {""}
        DuoCerna = Color.FromArgb(19, 31, 36)
        CornSilk = Color.Cornsilk
        speaker = New SpeechSynthesizer()
        For Each hlas As InstalledVoice In speaker.GetInstalledVoices()
            ComboBox1.Items.Add(hlas.VoiceInfo.Name)
        Next
        ComboBox1.Items.Add("Bez hlasu")
        ComboBox2.Items.AddRange({"Číst zadání", "Se zpožděním", "Nečíst zadání"})
        ComboBox2.SelectedIndex = 0
        Try
            Dim bezici = Process.GetProcesses().Select(Function(p) p.Id).ToList()
            Dim options As New ChromeOptions()
            options.AddArguments("--disable-gpu")
            options.AddArguments("--window-position=" & (Width + 10) & ",0")
            options.AddArguments("--window-size=1024,768")
            driver = New ChromeDriver(options)
            ' The browser is the first Chrome process that was not running before the driver started it.
            Dim prohlizec = Process.GetProcessesByName("chrome").Concat(Process.GetProcessesByName("chromium")).Where(Function(p) Not bezici.Contains(p.Id)).OrderBy(Function(p) p.Id).FirstOrDefault()
            If prohlizec IsNot Nothing Then BrowserProcID = prohlizec.Id
            OknaProhlizece = driver.WindowHandles.ToList
            driver.Navigate().GoToUrl("https://www.duolingo.com/learn")
        Catch ex As Exception
            RichTextBox1.AppendText("Došlo k chybě při spouštění prohlížeče Chrome. " & ex.Message & vbCrLf & vbCrLf)
        End Try
        VytvorTabulky()
        NactiDefinice()
        Timer1.Start()
        Timer12.Start()
        Timer14.Start()
        precti = "Hello" & osloveni & ", my name is Jalravia. How do you do?"
        speaker.Volume = 99
        ComboBox1.SelectedIndex = 0
    End Sub

    ' Reads the CSS selectors from Definice.txt in the data folder ("Name=selector" lines, # comments);
    ' the copy shipped beside the program is placed there first when the folder has none.
    Private Sub NactiDefinice()
        Dim soubor As String = Path.Combine(MojeSlozka, "Definice.txt")
        If Not File.Exists(soubor) Then File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Definice.txt"), soubor)
        For Each radka As String In File.ReadAllLines(soubor, Encoding.UTF8)
            Dim rovnitko As Integer = radka.IndexOf("=")
            If radka.StartsWith("#") Or rovnitko < 1 Then Continue For
            Dim pole = GetType(Form1).GetField(radka.Substring(0, rovnitko).Trim, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            If pole IsNot Nothing AndAlso pole.FieldType Is GetType(String) Then pole.SetValue(Me, radka.Substring(rovnitko + 1).Trim)
        Next
    End Sub

    ' Writes the whole table in the format VytvorTabulky reads: Windows-1250, ";", the header line,
    ' the rows and the control row with the flag of CheckBox1, the user, verze, the character total
    ' counted as VytvorTabulky counts it, and the station.
    Private Sub ZapisVety(soubor As String)
        Dim radky As New List(Of String) From {"Cas;Overeno;Kurz;Dovednost;Typ;Anglicky;Cesky"}
        Dim WordsSum As Long = 0
        For Each radek As DataRow In table.Rows
            If radek.RowState = DataRowState.Deleted Then Continue For
            Dim polozky As String() = {String.Format("{0:dd.MM.yyyy HH:mm:ss.fff tt}", radek("Cas")), radek("Overeno").ToString, radek("Kurz").ToString, radek("Dovednost").ToString, radek("Typ").ToString, radek("Anglicky").ToString, radek("Cesky").ToString}
            For Each polozka As String In polozky
                WordsSum += polozka.Length
            Next
            radky.Add(String.Join(";", polozky.Select(AddressOf PolozkaCsv)))
        Next
        radky.Add(String.Join(";", {"11.11.2222 11:11:11.11", If(CheckBox1.Checked, "-1", "0"), PolozkaCsv(uzivatel), "Config", verze, WordsSum.ToString, Stanice}))
        File.WriteAllLines(soubor, radky, Encoding.GetEncoding("Windows-1250"))
    End Sub

    ' A value that starts with a quote or holds a delimiter or a line break is enclosed in quotes.
    Private Function PolozkaCsv(polozka As String) As String
        If polozka.StartsWith("""") Or polozka.Contains(";") Or polozka.Contains(vbLf) Or polozka.Contains(vbCr) Then Return """" & polozka.Replace("""", """""") & """"
        Return polozka
    End Function

    ' Saves the sentence store to Vety.csv in the data folder; at closing (konecne) a failure is shown
    ' in a message box, otherwise in the log.
    Public Sub UlozData(konecne As Boolean)
        Try
            ZapisVety(Path.Combine(MojeSlozka, "Vety.csv"))
            ZpracovanoVet = 0
        Catch ex As Exception
            If konecne Then
                MessageBox.Show("Došlo k chybě při ukládání vět do souboru Vety.csv ." & vbCrLf & ex.Message, "Chyba při ukládání vět.", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                RichTextBox1.AppendText("Došlo k chybě při ukládání vět do souboru Vety.csv . " & ex.Message & vbCrLf)
                RichTextBox1.ScrollToCaret()
            End If
        End Try
    End Sub

    ' The folder the stations share (My.Settings.SpolecnaSlozka, inside the data folder when relative).
    Private Function SpolecnaSlozka() As String
        Dim slozka As String = Path.Combine(MojeSlozka, My.Settings.SpolecnaSlozka)
        Directory.CreateDirectory(slozka)
        Return slozka
    End Function

    ' While sentences from all sources are on, shares this station's data as Vety<Stanice>.csv.
    Public Sub UlozSpolecnaData()
        If Not CheckBox1.Checked Then Exit Sub
        Try
            ZapisVety(Path.Combine(SpolecnaSlozka(), "Vety" & Stanice & ".csv"))
        Catch ex As Exception
            MessageBox.Show("Došlo k chybě při sdílení vět s ostatními stanicemi." & vbCrLf & ex.Message, "Chyba při ukládání vět.", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' "Hledat věty ve všech zdrojích": adds the other stations' Vety*.csv from the shared folder, with
    ' the same checks as VytvorTabulky, rebuilds lower and prints the summary.
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        If Inicializace Or Not CheckBox1.Checked Then Exit Sub
        Try
            For Each DataFile As String In Directory.GetFiles(SpolecnaSlozka(), "Vety*.csv")
                If Path.GetFileName(DataFile) <> "Vety" & Stanice & ".csv" Then NactiSoubor(DataFile, "Vety*.csv")
            Next
            table.AcceptChanges()
            RichTextBox1.AppendText("Hotovo, ve všech zdrojích bylo nalezeno " & table.Rows.Count.ToString & " vět." & vbCrLf & vbCrLf)
            RichTextBox1.ScrollToCaret()
            VytvorLower()
        Catch ex As Exception
            RichTextBox1.AppendText("Došlo k chybě při načítání vět ze všech zdrojů. " & ex.Message & vbCrLf)
            RichTextBox1.ScrollToCaret()
        End Try
        Try
            AppActivate(BrowserProcID)
        Catch ex As Exception
        End Try
    End Sub

End Class
