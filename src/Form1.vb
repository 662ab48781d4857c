Imports System.Speech, System.Speech.Synthesis
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports OpenQA.Selenium
Imports OpenQA.Selenium.Chrome
Imports OpenQA.Selenium.Support.UI
Imports OpenQA.Selenium.Support.Extensions


Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' Polls the browser and the form on every tick to keep the helper in step with the lesson site
    ''' and to act on dictated text. It syncs option flags from keywords in the log box, adopts new
    ''' browser windows, and logs the skill whose address was opened. It also detects the active
    ''' course, follows the page's colour theme, and carries out spoken navigation commands. Finally
    ''' it clicks the answer option or word-bank tile that best matches the dictation. Shared fields
    ''' such as PosledniDovednost, AdresaMinule, MaxPocetSlovShoda and PouzitoBankaHlas carry state
    ''' between ticks, and the timer is restarted only at the end.
    ''' </summary>
    Private Sub Timer12_Tick(sender As Object, e As EventArgs) Handles Timer12.Tick
        ' Stopping the timer first means the many DoEvents calls below cannot start another tick
        ' of this handler before the current one has finished.
        Timer12.Stop()
        Try
            ' Recomputed every tick, so sirka follows resizing, zoom and font changes. It is
            ' skipped when the box has no width, which would otherwise yield zero.
            If RichTextBox1.Width > 0 Then sirka = RichTextBox1.Width / RichTextBox1.ZoomFactor / (RichTextBox1.Font.Size / 1.297)
            Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()
            ' Options are switched by typing keywords into the log box. They are read again on
            ' every tick, so deleting a keyword turns its option off on the next pass.
            If RichTextBox1.Text.ToLower.Contains("superlovec") Then
                SuperLovec = True
            Else
                SuperLovec = False
            End If
            Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()
            If RichTextBox1.Text.ToLower.Contains("ladění") Then
                Ladeni = True
            Else
                Ladeni = False
            End If
            Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()
            If RichTextBox1.Text.ToLower.Contains("brutus") Then
                Brutus = True
            Else
                Brutus = False
            End If
            Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()
            If RichTextBox1.Text.ToLower.Contains("autocontinue") Then
                Autocontinue = True
            Else
                Autocontinue = False
            End If
            Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()
            ' Any text containing "autocontinuefull" also contains "autocontinue", so this option
            ' always comes with Autocontinue set as well.
            If RichTextBox1.Text.ToLower.Contains("autocontinuefull") Then
                AutocontinueFull = True
            Else
                AutocontinueFull = False
            End If
            Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()
            If RichTextBox1.Text.ToLower.Contains("hledejnonstop") Then
                HledejNonstop = True
            Else
                ' Turning the non-stop search off also forgets the sentence it was looking for.
                HledejNonstop = False
                HledejVetu = ""
            End If
            Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()
            ' The dictation box can be typed into by hand only while the "ladění" keyword is
            ' present.
            If Ladeni Then
                TextBox3.ReadOnly = False
            Else
                TextBox3.ReadOnly = True
            End If
            ' The current window and URL are saved first so the code can return to this window,
            ' and can tell whether it was on the lesson site, after inspecting new windows.
            Dim PrvniOkno As String = driver.CurrentWindowHandle
            Dim puvodniAdresa As String = driver.Url
            Dim puvodniOknoZmeneno As Boolean = False
            Dim wait As New WebDriverWait(driver, TimeSpan.FromSeconds(20))
            For Each window As String In driver.WindowHandles
                ' OknaProhlizece holds the handles already seen, so only windows opened since the
                ' previous tick are processed here.
                If Not OknaProhlizece.Contains(window) And window <> PrvniOkno Then
                    puvodniOknoZmeneno = True
                    DuomePrepnuto = False
                    driver.SwitchTo().Window(window)
                    ' A freshly opened window reports about:blank until it starts loading. This
                    ' loop keeps pumping UI messages until the real address appears, for up to
                    ' 1000 rounds, so a tab that stays blank is passed over.
                    Dim kolo As Integer = 0
                    While driver.Url = "about:blank" And kolo < 1000
                        kolo += 1
                        For i = 1 To 50
                            Application.DoEvents()
                            Application.DoEvents()
                            Application.DoEvents()
                            Application.DoEvents()
                            Application.DoEvents()
                        Next
                    End While
                    ' A new window showing the skill-tree site is remembered as DuomeOkno.
                    If driver.Url.Contains("https://duome.eu/") Then
                        DuomeOkno = window
                    End If
                    ' A new lesson window replaces the old one. It is recorded as known, and the
                    ' tick ends at once so the next tick starts from the new window.
                    If driver.Url.Contains("https://www.duolingo.com/lesson") Then
                        OknaProhlizece = driver.WindowHandles.ToList
                        ' The old window is closed only if it was on the lesson site, and only
                        ' after the new page reports readyState complete; the driver is then
                        ' pointed back at the new window.
                        If puvodniAdresa.Contains("https://www.duolingo.com/") Then
                            wait.Until(Function(d) CType(d, IJavaScriptExecutor).ExecuteScript("return document.readyState").ToString = "complete")
                            driver.SwitchTo().Window(PrvniOkno)
                            driver.Close()
                            driver.SwitchTo().Window(window)
                        End If
                        Timer12.Start()
                        Exit Sub
                    End If
                End If
            Next
            ' Refreshing the known-handle list here stops the same windows from being treated as
            ' new on the next tick.
            OknaProhlizece = driver.WindowHandles.ToList
            If puvodniOknoZmeneno Then driver.SwitchTo().Window(PrvniOkno)
            ' Comparing with AdresaMinule makes the log line appear once per address change, not
            ' on every tick.
            If driver.Url <> AdresaMinule Then
                ' Each Dovednosti entry is read as number, name and URL. A page whose URL equals
                ' an entry's URL becomes PosledniDovednost, which the relative commands "next" and
                ' "again" build on.
                Dim hledana = Dovednosti.Find(Function(x) driver.Url = x(2))
                If Not IsNothing(hledana) Then
                    RichTextBox1.AppendText(vbCrLf & vbCrLf & "Dovednost " & hledana(0).ToString.PadLeft(2) & " - " & hledana(1).ToString.PadRight(33) & " " & hledana(2) & vbCrLf)
                    RichTextBox1.ScrollToCaret()
                    PosledniDovednost = CInt(hledana(0))
                End If
                AdresaMinule = driver.Url
            End If
            ' The course is taken from the menu text. "studium" means CJ->AJ and "learn" means
            ' AJ->CJ, and the skill list is reloaded only when this value changes.
            Dim prvky = driver.FindElements(By.CssSelector(MenuStudium))
            If prvky.Count > 0 Then
                Dim AktivniKurzMinule = AktivniKurz
                For Each objekt In prvky
                    If objekt.Text.Trim.ToLower = "studium" Then AktivniKurz = "CJ->AJ"
                    If objekt.Text.Trim.ToLower = "learn" Then AktivniKurz = "AJ->CJ"
                Next objekt
                If AktivniKurz <> AktivniKurzMinule Then NactiDovednosti()
            End If
            prvky = driver.FindElements(By.TagName("html"))
            If prvky.Count > 0 Then
                ' The page theme is copied to CheckBox6 only while the form is in its normal
                ' window state. TemaMinule is left unchanged otherwise, so a change made while
                ' minimised is still applied once the form is restored.
                Tema = prvky(0).GetAttribute("data-duo-theme")
                If Tema <> TemaMinule And WindowState = FormWindowState.Normal Then
                    If Tema = "dark" Then CheckBox6.Checked = True
                    If Tema = "light" Then CheckBox6.Checked = False
                    TemaMinule = Tema
                End If
            End If
            ' With dark system text (brightness below 0.5) the light Cornsilk background is used;
            ' with light text, SaddleBrown is used instead.
            If SystemColors.WindowText.GetBrightness < 0.5 Then
                CornSilk = Color.Cornsilk
            Else
                CornSilk = Color.SaddleBrown
            End If
            ' The text-box colours are rewritten only when the dark option is off and the colour
            ' actually differs, which avoids repainting on every tick.
            If Not CheckBox6.Checked And TextBox1.BackColor.Equals(CornSilk) = False Then
                TextBox1.BackColor = CornSilk
                TextBox2.BackColor = CornSilk
                TextBox3.BackColor = CornSilk
                TextBox4.BackColor = CornSilk
            End If
            Dim kontrolovanyText As String
            ' Only the last 100 characters of the dictation are examined. Older speech therefore
            ' cannot retrigger a command, and the text is lowercased and stripped of ?, !, . and ,
            ' before matching.
            If TextBox3.Text.Length > 100 Then
                kontrolovanyText = TextBox3.Text.Substring(TextBox3.Text.Length - 100).ToLower.Replace("?", "").Replace("!", "").Replace(".", "").Replace(",", "").Trim
            Else
                kontrolovanyText = TextBox3.Text.ToLower.Replace("?", "").Replace("!", "").Replace(".", "").Replace(",", "").Trim
            End If
            ' A command needs "navigate" plus one target keyword. "scale" and "school" are
            ' accepted alongside "skill".
            If kontrolovanyText.Contains("navigate") And (kontrolovanyText.Contains("skill") Or kontrolovanyText.Contains("scale") Or kontrolovanyText.Contains("school") Or kontrolovanyText.Contains("lesson") Or kontrolovanyText.Contains("practice") Or kontrolovanyText.Contains("tree")) Then
                Dim adresa As String = ""
                Dim odpoved As String = ""
                Dim navic As String = ""
                Dim slovoZPovelu As String
                ' Skill numbers are looked for only in the last 15 characters, so that the number
                ' closest to the end of the command is the one used.
                If kontrolovanyText.Length > 15 Then
                    slovoZPovelu = kontrolovanyText.Substring(kontrolovanyText.Length - 15)
                Else
                    slovoZPovelu = kontrolovanyText
                End If
                ' Branch order sets priority: practice, then lesson, then tree, then next, then
                ' last/again/same, then a number. "navigate practice" therefore wins over any
                ' number in the same text. Without a loaded skill list, only practice and lesson
                ' can proceed.
                If Dovednosti.Count = 0 AndAlso kontrolovanyText.Contains("practice") = False AndAlso kontrolovanyText.Contains("lesson") = False Then
                    odpoved = "I can't see which course you study. Please enlarge the browser window to see the text menu on the left."
                ElseIf kontrolovanyText.Contains("practice") Then
                    adresa = "https://www.duolingo.com/practice"
                    odpoved = "OK, navigating to a practice lesson."
                ElseIf kontrolovanyText.Contains("lesson") Then
                    adresa = "https://www.duolingo.com/lesson"
                    odpoved = "OK, navigating to the next lesson on the path."
                ElseIf kontrolovanyText.Contains("tree") Then
                    adresa = "https://duome.eu/exampleuser/tree"
                    odpoved = "OK, switching to the duo-me skill tree."
                    ' The current window is marked as the tree window, so the new-window scan
                    ' above will not adopt it as a new window.
                    DuomeOkno = driver.CurrentWindowHandle
                    DuomePrepnuto = True
                ElseIf kontrolovanyText.Contains("next") Then
                    ' For example, with PosledniDovednost 12 and MaxDovednost 40 this goes to
                    ' skill 13. At 40 it stays at 40 and announces that it is the last one.
                    PosledniDovednost += 1
                    adresa = "najdi"
                    If PosledniDovednost > MaxDovednost Then
                        PosledniDovednost = MaxDovednost
                        ' The skill name is spoken only in the AJ->CJ course or for skill numbers
                        ' of 85 and above; otherwise only the number is spoken.
                        If AktivniKurz = "AJ->CJ" Or PosledniDovednost >= 85 Then navic = ", " & Dovednosti.Find(Function(x) PosledniDovednost = x(0))(1).ToString
                        odpoved = "It is the last, navigating to skill " & PosledniDovednost.ToString & navic & "."
                    Else
                        If AktivniKurz = "AJ->CJ" Or PosledniDovednost >= 85 Then navic = ", " & Dovednosti.Find(Function(x) PosledniDovednost = x(0))(1).ToString
                        odpoved = "OK, the next skill is " & PosledniDovednost.ToString & navic & "."
                    End If
                ElseIf kontrolovanyText.Contains("last") Or kontrolovanyText.Contains("again") Or kontrolovanyText.Contains("same") Then
                    adresa = "najdi"
                    ' With no skill seen yet, "again" falls back to skill 1.
                    If PosledniDovednost = 0 Then PosledniDovednost = 1
                    If PosledniDovednost > MaxDovednost Then
                        PosledniDovednost = MaxDovednost
                        If AktivniKurz = "AJ->CJ" Or PosledniDovednost >= 85 Then navic = ", " & Dovednosti.Find(Function(x) PosledniDovednost = x(0))(1).ToString
                        odpoved = "This skill no longer exists, navigating to skill " & PosledniDovednost.ToString & navic & "."
                    Else
                        If AktivniKurz = "AJ->CJ" Or PosledniDovednost >= 85 Then navic = ", " & Dovednosti.Find(Function(x) PosledniDovednost = x(0))(1).ToString
                        odpoved = "OK, navigating to skill " & PosledniDovednost.ToString & navic & " again."
                    End If
                ElseIf Regex.IsMatch(slovoZPovelu, "[0-9]") Then
                    Dim matches As MatchCollection
                    Dim cisloDoDovednosti As String
                    Dim moznaChyba As Integer = 0
                    ' RightToLeft ordering makes matches.Item(0) the rightmost match. Each longer
                    ' digit pattern that is present replaces the shorter one. In "skill 7 and 42",
                    ' for example, "42" is used.
                    matches = Regex.Matches(slovoZPovelu, "[0-9]", RegexOptions.RightToLeft)
                    If Regex.IsMatch(slovoZPovelu, "[0-9][0-9]") Then matches = Regex.Matches(slovoZPovelu, "[0-9][0-9]", RegexOptions.RightToLeft)
                    If Regex.IsMatch(slovoZPovelu, "[0-9][0-9][0-9]") Then matches = Regex.Matches(slovoZPovelu, "[0-9][0-9][0-9]", RegexOptions.RightToLeft)
                    ' A run like digit-0-digit-digit has its second character dropped: "3012"
                    ' becomes "312". A run like digit-0-0-digit-digit has its second and third
                    ' dropped: "30012" also becomes "312".
                    If Regex.IsMatch(slovoZPovelu, "[0-9]0[0-9][0-9]") Then
                        matches = Regex.Matches(slovoZPovelu, "[0-9]0[0-9][0-9]", RegexOptions.RightToLeft)
                        moznaChyba = 1
                    End If
                    If Regex.IsMatch(slovoZPovelu, "[0-9]00[0-9][0-9]") Then
                        matches = Regex.Matches(slovoZPovelu, "[0-9]00[0-9][0-9]", RegexOptions.RightToLeft)
                        moznaChyba = 2
                    End If
                    If Ladeni Then
                        For i As Integer = 0 To matches.Count - 1
                            RichTextBox1.AppendText(matches.Item(i).Value.ToString & vbCrLf)
                        Next
                        RichTextBox1.AppendText(vbCrLf)
                        RichTextBox1.ScrollToCaret()
                    End If
                    cisloDoDovednosti = matches.Item(0).Value
                    If moznaChyba = 1 Then cisloDoDovednosti = cisloDoDovednosti(0) & cisloDoDovednosti(2) & cisloDoDovednosti(3)
                    If moznaChyba = 2 Then cisloDoDovednosti = cisloDoDovednosti(0) & cisloDoDovednosti(3) & cisloDoDovednosti(4)
                    ' Val turns the digits into a number. Zero is raised to 1, and values above
                    ' MaxDovednost are lowered to it with a spoken notice.
                    PosledniDovednost = Val(cisloDoDovednosti)
                    If PosledniDovednost <= 0 Then PosledniDovednost = 1
                    adresa = "najdi"
                    If PosledniDovednost > MaxDovednost Then
                        PosledniDovednost = MaxDovednost
                        If AktivniKurz = "AJ->CJ" Or PosledniDovednost >= 85 Then navic = ", " & Dovednosti.Find(Function(x) PosledniDovednost = x(0))(1).ToString
                        odpoved = "Such a skill doesn't exist, navigating to skill " & PosledniDovednost.ToString & navic & "."
                    Else
                        If AktivniKurz = "AJ->CJ" Or PosledniDovednost >= 85 Then navic = ", " & Dovednosti.Find(Function(x) PosledniDovednost = x(0))(1).ToString
                        odpoved = "OK, navigating to skill " & PosledniDovednost.ToString & navic & "."
                    End If
                End If
                ' The dictation is cleared only when a command was understood. An incomplete
                ' command such as "navigate skill" without a number stays in the box and can be
                ' completed on a later tick.
                If odpoved <> "" Or adresa <> "" Then
                    VymazDiktat()
                    TextBox3.Text = ""
                End If
                If odpoved <> "" Then
                    ' Mluvi stays True while the reply is queued and the navigation runs, and is
                    ' reset after the page has been opened.
                    Mluvi = True
                    If CheckBox4.Checked Then StartStop()
                    Try
                        ' If the voice list has no selection, ToString throws and the error is
                        ' swallowed, so navigation still goes ahead with no spoken reply.
                        If ComboBox1.SelectedItem.ToString <> "Bez hlasu" Then
                            speaker.SpeakAsync(odpoved)
                        End If
                    Catch ex As Exception
                    End Try
                End If
                If adresa <> "" Then
                    ' "najdi" is an internal marker meaning "open the URL of skill
                    ' PosledniDovednost". Setting AdresaMinule stops the URL check above from
                    ' logging the same skill a second time.
                    If adresa = "najdi" Then
                        Dim hledana = Dovednosti.Find(Function(x) PosledniDovednost = x(0))
                        driver.Navigate().GoToUrl(hledana(2).ToString)
                        AdresaMinule = hledana(2).ToString
                        RichTextBox1.AppendText(vbCrLf & vbCrLf & "Dovednost " & hledana(0).ToString.PadLeft(2) & " - " & hledana(1).ToString.PadRight(33) & " " & hledana(2) & vbCrLf)
                    Else
                        driver.Navigate().GoToUrl(adresa)
                        AdresaMinule = adresa
                        RichTextBox1.AppendText(vbCrLf & vbCrLf & adresa & vbCrLf)
                    End If
                    RichTextBox1.ScrollToCaret()
                End If
                If odpoved <> "" Then
                    Mluvi = False
                    If CheckBox4.Checked Then Timer7.Start()
                End If
            End If
            ' Once the dictation is nearly empty, the answer scores and the list of used bank
            ' tiles are reset, so the next answer starts fresh. MaxPocetSlovShoda is otherwise
            ' kept across ticks.
            If kontrolovanyText.Length < 2 Then
                MaxPomerSlovShoda = 0
                MaxPocetSlovShoda = 0
                PouzitoBankaHlas.Clear()
            Else

                ' OklikejOdpovediHlas arms one answer click. It is cleared after a click, so each
                ' arming selects at most one option.
                If OklikejOdpovediHlas Then
                    Dim normoval As String = ZkratDopln(kontrolovanyText, True)

                    ' For this one task sentence the word "church" is blanked out of the spoken
                    ' text so that it does not count toward any option.
                    If VetaZadaniPosledni.Contains("This building was formerly a church, but now") Then normoval = normoval.Replace("church", " ")


                    prvky = driver.FindElements(By.CssSelector(TlacitkaOdpovedi))
                    If prvky.Count > 0 Then
                        ' Slot 1 holds the best option by count of shared words, slot 2 the best
                        ' by ratio score, and slot 0 the final choice; -1 means none. The matching
                        ' flags mark a tie for that slot.
                        Dim kandidati As Integer() = {-1, -1, -1}
                        Dim kandidatJeSsousednim(2) As Boolean
                        kandidatJeSsousednim(1) = False
                        kandidatJeSsousednim(2) = False
                        Dim seznamNormovanych As New List(Of String)
                        Dim nejvetsiPocetSlovPremety = 0
                        MaxPomerSlovShoda = 0
                        For i = 0 To prvky.Count - 1
                            ' The option text is read from the second span inside the button and
                            ' normalised the same way as the dictation, with dashes turned into
                            ' spaces.
                            Dim candidate As String = prvky.Item(i).FindElements(By.TagName("span"))(1).GetAttribute("innerText").ToLower.Replace("?", "").Replace("!", "").Replace(".", "").Replace("…", "").Replace(",", "").Replace("""", "").Replace("-", " ").Replace("  ", " ").Trim
                            'In candidate, separate each letter-digit pair with a space.
                            Dim vyjimky = Regex.Matches(candidate, "[a-zA-Z]\d")
                            ' For example, "b2" becomes "b 2", so a letter and a digit count as
                            ' separate words.
                            For Each vyjimka In vyjimky
                                candidate = candidate.Replace(vyjimka.value, vyjimka.value(0) & " " & vyjimka.value(1))
                            Next
                            ' When the option is "aren't" and the dictation already contains
                            ' "aren't", the expanded "are not" is removed so that the same words
                            ' are not counted twice.
                            If candidate = "aren't" And normoval.Contains("aren't") Then normoval = normoval.Replace("are not", "").Trim
                            seznamNormovanych.Add(candidate)

                            Dim candidateWords As String() = candidate.Split(" ")
                            ' Intersecting the array with itself gives its distinct words.
                            ' nejvetsiPocetSlovPremety ends up as the largest distinct-word count
                            ' among all options.
                            Dim pocetPremetuBezDuplicit As Integer = candidateWords.Intersect(candidateWords).Count
                            If pocetPremetuBezDuplicit > nejvetsiPocetSlovPremety Then nejvetsiPocetSlovPremety = pocetPremetuBezDuplicit
                        Next
                        Dim normovalWords As String() = normoval.Split(" ")
                        For i = 0 To seznamNormovanych.Count - 1
                            ' "to be able" is skipped when "be able" is also offered and the
                            ' dictation lacks the full phrase, which lets the shorter option win.
                            If Not (seznamNormovanych(i) = "to be able" And Not normoval.Contains("to be able") And seznamNormovanych.Contains("to be able") And seznamNormovanych.Contains("be able")) Then
                                Dim candidateWords As String() = seznamNormovanych(i).Split(" ")
                                Dim pocetPremety As Integer = candidateWords.Intersect(normovalWords).Count
                                ' The ratio is shared words divided by option words, plus 0.01 per
                                ' word so that longer full matches rank higher. "i am" against "i
                                ' am here" scores 2/2 + 0.02 = 1.02. "i am a boy" scores 2/4 +
                                ' 0.04 = 0.54.
                                Dim pomerStejnychSlov As Single = pocetPremety / candidateWords.Count + 0.01 * candidateWords.Count
                                ' An option that equals the current best count flags a tie. A
                                ' strictly higher count takes the slot and clears the tie flag.
                                If pocetPremety > 0 And pocetPremety = MaxPocetSlovShoda Then kandidatJeSsousednim(1) = True
                                If pocetPremety > MaxPocetSlovShoda Then
                                    MaxPocetSlovShoda = pocetPremety
                                    kandidati(1) = i
                                    kandidatJeSsousednim(1) = False
                                End If
                                ' Matching as many words as the largest option has locks the count
                                ' score at 100, and later options can only take slot 1 through
                                ' this same rule.
                                If pocetPremety = nejvetsiPocetSlovPremety Then
                                    MaxPocetSlovShoda = 100
                                    kandidati(1) = i
                                    kandidatJeSsousednim(1) = False
                                End If
                                ' Ratios below 0.5 never compete for slot 2.
                                If pomerStejnychSlov >= 0.5 And pomerStejnychSlov = MaxPomerSlovShoda Then kandidatJeSsousednim(2) = True
                                If pomerStejnychSlov >= 0.5 And pomerStejnychSlov > MaxPomerSlovShoda Then
                                    MaxPomerSlovShoda = pomerStejnychSlov
                                    kandidati(2) = i
                                    kandidatJeSsousednim(2) = False
                                End If
                                ' A full match is recorded by setting MaxPomerSlovShoda to 2. A
                                ' second full match with the maximum word count flags both slots
                                ' as tied and stops the loop, which sends the choice to the phrase
                                ' tie-break below.
                                If pomerStejnychSlov >= 1 And pocetPremety = nejvetsiPocetSlovPremety And MaxPomerSlovShoda = 2 Then
                                    kandidati(1) = i
                                    kandidatJeSsousednim(1) = True
                                    kandidatJeSsousednim(2) = True
                                    Exit For
                                End If
                                If pomerStejnychSlov >= 1 And pocetPremety = nejvetsiPocetSlovPremety Then
                                    MaxPomerSlovShoda = 2
                                    kandidati(2) = i
                                    kandidatJeSsousednim(2) = False
                                End If
                            End If
                        Next
                        ' When both scores name the same option and the slots are not both tied,
                        ' that option is taken.
                        If (kandidati(1) = kandidati(2) AndAlso kandidati(1) > -1) And Not (kandidatJeSsousednim(1) And kandidatJeSsousednim(2)) Then
                            kandidati(0) = kandidati(1)
                        ElseIf Not (kandidati(1) = kandidati(2)) And kandidati(1) > -1 And kandidati(2) > -1 Then
                            Dim skorePocetZnaku As Integer() = {0, 0, 0}
                            If Ladeni Then
                                RichTextBox1.AppendText("Rozhoduji: " & seznamNormovanych(kandidati(1)) & " / " & seznamNormovanych(kandidati(2)) & vbCrLf)
                                RichTextBox1.ScrollToCaret()
                            End If
                            normoval = " " & normoval & " "
                            Dim candidate As String
                            For j = 1 To 2
                                candidate = " " & seznamNormovanych(kandidati(j)) & " "
                                If normoval.Contains(candidate) Then skorePocetZnaku(j) = candidate.Length
                            Next
                            If skorePocetZnaku(1) > skorePocetZnaku(2) Then kandidati(0) = kandidati(1)
                            If skorePocetZnaku(1) < skorePocetZnaku(2) Then kandidati(0) = kandidati(2)
                            If skorePocetZnaku(1) = skorePocetZnaku(2) Then
                                RichTextBox1.AppendText("Nemohu rozhodnout" & vbCrLf)
                                RichTextBox1.ScrollToCaret()
                            End If
                        End If
                        If kandidati(0) > -1 Then
                            ' The click is done through JavaScript on the text span rather than
                            ' through a native WebDriver click.
                            driver.ExecuteJavaScript("arguments[0].click();", prvky.Item(kandidati(0)).FindElements(By.TagName("span"))(1))
                            OklikejOdpovediHlas = False
                            ' precti keeps the chosen option's text for later use, and Mluvi is
                            ' set before Timer3 starts.
                            precti = prvky.Item(kandidati(0)).FindElements(By.TagName("span"))(1).GetAttribute("innerText")
                            Mluvi = True
                            Timer3.Start()
                            If CheckBox2.Checked Then Timer15.Start()
                        End If
                    End If
                End If
                ' Tiles are looked for inside the first word-bank area. Three selector variants
                ' are tried in turn, each with its last nine characters cut off and closed with
                ' "']".
                If OklikejBankuHlas Then
                    Try
                        Dim prvkyOblasti = driver.FindElements(By.CssSelector(BankaSlovOblast))
                        If prvkyOblasti.Count > 0 Then
                            With prvkyOblasti.Item(0)
                                prvky = .FindElements(By.CssSelector(TlacitkoBankaTyp1.Substring(0, TlacitkoBankaTyp1.Length - 9) & "']"))
                            End With
                            If prvky.Count = 0 Then
                                With prvkyOblasti.Item(0)
                                    prvky = .FindElements(By.CssSelector(TlacitkoBankaTyp2.Substring(0, TlacitkoBankaTyp2.Length - 9) & "']"))
                                End With
                            End If
                            If prvky.Count = 0 Then
                                With prvkyOblasti.Item(0)
                                    prvky = .FindElements(By.CssSelector(TlacitkoBankaTyp3.Substring(0, TlacitkoBankaTyp3.Length - 9) & "']"))
                                End With
                            End If
                            If prvky.Count > 0 Then
                                Dim dlzkaKandidata = 0
                                Dim startKandidata = 2000
                                Dim kandidat = -1
                                Dim prekryvajiciKandidat = -1
                                Dim prekryvajici As New List(Of Integer())
                                Dim sePrekryvaji = False
                                Dim kandidat2 As String
                                ' On the first tile click only the last 100 characters are used.
                                ' After that the full dictation is used, so phrases already spoken
                                ' earlier are still present.
                                If PouzitoBankaHlas.Count = 0 Then
                                    kandidat2 = ZkratDopln(kontrolovanyText, False)
                                Else
                                    kandidat2 = ZkratDopln(TextBox3.Text.ToLower.Replace("?", "").Replace("!", "").Replace(".", "").Replace(",", "").Trim, False)
                                End If

                                ' Each earlier-clicked tile text is replaced as a whole word, and
                                ' only once, with "***". This stops that spoken word from matching
                                ' the same tile again, while a word spoken twice keeps its second
                                ' occurrence for a second tile.
                                For Each result In PouzitoBankaHlas
                                    Dim r As New Regex("(?<!\S)" & Regex.Escape(result) & "(?!\S)")
                                    If r.IsMatch(kandidat2) Then
                                        kandidat2 = r.Replace(kandidat2, "***", 1)
                                    End If
                                Next
                                ' Padding with spaces on both sides lets whole-word matches be
                                ' found at the start and end of the text.
                                kandidat2 = " " & kandidat2 & " "
                                If Ladeni Then
                                    RichTextBox1.AppendText(kandidat2 & vbCrLf)
                                    RichTextBox1.ScrollToCaret()
                                End If
                                For i = 0 To prvky.Count - 1
                                    ' Tile text gets the same padding, so " is " cannot match
                                    ' inside " this ".
                                    Dim kandidat1 As String = " " & prvky.Item(i).Text.ToLower.Replace(".", "").Replace("""", "").Replace("-", " ") & " "
                                    If kandidat2.Contains(kandidat1) And PouzitoBankaHlas.Contains(kandidat1) = False Then
                                        ' kandidat ends up as the longest tile found in the
                                        ' speech, keeping the first of equal length, and each new
                                        ' longest match records its start and length in
                                        ' prekryvajici. prekryvajiciKandidat tracks the tile that
                                        ' appears earliest in the speech.
                                        If kandidat1.Length > dlzkaKandidata Then
                                            dlzkaKandidata = kandidat1.Length
                                            prekryvajici.Add({kandidat2.IndexOf(kandidat1), kandidat1.Length - 1})
                                            kandidat = i
                                        End If
                                        If kandidat2.IndexOf(kandidat1) < startKandidata Then
                                            startKandidata = kandidat2.IndexOf(kandidat1)
                                            prekryvajiciKandidat = i
                                        End If
                                    End If
                                Next
                                If prekryvajici.Count > 1 Then
                                    For i = 0 To prekryvajici.Count - 1
                                        For j = 0 To prekryvajici.Count - 1
                                            ' Two recorded spans overlap when one starts inside
                                            ' the other. Take " i like green tea " with tiles
                                            ' "green", "green tea", "i". This records {7,6} and
                                            ' {7,10}, which overlap, so "green tea" is clicked
                                            ' instead of the earlier "i".
                                            If i <> j And prekryvajici(i)(0) <= prekryvajici(j)(0) And prekryvajici(i)(0) + prekryvajici(i)(1) > prekryvajici(j)(0) Then
                                                sePrekryvaji = True
                                                If Ladeni Then
                                                    RichTextBox1.AppendText(prekryvajici(i)(0) & " + " & prekryvajici(i)(1) & " : " & prekryvajici(j)(0) & " + " & prekryvajici(j)(1) & "   |" & kontrolovanyText & vbCrLf)
                                                    RichTextBox1.ScrollToCaret()
                                                End If
                                            End If
                                        Next
                                    Next
                                End If
                                ' With overlapping matches the longest tile is preferred;
                                ' otherwise the tile spoken first is clicked.
                                If sePrekryvaji Then
                                    prekryvajiciKandidat = kandidat
                                End If
                                If prekryvajiciKandidat > -1 Then
                                    driver.ExecuteJavaScript("arguments[0].click();", prvky.Item(prekryvajiciKandidat))
                                    ' The clicked tile's text is stored so the next tick masks it
                                    ' in the dictation. A single tile is clicked per tick, and the
                                    ' rest follow on later ticks.
                                    PouzitoBankaHlas.Add(prvky.Item(prekryvajiciKandidat).Text.ToLower.Replace(".", ""))
                                    If CheckBox2.Checked Then Timer15.Start()
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        ' A failure in the word-bank part is logged but does not stop the rest of
                        ' the tick.
                        RichTextBox1.AppendText("Selhalo oklikávání banky hlasem. " & ex.Message & vbCrLf)
                    End Try
                End If
            End If
        Catch ex As Exception
        End Try

        ' Every path through the handler, including exceptions that end the tick early, comes back
        ' here to restart the polling.
        Timer12.Start()

    End Sub


End Class
