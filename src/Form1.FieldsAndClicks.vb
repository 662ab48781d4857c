Imports System.Collections.ObjectModel
Imports System.Runtime.InteropServices
Imports OpenQA.Selenium.Support.Extensions

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public uzivatel As String
    Dim osloveni As Object
    Dim driver As OpenQA.Selenium.IWebDriver
    Public BrowserProcID As Integer
    Dim MujProcID As Integer
    Dim prvni As String
    Dim docestiny As Boolean
    Dim row As Data.DataRow
    Dim lower As Data.DataTable
    Dim speaker As System.Speech.Synthesis.SpeechSynthesizer
    Public precti As String
    Dim VetaZadaniPosledni As String
    Public Mluvi As Boolean
    Dim VoiceInstalDate As Date
    Dim VyberBezi As Boolean
    Public Alternativy As List(Of String)
    Dim CitacAlternativ As Integer
    Dim altgr As Boolean
    Dim Zakoupeno As Date 'Datum zakoupení / ověření zmrazení
    Dim OklikejOdpovediHlas As Boolean
    Dim OklikejBankuHlas As Boolean
    Dim BlockDragging As Boolean
    Dim TlacitkoZkontrolujZelene As String
    Dim TlacitkoPokracovatCervene As String
    Dim TlacitkoPokracovatZelene As String
    Dim TlacitkoPokracovatZlute As String
    Dim TlacitkoPreskocit As String
    Dim TlacitkoStartSMerenim As String
    Dim TlacitkoZiskat As String
    Dim TlacitkoMikrofon As String
    Dim TlacitkoMikrofonNew As String
    Dim PosledniAkce As Integer
    Public Declare Function ShowWindow Lib "user32.dll" (ByVal hWnd As Integer, ByVal nCmdShow As Integer) As Boolean
    Dim AktivniThread As Long
    Dim StavStranky As String = ""
    Dim Autocontinue As Boolean
    Dim AutocontinueFull As Boolean
    Dim Brutus As Boolean
    Dim HledejNonstop As Boolean
    Dim HledejVetu As String = ""
    Dim SuperLovec As Boolean
    Dim Hlaseno As Integer
    Dim HlasZadaniZapnut As Boolean
    Dim HlasZadaniZpozden As Boolean
    Dim prepinat As Boolean
    Dim Nalezeno As String()
    Dim SlovaNalezeno As String()()
    Dim SlovaDuplicita As Boolean(,)
    Dim SlovaOdpoved As List(Of String)
    Dim SlovaAlternativa As List(Of String)
    Dim pole As Integer(,)
    Dim tolerancePocet As Integer()
    Dim cislo As Integer
    Dim sirka As Integer
    Dim Tema As String
    Dim TemaMinule As String
    Dim MaxPocetSlovShoda As Integer
    Dim MaxPomerSlovShoda As Single
    Dim PouzitoBankaHlas As List(Of String)
    Dim OdpovezenoNaMikrofon As Boolean
    Dim OdpovezenoNaMikrofonThread As Long
    Dim OdpovezenoNaMikrofonVeta As String = ""
    Dim Prenos As Boolean
    Dim Oklikavej As Integer
    Dim OknaProhlizece As List(Of String)
    Dim DuomeOkno As String
    Dim DuomePrepnuto As Boolean
    Dim VetaZadaniMinule As String = ""
    Dim VetaZadaniZnak As String = ""
    Dim NeznamaDovednost As Integer
    Dim BeziMikrofon As Boolean
    Dim PosledniVypsanoDoKonzole As String
    Dim zvyrazneno As Boolean
    Dim nahlaseno As Boolean
    ' CSS selectors of the lesson site, read by NactiDefinice from Definice.txt in the data folder.
    Dim NazevCviceni As String
    Dim ZadaniProVyberoveCviceni As String
    Dim ZadaniProDoplnovaniSlova As String
    Dim ZadaniProDoplnovaniSlova2 As String
    Dim ZadaniObycejne As String
    Dim ZadaniObycejneCasti As String
    Dim ZadaniObycejneStare As String
    Dim ZadaniObycejneStareCs As String
    Dim ZadaniDokonceteRozhovor As String
    Dim ZadaniDoplnteUdaj As String
    Dim ZadaniPrecteteSi As String
    Dim OdpovedSpravneAlternativa As String
    Dim OdpovedSpravneUplne As String
    Dim OdpovedChybaText As String
    Dim OdpovedChybaNazev As String
    Dim JineSpravneReseni As String
    Dim TextovePoleDoplnovaci As String
    Dim TextovePoleDoplnovaciPolicko As String
    Dim TlacitkaOdpovedi As String
    Dim BankaSlovOblast As String
    Dim TlacitkoBankaTyp1 As String
    Dim TlacitkoBankaTyp2 As String
    Dim TlacitkoBankaTyp3 As String
    Dim MenuStudium As String
    <Runtime.InteropServices.DllImport("user32.dll")> Public Shared Function GetLastInputInfo(ByRef plii As LASTINPUTINFO) As Boolean
    End Function
    Dim lastInputInf As LASTINPUTINFO

    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents TrackBar1 As TrackBar
    Friend WithEvents Timer11 As System.Windows.Forms.Timer
    Friend WithEvents CheckBox6 As CheckBox

    Private Sub Form1_DoubleClick(sender As Object, e As EventArgs) Handles MyBase.DoubleClick
        ' Builds a report of every sentence logged as complete: the fourth column (index 3) holds
        ' the sentence, and each distinct sentence gets one line with its sentence count.
        Dim MssRows() As Data.DataRow = lower.Select("Kurz = 'Komplet'")
        Dim SlovicekPocitadlo As Integer = 0
        Dim MssRows_Slovicko() As Data.DataRow
        ' Remembers sentences already listed, so a sentence logged several times shows up only
        ' once in the report.
        Dim LearnedSentences As New List(Of String)
        For Each MssRow As Data.DataRow In MssRows
            If LearnedSentences.Contains(MssRow.Item(3)) = False Then
                LearnedSentences.Add(MssRow.Item(3))
                'Najdu českou / anglickou větu a spočítám počet slovíček
                SlovicekPocitadlo = 0
                ' The sentence is first matched against the Cesky column. Doubling each apostrophe
                ' keeps it inside the quoted literal of the DataTable filter, so don't becomes
                ' 'don''t'.
                MssRows_Slovicko = lower.Select("Cesky = '" & MssRow.Item(3).Replace("'", "''") & "'")
                If MssRows_Slovicko.Count > 0 Then
                    'Bez pomlček a otazníků
                    Dim RozpisVeta(MssRows_Slovicko.Count - 1) As String
                    For RozpisVety As Integer = 0 To RozpisVeta.Count - 1
                        ' Each matching row adds its translation from the opposite column.
                        ' Trimming and stripping ? ! . , makes translations that differ only in
                        ' punctuation compare as equal.
                        RozpisVeta(RozpisVety) = MssRows_Slovicko(RozpisVety).Item("Anglicky").ToString.Trim.Replace("?", "").Replace("!", "").Replace(".", "").Replace(",", "")
                    Next
                    'Procházím slova, každé se, počínaje posledním, porovnává se svými předchůdci, dokud se nenajde shoda - duplicity vymaže (nastaví na prázdné).
                    For rs As Integer = RozpisVeta.Count - 1 To 1 Step -1
                        For rsd As Integer = rs - 1 To 0 Step -1
                            If RozpisVeta(rs) = RozpisVeta(rsd) Then
                                If RozpisVeta(rs).Length <= RozpisVeta(rsd).Length Then
                                    RozpisVeta(rs) = ""
                                    Exit For
                                Else
                                    RozpisVeta(rsd) = ""
                                End If
                            End If
                        Next
                    Next
                    ' The count is the number of non-empty, distinct translations. It stays 0 when
                    ' neither column matches.
                    For lw As Integer = 0 To RozpisVeta.Count - 1
                        If RozpisVeta(lw) <> "" Then
                            SlovicekPocitadlo += 1
                        End If
                    Next
                Else
                    ' If nothing matches as Cesky, the sentence is treated as English and the
                    ' Cesky column of the matching rows is counted the same way.
                    MssRows_Slovicko = lower.Select("Anglicky = '" & MssRow.Item(3).Replace("'", "''") & "'")
                    If MssRows_Slovicko.Count > 0 Then
                        'Bez pomlček a otazníků
                        Dim RozpisVeta(MssRows_Slovicko.Count - 1) As String
                        For RozpisVety As Integer = 0 To RozpisVeta.Count - 1
                            RozpisVeta(RozpisVety) = MssRows_Slovicko(RozpisVety).Item("Cesky").ToString.Trim.Replace("?", "").Replace("!", "").Replace(".", "").Replace(",", "")
                        Next
                        'Procházím slova, každé se, počínaje posledním, porovnává se svými předchůdci, dokud se nenajde shoda - duplicity vymaže (nastaví na prázdné).
                        For rs As Integer = RozpisVeta.Count - 1 To 1 Step -1
                            For rsd As Integer = rs - 1 To 0 Step -1
                                If RozpisVeta(rs) = RozpisVeta(rsd) Then
                                    If RozpisVeta(rs).Length <= RozpisVeta(rsd).Length Then
                                        RozpisVeta(rs) = ""
                                        Exit For
                                    Else
                                        RozpisVeta(rsd) = ""
                                    End If
                                End If
                            Next
                        Next
                        For lw As Integer = 0 To RozpisVeta.Count - 1
                            If RozpisVeta(lw) <> "" Then
                                SlovicekPocitadlo += 1
                            End If
                        Next
                    End If
                End If
                ' Appends the sentence, a tab and the count to the log.
                RichTextBox1.AppendText(MssRow.Item(3) & vbTab & SlovicekPocitadlo.ToString & vbCrLf)
            End If
        Next
        RichTextBox1.ScrollToCaret()
        ' Gives focus back to the browser process so typing continues there.
        AppActivate(BrowserProcID)
    End Sub


    Private Sub RichTextBox1_DoubleClick(sender As Object, e As EventArgs) Handles RichTextBox1.DoubleClick
        'Zaznamenává větu jako kompletní a vrací zpět na prohlížeč.
        Try
            ' While CheckBox6 is checked, a double-click only toggles BlockDragging and returns.
            ' In that case nothing is logged and focus stays here.
            If CheckBox6.Checked Then
                BlockDragging = Not BlockDragging
                Exit Sub
            End If
            ' Logs only when there is a last task sentence and no complete row exists yet for this
            ' sentence and this user. This stops repeated double-clicks from adding duplicates.
            If VetaZadaniPosledni <> "" AndAlso table.Select("Kurz = 'Komplet' and Dovednost = '" & VetaZadaniPosledni.Replace("'", "''") & "' and Anglicky = '" & uzivatel.Replace("'", "''") & "' ").Count = 0 Then
                'Najdu počet slovíček ve větě
                Dim SlovicekPocitadlo As Integer = 0
                ' Counts distinct translations with the same lookup and dedupe as the report
                ' handler. Here the lowercased sentence is used as the search key.
                Dim MssRows_Slovicko() As Data.DataRow = lower.Select("Cesky = '" & VetaZadaniPosledni.ToLower.Replace("'", "''") & "'")
                If MssRows_Slovicko.Count > 0 Then
                    'Bez pomlček a otazníků
                    Dim RozpisVeta(MssRows_Slovicko.Count - 1) As String
                    For RozpisVety As Integer = 0 To RozpisVeta.Count - 1
                        RozpisVeta(RozpisVety) = MssRows_Slovicko(RozpisVety).Item("Anglicky").ToString.Trim.Replace("?", "").Replace("!", "").Replace(".", "").Replace(",", "")
                    Next
                    'Procházím slova, každé se, počínaje posledním, porovnává se svými předchůdci, dokud se nenajde shoda - duplicity vymaže (nastaví na prázdné).
                    For rs As Integer = RozpisVeta.Count - 1 To 1 Step -1
                        For rsd As Integer = rs - 1 To 0 Step -1
                            If RozpisVeta(rs) = RozpisVeta(rsd) Then
                                If RozpisVeta(rs).Length <= RozpisVeta(rsd).Length Then
                                    RozpisVeta(rs) = ""
                                    Exit For
                                Else
                                    RozpisVeta(rsd) = ""
                                End If
                            End If
                        Next
                    Next
                    For lw As Integer = 0 To RozpisVeta.Count - 1
                        If RozpisVeta(lw) <> "" Then
                            SlovicekPocitadlo += 1
                        End If
                    Next
                Else
                    MssRows_Slovicko = lower.Select("Anglicky = '" & VetaZadaniPosledni.ToLower.Replace("'", "''") & "'")
                    If MssRows_Slovicko.Count > 0 Then
                        'Bez pomlček a otazníků
                        Dim RozpisVeta(MssRows_Slovicko.Count - 1) As String
                        For RozpisVety As Integer = 0 To RozpisVeta.Count - 1
                            RozpisVeta(RozpisVety) = MssRows_Slovicko(RozpisVety).Item("Cesky").ToString.Trim.Replace("?", "").Replace("!", "").Replace(".", "").Replace(",", "")
                        Next
                        'Procházím slova, každé se, počínaje posledním, porovnává se svými předchůdci, dokud se nenajde shoda - duplicity vymaže (nastaví na prázdné).
                        For rs As Integer = RozpisVeta.Count - 1 To 1 Step -1
                            For rsd As Integer = rs - 1 To 0 Step -1
                                If RozpisVeta(rs) = RozpisVeta(rsd) Then
                                    If RozpisVeta(rs).Length <= RozpisVeta(rsd).Length Then
                                        RozpisVeta(rs) = ""
                                        Exit For
                                    Else
                                        RozpisVeta(rsd) = ""
                                    End If
                                End If
                            Next
                        Next
                        For lw As Integer = 0 To RozpisVeta.Count - 1
                            If RozpisVeta(lw) <> "" Then
                                SlovicekPocitadlo += 1
                            End If
                        Next
                    End If
                End If
                ' Cas gets the timestamp as text with milliseconds and an AM/PM designator, so rows
                ' logged within the same second still get distinct values.
                ' The new row reuses the table's columns: Dovednost holds the sentence, Anglicky
                ' holds the user and Cesky holds the count as text.
                row = table.NewRow
                row("Cas") = String.Format("{0:dd.MM.yyyy HH:mm:ss.fff tt}", Now)
                row("Overeno") = 0
                row("Kurz") = "Komplet"
                row("Dovednost") = VetaZadaniPosledni
                row("Typ") = "Message"
                row("Anglicky") = uzivatel
                row("Cesky") = SlovicekPocitadlo.ToString
                table.Rows.Add(row)

                RichTextBox1.AppendText(" " & VetaZadaniPosledni & "   ##### Věta byla označena jako kompletní. #####" & vbCrLf & vbCrLf)
                RichTextBox1.ScrollToCaret()
            End If
            ' Any exception before this line ends the handler silently, and then focus is not
            ' returned to the browser.
            AppActivate(BrowserProcID)
        Catch ex As Exception
        End Try
        Exit Sub
    End Sub

    ''' <summary>
    ''' Clicks through one task in up to three stages. With zkontroluj it clicks the green check
    ''' button, otherwise the skip button. Next comes the matching green or yellow continue button,
    ''' and last the red continue button, which is always looked for.
    ''' </summary>
    Public Sub ZkontrolujAPokracuj(zkontroluj As Boolean)
        Dim Akce As ReadOnlyCollection(Of OpenQA.Selenium.IWebElement)
        If zkontroluj Then
            ' Akce is queried again on each pass of the loop below, up to 10000 passes, so a
            ' button that is not rendered yet is still found once it shows.
            Akce = driver.FindElements(OpenQA.Selenium.By.CssSelector(TlacitkoZkontrolujZelene))
        Else
            Akce = driver.FindElements(OpenQA.Selenium.By.CssSelector(TlacitkoPreskocit))
        End If
        For CtiMss As Integer = 1 To 10000
            Application.DoEvents()
            If Akce.Count > 0 Then
                Exit For
            End If
            Akce = driver.FindElements(OpenQA.Selenium.By.CssSelector(If(zkontroluj, TlacitkoZkontrolujZelene, TlacitkoPreskocit)))
        Next
        If Akce.Count > 0 Then
            For i As Integer = 1 To 1000
                Application.DoEvents()
            Next
            ' Holds the click while speech is pending. Nothing in this loop changes Mluvi, so
            ' DoEvents must let other handlers clear it.
            Do Until Mluvi = False
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
            Loop
            Try
                ' A script click does not need the element to be visible or free of overlays,
                ' unlike a native WebDriver click.
                driver.ExecuteJavaScript("arguments[0].click();", Akce.Item(0))
                ' Only a successful first click clears prvni and the two answer-click flags; the
                ' retry path below leaves them as they are.
                prvni = ""
                OklikejBankuHlas = False
                OklikejOdpovediHlas = False
            Catch ex As Exception
                'Zmáčknutí tlačítka pro pokračování selhalo - čeká se, až bude stránka připravena - zkouší se to znovu.
                For i As Integer = 1 To 10000
                    Application.DoEvents()
                Next
                ' The retry has no handler of its own, so a second failure propagates to the
                ' caller and skips the later stages.
                driver.ExecuteJavaScript("arguments[0].click();", Akce.Item(0))
            End Try
        End If
        If zkontroluj Then
            ' The continue button depends on the first choice: green after checking, yellow after
            ' skipping.
            Akce = driver.FindElements(OpenQA.Selenium.By.CssSelector(TlacitkoPokracovatZelene))
        Else
            Akce = driver.FindElements(OpenQA.Selenium.By.CssSelector(TlacitkoPokracovatZlute))
        End If
        For CtiMss As Integer = 1 To 10000
            Application.DoEvents()
            If Akce.Count > 0 Then
                Exit For
            End If
        Next
        If Akce.Count > 0 Then
            For i As Integer = 1 To 1000
                Application.DoEvents()
            Next
            Do Until Mluvi = False
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
            Loop
            Try
                driver.ExecuteJavaScript("arguments[0].click();", Akce.Item(0))
            Catch ex As Exception
                'Zmáčknutí tlačítka pro pokračování selhalo - čeká se, až bude stránka připravena - zkouší se to znovu.
                For i As Integer = 1 To 10000
                    Application.DoEvents()
                Next
                driver.ExecuteJavaScript("arguments[0].click();", Akce.Item(0))
            End Try
        End If
        ' The red continue button is searched for whatever the first choice was.
        Akce = driver.FindElements(OpenQA.Selenium.By.CssSelector(TlacitkoPokracovatCervene))
        For CtiMss As Integer = 1 To 10000
            Application.DoEvents()
            If Akce.Count > 0 Then
                Exit For
            End If
        Next
        If Akce.Count > 0 Then
            For i As Integer = 1 To 1000
                Application.DoEvents()
            Next
            Do Until Mluvi = False
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
            Loop
            Try
                driver.ExecuteJavaScript("arguments[0].click();", Akce.Item(0))
            Catch ex As Exception
                'Zmáčknutí tlačítka pro pokračování selhalo - čeká se, až bude stránka připravena - zkouší se to znovu.
                For i As Integer = 1 To 10000
                    Application.DoEvents()
                Next
                driver.ExecuteJavaScript("arguments[0].click();", Akce.Item(0))
            End Try
        End If
    End Sub

    'Časovač na zakoupení / ověření zmrazení 1 * denně ve 4 ráno.
    Private Sub Timer14_Tick(sender As Object, e As EventArgs) Handles Timer14.Tick
        Try
            ' Runs the shop step only during hour 4 and only if Zakoupeno is not from today.
            ' Zakoupeno changes only on a purchase or a confirmed ownership, so a failed attempt
            ' is tried again on later ticks within the same hour.
            If (Now.Hour = 4) And (Now.Date <> Zakoupeno.Date) Then
                driver.Navigate().GoToUrl("https://www.duolingo.com/shop")
                Dim KliklNaZiskat As Boolean = False '(Získat)
                Dim KliklNaZakoupeno As Boolean = False '(Zakoupeno)
                Dim Akce As ReadOnlyCollection(Of OpenQA.Selenium.IWebElement)
                ' Pumps messages for a long, fixed stretch so the shop page can load before its
                ' buttons are queried.
                For i As Integer = 1 To 100000
                    Application.DoEvents()
                    Application.DoEvents()
                    Application.DoEvents()
                    Application.DoEvents()
                    Application.DoEvents()
                Next
                ' The buttons are queried again every 100000 passes, so a page that renders them
                ' late is still read.
                Akce = driver.FindElements(OpenQA.Selenium.By.CssSelector(TlacitkoZiskat))
                For CtiMss As Integer = 1 To 1000000
                    Application.DoEvents()
                    Application.DoEvents()
                    Application.DoEvents()
                    Application.DoEvents()
                    Application.DoEvents()
                    Application.DoEvents()
                    If Akce.Count > 0 Then Exit For
                    If CtiMss Mod 100000 = 0 Then Akce = driver.FindElements(OpenQA.Selenium.By.CssSelector(TlacitkoZiskat))
                Next
                ' Clicks every button whose text contains "200", with a pause before each one.
                ' Several matches mean several clicks.
                For i As Integer = 0 To Akce.Count - 1
                    For d As Integer = 1 To 100000
                        Application.DoEvents()
                    Next
                    If Akce.Item(i).Text.Contains("200") Then
                        driver.ExecuteJavaScript("arguments[0].click();", Akce.Item(i))
                        KliklNaZiskat = True
                    End If
                Next i
                ' If nothing was bought, looks for a button whose lowercased text says zakoupeno
                ' or equipped, which is taken to mean the item is already owned.
                If KliklNaZiskat = False Then 'Zkouší, jestli je již zakoupeno či equipped
                    Akce = driver.FindElements(OpenQA.Selenium.By.CssSelector(TlacitkoStartSMerenim))
                    For CtiMss As Integer = 1 To 1000000
                        Application.DoEvents()
                        If Akce.Count > 0 Then Exit For
                        If CtiMss Mod 100000 = 0 Then Akce = driver.FindElements(OpenQA.Selenium.By.CssSelector(TlacitkoStartSMerenim))
                    Next
                    For i As Integer = 0 To Akce.Count - 1
                        For d As Integer = 1 To 100000
                            Application.DoEvents()
                        Next
                        If Akce.Item(i).Text.ToLower.Contains("zakoupeno") Or Akce.Item(i).Text.ToLower.Contains("equipped") Then
                            KliklNaZakoupeno = True
                        End If
                    Next i
                End If
                ' Buying takes precedence over confirmed ownership in the log; if neither
                ' happened, Zakoupeno stays unchanged.
                If KliklNaZiskat = True Then
                    RichTextBox1.AppendText(String.Format("{0:dd.MM.yyyy} * {1:HH:mm}", Now, Now) & "   Zakoupeno zmrazení. " & vbCrLf & vbCrLf)
                    Zakoupeno = Now
                ElseIf KliklNaZakoupeno = True Then
                    RichTextBox1.AppendText(String.Format("{0:dd.MM.yyyy} * {1:HH:mm}", Now, Now) & "   Ověřeno zmrazení. " & vbCrLf & vbCrLf)
                    Zakoupeno = Now
                Else
                    RichTextBox1.AppendText(String.Format("{0:dd.MM.yyyy} * {1:HH:mm}", Now, Now) & "   Nebylo nalezeno tlačítko pro ověření / zakoupení zmrazení. " & vbCrLf & vbCrLf)
                End If
                RichTextBox1.ScrollToCaret()
            End If
        Catch ex As Exception
            ' Failures are logged with the exception message, and Zakoupeno is not updated, so the
            ' attempt is repeated on a later tick.
            RichTextBox1.AppendText(String.Format("{0:dd.MM.yyyy} * {1:HH:mm}", Now, Now) & "   Selhalo ověření / zakoupení zmrazení. " & ex.Message & vbCrLf)
            RichTextBox1.ScrollToCaret()
        End Try


    End Sub

    Private Sub Timer11_Tick(sender As Object, e As EventArgs) Handles Timer11.Tick
        ' Stopping first makes each start of Timer11 produce at most one click attempt. Neither
        ' the early exit nor an exception restarts it.
        Timer11.Stop()
        Try
            'Zjištění posledního kliknutí uživatele
            lastInputInf.cbSize = Marshal.SizeOf(lastInputInf)
            If GetLastInputInfo(lastInputInf) = True Then
                ' Any keyboard or mouse input since PosledniAkce was recorded changes dwTime, and
                ' then no click is made. If the API call fails, the check is skipped and the click
                ' goes ahead.
                If PosledniAkce <> lastInputInf.dwTime Then
                    Exit Sub 'Jestli se změnilo dwTime (čas posledního vstupu) tak nic neměnit
                End If
            End If
            'Kliknutí na tlačítko mikrofonu
            Dim Akce As ReadOnlyCollection(Of OpenQA.Selenium.IWebElement)
            ' Both the older and the newer microphone selectors are tried, and each matching first
            ' element is clicked.
            Akce = driver.FindElements(OpenQA.Selenium.By.CssSelector(TlacitkoMikrofon))
            If Akce.Count > 0 Then
                driver.ExecuteJavaScript("arguments[0].click();", Akce.Item(0))
            End If
            Akce = driver.FindElements(OpenQA.Selenium.By.CssSelector(TlacitkoMikrofonNew))
            If Akce.Count > 0 Then
                driver.ExecuteJavaScript("arguments[0].click();", Akce.Item(0))
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        'Výběr hlasu
        Try
            ' Choosing the no-voice entry changes nothing about the speaker; it only returns
            ' focus.
            If ComboBox1.SelectedItem.ToString <> "Bez hlasu" Then
                ' DoEvents below can re-enter this handler. VyberBezi blocks nested selections
                ' until this one finishes.
                If VyberBezi = True Then Exit Sub
                VyberBezi = True
                Try
                    ' If SelectVoice throws, the previous voice stays selected and the rest of the
                    ' handler still runs.
                    speaker.SelectVoice(ComboBox1.SelectedItem.ToString)
                    For i = 1 To 500
                        Application.DoEvents()
                        Application.DoEvents()
                        Application.DoEvents()
                    Next
                Catch ex As Exception
                End Try
                ' The greeting is rewritten only while precti still contains "Hello ", so a
                ' sentence the user is practising is never replaced.
                If precti.Contains("Hello ") Then 'Aby se změnila pouze úvodní věta (úvodní větu uživatel nenastavuje).
                    If speaker.Volume <> 99 Then
                        ' Takes the second word of the voice name after removing "2" and
                        ' "Expressive" and collapsing double spaces. For example, "A B Expressive"
                        ' becomes "A B " and the result is "B".
                        Dim Zjisteni() As String = speaker.Voice.Name.ToString.Replace("2", "").Replace("Expressive", "").Replace("  ", " ").Split 'Mike Expressive
                        precti = "Hello" & osloveni & ", my name is " & Zjisteni(1) & ". How do you do?"
                    End If
                    ' Voices whose names contain one of these names get fixed greetings. The
                    ' checks run in order, so a later match overrides an earlier one.
                    If speaker.Voice.Name.ToString.Contains("David") Then precti = "Hello" & osloveni & ", I am David. How are you?"
                    If speaker.Voice.Name.ToString.Contains("Brian") Then precti = "Hello" & osloveni & ", my name is Brian. How do you do?"
                    If speaker.Voice.Name.ToString.Contains("Justin") Then precti = "Hello" & osloveni & ", my name is Justin. How are you? Come on, let's learn something together!"
                    If speaker.Voice.Name.ToString.Contains("Tom") Then precti = "Hello" & osloveni & ", my name is Tom. Nice to meet you."
                End If
                ' Volume is 70 for the two listed voices and 100 for all others. This also decides
                ' the Volume <> 99 check above on the next selection.
                If speaker.Voice.Name.ToString.Contains("Tom") Or speaker.Voice.Name.ToString.Contains("Daniel") Then speaker.Volume = 70 Else speaker.Volume = 100
                ' Rate follows the track bar, with one voice set a step slower than its value.
                If speaker.Voice.Name.ToString.Contains("Justin") Then speaker.Rate = TrackBar1.Value - 1 Else speaker.Rate = TrackBar1.Value
                ' Setting Mluvi before starting Timer3 makes ZkontrolujAPokracuj hold its clicks
                ' until Mluvi is cleared again.
                Mluvi = True
                Timer3.Start()
            End If
            AppActivate(BrowserProcID)
        Catch ex As Exception
        End Try
        VyberBezi = False
    End Sub

    Private Sub TrackBar1_Scroll(sender As Object, e As EventArgs) Handles TrackBar1.Scroll
        Try
            ' Applies the same rate rule as voice selection. An out-of-range rate or a missing
            ' voice is ignored by the Catch.
            If speaker.Voice.Name.ToString.Contains("Justin") Then speaker.Rate = TrackBar1.Value - 1 Else speaker.Rate = TrackBar1.Value
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TrackBar1_Click(sender As Object, e As EventArgs) Handles TrackBar1.Click
        Try
            ' Moves to the next alternative only when docestiny and altgr are both False and
            ' alternatives exist. The counter wraps around: with 3 alternatives, index 2 becomes
            ' 3, which exceeds 2, so it goes back to 0.
            If (docestiny = False) And Alternativy.Count > 0 And altgr = False Then 'Manuální přeskočení alternativ.
                CitacAlternativ += 1
                If CitacAlternativ > Alternativy.Count - 1 Then CitacAlternativ = 0
                precti = Alternativy.Item(CitacAlternativ)
            End If
            ' Whether or not an alternative was chosen, precti is spoken again and focus returns
            ' to the browser.
            Mluvi = True
            Timer3.Start()
            AppActivate(BrowserProcID)
        Catch ex As Exception
        End Try
    End Sub

End Class
