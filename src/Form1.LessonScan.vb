Imports System.Data.OleDb
Imports OpenQA.Selenium
Imports OpenQA.Selenium.Support.UI
Imports OpenQA.Selenium.Support.Extensions
Imports System.Text.RegularExpressions
Imports System.Reflection
Imports System.Speech
Imports System.IO.Ports
Imports System.Runtime.InteropServices
Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' Runs one full scan of the browser page. It reads the exercise title, the prompt and any
    ''' solution already shown, using the CSS selectors held in fields. It looks the prompt up in
    ''' the lower-cased table lower and maps each hit back to table. It may then click or type an
    ''' answer, queue speech through timers, and append new sentence pairs to both tables. Timer2 is
    ''' stopped on entry. Every exit, including each GoTo konecSub bail-out, restarts Timer1. The
    ''' many Application.DoEvents calls let other handlers run partway through, so shared fields can
    ''' change during a pass.
    ''' </summary>
    Private Sub Main(sender As Object, e As EventArgs) Handles Timer2.Tick
        ' A fresh filter is made for every pass. Its LessonId is filled from the browser URL and
        ' ends up in the Dovednost column of each stored row, or is replaced by "practice" when
        ' the lesson cannot be confirmed.
        Dim dovednostFiltr As LessonUrlFilter = New LessonUrlFilter(Nothing)
        Timer2.Stop()
        ' Snapshot of AktivniThread taken before any page reading. The checkpoints below compare
        ' it with the live field. If a handler that ran during DoEvents has changed AktivniThread,
        ' this pass jumps to konecSub instead of clicking, typing or storing results that belong
        ' to an older page.
        Dim mujThread As Long = AktivniThread
        ' Per-pass flags are reset here so that nothing from the previous exercise carries over
        ' into this scan.
        zvyrazneno = False
        nahlaseno = False
        Dim pomocny As String = ""
        ' In continuous-search mode the target sentence is re-read from the log text on every
        ' pass. The user can therefore change it by editing the text after the keyword, without
        ' restarting the mode.
        If HledejNonstop = True Then
            pomocny = RichTextBox1.Text.PadRight(RichTextBox1.Text.Length + 100, " ").Substring(RichTextBox1.Text.ToLower.IndexOf("hledejnonstop") + 13, 100)
            ' The target ends at the first line feed. If there is none, it ends at the first run
            ' of three spaces. If neither is found after position 0, the cut is at 1, which keeps
            ' only a single character.
            Dim pomocnyInd As Integer = pomocny.IndexOf(vbLf)
            If pomocnyInd <= 0 Then pomocnyInd = pomocny.IndexOf("   ")
            If pomocnyInd <= 0 Then pomocnyInd = 1
            pomocny = pomocny.Substring(0, pomocnyInd).Replace("?", "").Replace("!", "").Replace(".", "").Trim
            ' The new target is announced and spoken only when it differs from the stored one, so
            ' repeated passes over the same log text stay silent.
            If HledejVetu <> pomocny Then
                HledejVetu = pomocny
                RichTextBox1.AppendText(vbCrLf & vbCrLf & "Hledám větu: " & HledejVetu & vbCrLf & vbCrLf)
                RichTextBox1.ScrollToCaret()
                ' precti holds the text to speak and Mluvi marks speech as pending. Timer3 is
                ' started right after setting them, and the same trio is used for every immediate
                ' announcement in this method.
                precti = "Searching:"
                Mluvi = True
                Timer3.Start()
            End If
        End If
        ' Value written to the Overeno column of the main stored row. It stays 1 unless the page
        ' shows the fully-correct banner and the answer is taken from the user's own text box, in
        ' which case it drops to 0. Lookups sort on this column in descending order.
        Dim overeno As Integer = 1
        Dim kurz As String = ""
        ' LessonId is cleared before the URL is parsed, so a failure while reading the URL never
        ' leaves a previous value in place.
        dovednostFiltr.LessonId = ""
        Dim typ As String = ""
        Dim zadani As String = ""
        Dim odpoved As String = ""
        Dim odpovedAl As String = ""
        Dim pomocnaTextBoxDoplnovaci As String = ""
        ' Answer style chosen from the title further down. 1 means an exercise answered by
        ' clicking one choice button, 2 means a typed or word-bank answer, and 0 means no
        ' automatic answering is tried.
        Dim pocetTlacitek As Integer = 0
        ' Set whenever this pass itself typed into or clicked on the page. It controls
        ' autocontinue, the dictation voice modes and the autocontinue timing reset near the end.
        Dim vyplneno As Boolean = False
        ' Score per alternative. It is resized to Alternativy.Count before the scoring loop. Index
        ' 0 is never scored, because Alternativy(0) is the text the user typed.
        Dim odpovedAlMax(20) As Integer
        Dim pomocnaZadani As String = ""
        ' Set to False when the page's "another correct solution" is already among the stored
        ' candidates or is absent. It stays True only for a new alternative, which then raises the
        ' PridanoVet counter in the window title.
        Dim overenoSoucasteVety As Boolean = True
        ' Cleared when the answer was taken from the store by clicking a choice, and for dictation
        ' exercises. In both cases the pair is not written back to the tables.
        Dim anoNe As Boolean = True
        ' Records whether the green continue button was already on the page when it was read. The
        ' speaking-exercise autocontinue logic near the end branches on it.
        Dim zachycenoZmacknutiVsuvu As Boolean = False
        ' Alternativy is rebuilt every pass. Index 0 holds the text in the answer box and later
        ' indices hold ranked stored candidates that differ from it.
        Alternativy.Clear()
        CitacAlternativ = 0
        Try
            ' "legendary" is rewritten to "level" so both URL forms pass the test below. The
            ' lesson id is everything from "unit/" to the end. For example, the path part
            ' "unit/3/legendary/2" yields "unit/3/level/2", and any URL lacking either marker is
            ' recorded as "practice".
            Dim pomocnyUrl As String = driver.Url.Replace("legendary", "level")
            If pomocnyUrl.Contains("unit/") And pomocnyUrl.Contains("level/") Then
                dovednostFiltr.LessonId = pomocnyUrl.Substring(pomocnyUrl.IndexOf("unit/"))
            Else
                dovednostFiltr.LessonId = "practice"
            End If
            Application.DoEvents()
            ' The title comes from the first span inside the first title element when one exists,
            ' otherwise from the whole element's text. With no title element, typ stays empty, and
            ' both the lookup and the storing step are then skipped.
            Dim collection1 = driver.FindElements(By.CssSelector(NazevCviceni))
            If collection1.Count > 0 Then
                Dim collection1a = collection1(0).FindElements(By.TagName("span"))
                If collection1a.Count > 0 Then
                    typ = collection1a(0).Text
                Else
                    typ = collection1(0).Text
                End If
                ' Two shorter Czech title forms are mapped to the longer ones so each direction
                ' has one canonical name. The later Select Case lists still accept both forms.
                If typ = "Napište anglicky" Then typ = "Napište v angličtině"
                If typ = "Napište česky" Then typ = "Napište v češtině"
            End If
            Application.DoEvents()
            ' The prompt selectors below are tried one after another, and each match overwrites
            ' zadani. Order therefore sets priority: the last selector that matches decides the
            ' prompt. The selection and missing-word layouts also clear the word-bank flag.
            collection1 = driver.FindElements(By.CssSelector(ZadaniProVyberoveCviceni))
            If collection1.Count > 0 Then
                BankaSlov = False
                zadani = ""
                zadani = collection1(0).Text.Trim
            End If
            Application.DoEvents()
            collection1 = driver.FindElements(By.CssSelector(ZadaniProDoplnovaniSlova))
            If collection1.Count > 0 Then
                BankaSlov = False
                zadani = ""
                ' For the missing-word layout the prompt is not visible text. It is read from the
                ' element's data-prompt attribute.
                zadani = collection1(0).GetAttribute("data-prompt").ToString.Trim
            End If
            Application.DoEvents()
            collection1 = driver.FindElements(By.CssSelector(ZadaniObycejne))
            If collection1.Count > 0 Then
                zadani = ""
                ' The prompt is built by joining the innerText of its part elements. If the parts
                ' give nothing after trimming, the whole element's innerText is used instead.
                Dim collection1a = collection1(0).FindElements(By.CssSelector(ZadaniObycejneCasti))
                For j As Integer = 0 To collection1a.Count - 1
                    zadani += collection1a(j).GetAttribute("innerText")
                Next
                zadani = zadani.Trim
                If zadani = "" Then zadani = collection1(0).GetAttribute("innerText").Trim
            End If
            Application.DoEvents()
            collection1 = driver.FindElements(By.CssSelector(ZadaniProDoplnovaniSlova2))
            If collection1.Count > 0 Then
                BankaSlov = False
                ' The blank itself adds no text, so its position survives only as spacing.
                ' Starting with one space lets a blank at the very start show up as a double space
                ' too. The marker added below is what the later "___" checks and the split on "_"
                ' rely on.
                zadani = " "
                Dim collection1a = collection1(0).FindElements(By.CssSelector(ZadaniObycejneCasti))
                For j As Integer = 0 To collection1a.Count - 1
                    zadani += collection1a(j).GetAttribute("innerText")
                Next
                If zadani.Contains("___") = False Then zadani = zadani.Replace("  ", " ___ ")
                If zadani.Contains("___") = False Then zadani = zadani.Replace(" .", " ___.").Replace(" ,", " ___,").Replace(" !", " ___!").Replace(" ?", " ___?")
                zadani = zadani.Trim
            End If
            Application.DoEvents()
            collection1 = driver.FindElements(By.CssSelector(ZadaniObycejneStare))
            If collection1.Count > 0 Then
                zadani = ""
                Dim collection1a = collection1(0).FindElements(By.CssSelector(ZadaniObycejneCasti))
                For j As Integer = 0 To collection1a.Count - 1
                    zadani += collection1a(j).GetAttribute("innerText")
                Next
                zadani = zadani.Trim
                If zadani = "" Then zadani = collection1(0).GetAttribute("innerText").Trim
            End If
            Application.DoEvents()
            collection1 = driver.FindElements(By.CssSelector(ZadaniObycejneStareCs))
            If collection1.Count > 0 Then
                zadani = ""
                Dim collection1a = collection1(0).FindElements(By.CssSelector(ZadaniObycejneCasti))
                For j As Integer = 0 To collection1a.Count - 1
                    zadani += collection1a(j).GetAttribute("innerText")
                Next
                zadani = zadani.Trim
                If zadani = "" Then zadani = collection1(0).GetAttribute("innerText").Trim
            End If
            Application.DoEvents()
            collection1 = driver.FindElements(By.CssSelector(ZadaniDokonceteRozhovor))
            ' Three dialogue or reading layouts share one reader. They are tried in order and the
            ' first non-empty match is used. PosledniSlovickaCounter is reset whenever one of them
            ' is present.
            If collection1.Count = 0 Then collection1 = driver.FindElements(By.CssSelector(ZadaniDoplnteUdaj))
            If collection1.Count = 0 Then collection1 = driver.FindElements(By.CssSelector(ZadaniPrecteteSi))
            If collection1.Count > 0 Then
                PosledniSlovickaCounter = 0
                zadani = ""
                Dim collection1a = collection1(0).FindElements(By.CssSelector(ZadaniObycejneCasti))
                For j As Integer = 0 To collection1a.Count - 1
                    zadani += collection1a(j).GetAttribute("innerText")
                Next
                zadani = zadani.Trim
                If zadani = "" Then zadani = collection1(0).GetAttribute("innerText").Trim
            End If
            Application.DoEvents()
            ' Exactly one "accepted" solution element means the answer was graded as correct.
            ' pomocnaZadani is only a label for the log printout. The text becomes the prompt when
            ' none was found, except in speaking exercises, or becomes the answer when the prompt
            ' has no blank.
            collection1 = driver.FindElements(By.CssSelector(OdpovedSpravneAlternativa))
            If collection1.Count = 1 Then
                BankaSlov = False
                PosledniSlovickaCounter = 0
                pomocnaZadani = "(uznáno)"
                If zadani = "" And typ <> "Řekněte tuto větu" And typ <> "Speak this sentence" Then
                    zadani = collection1(0).Text.Trim
                ElseIf odpoved = "" And zadani.Contains("___") = False Then
                    odpoved = collection1(0).Text.Trim
                End If
                collection1 = driver.FindElements(By.CssSelector(JineSpravneReseni))
                If collection1.Count > 0 Then
                    PosledniSlovickaCounter = 0
                    ' The alternative solution is taken from the answer box only when the heading
                    ' is one of the three exact labels. Runs of whitespace are collapsed to single
                    ' spaces. It is stored later as an unverified extra pair.
                    If collection1(0).Text.Trim = "Jiné správné řešení:" Or collection1(0).Text.Trim = "Další správné řešení:" Or collection1(0).Text.Trim = "Another correct solution:" Then
                        collection1 = driver.FindElements(By.CssSelector(TextovePoleSOdpovedi))
                        If collection1.Count > 0 Then
                            odpovedAl = collection1(0).Text.Trim
                            odpovedAl = System.Text.RegularExpressions.Regex.Replace(odpovedAl, "\s+", " ").Trim
                        End If
                    End If
                End If
            End If
            Application.DoEvents()
            ' One error text means the shown text is the correct solution. Two texts are told
            ' apart by their two headings, checked in both orders and in both interface languages.
            collection1 = driver.FindElements(By.CssSelector(OdpovedChybaText))
            If collection1.Count = 1 Then
                BankaSlov = False
                pomocnaZadani = "(neuznáno)"
                odpoved = collection1(0).Text.Trim
            ElseIf collection1.Count = 2 Then
                BankaSlov = False
                pomocnaZadani = "(neuznáno)"
                Dim chybaText1 As String = collection1(0).Text.Trim
                Dim chybaText2 As String = collection1(1).Text.Trim
                collection1 = driver.FindElements(By.CssSelector(OdpovedChybaNazev))
                If collection1.Count = 2 Then
                    ' In blank exercises only the solution matters, and the prompt keeps its
                    ' blank. In speaking exercises only the meaning is kept, as the answer.
                    If zadani.Contains("___") Then
                        If collection1(0).Text.Trim = "Správné řešení:" Then odpoved = chybaText1
                        If collection1(1).Text.Trim = "Správné řešení:" Then odpoved = chybaText2
                        If collection1(0).Text.Trim = "Correct solution:" Then odpoved = chybaText1
                        If collection1(1).Text.Trim = "Correct solution:" Then odpoved = chybaText2
                    ElseIf typ = "Řekněte tuto větu" Or typ = "Speak this sentence" Then
                        If collection1(0).Text.Trim = "Význam:" Then odpoved = chybaText1
                        If collection1(1).Text.Trim = "Význam:" Then odpoved = chybaText2
                        If collection1(0).Text.Trim = "Meaning:" Then odpoved = chybaText1
                        If collection1(1).Text.Trim = "Meaning:" Then odpoved = chybaText2
                    Else
                        ' Otherwise the "meaning" text replaces the page prompt and the "solution"
                        ' text becomes the answer. This gives a full sentence pair even after a
                        ' wrong attempt.
                        If collection1(0).Text.Trim = "Správné řešení:" And collection1(1).Text.Trim = "Význam:" Then
                            odpoved = chybaText1
                            zadani = chybaText2
                        End If
                        If collection1(0).Text.Trim = "Význam:" And collection1(1).Text.Trim = "Správné řešení:" Then
                            zadani = chybaText1
                            odpoved = chybaText2
                        End If
                        If collection1(0).Text.Trim = "Correct solution:" And collection1(1).Text.Trim = "Meaning:" Then
                            odpoved = chybaText1
                            zadani = chybaText2
                        End If
                        If collection1(0).Text.Trim = "Meaning:" And collection1(1).Text.Trim = "Correct solution:" Then
                            zadani = chybaText1
                            odpoved = chybaText2
                        End If
                    End If
                End If
            End If
            Application.DoEvents()
            ' AndAlso skips the extra page query when an answer is already known. The
            ' fully-correct banner means the user's own text box holds an accepted answer, so it
            ' is stored with Overeno 0.
            If odpoved = "" AndAlso driver.FindElements(By.CssSelector(OdpovedSpravneUplne)).Count > 0 Then
                PosledniSlovickaCounter = 0
                pomocnaZadani = "(uznáno)"
                collection1 = driver.FindElements(By.CssSelector(TextovePoleSOdpovedi))
                If collection1.Count > 0 Then
                    BankaSlov = False
                    odpoved = collection1(0).Text
                    overeno = 0
                End If
            End If
            ' Last source for the answer: the inline-blank field. Span text and the textContent of
            ' its inner divs, with underscores removed, are joined in document order to rebuild
            ' the sentence with the blank filled in.
            If odpoved = "" Then
                If (driver.FindElements(By.CssSelector(TextovePoleDoplnovaci)).Count > 0) Then
                    collection1 = driver.FindElements(By.CssSelector(TextovePoleDoplnovaci))
                    If collection1.Count > 0 Then
                        BankaSlov = False
                        Dim collection2 = collection1(0).FindElements(By.TagName("span"))
                        For i2 As Integer = 0 To collection2.Count - 1
                            odpoved += collection2(i2).GetAttribute("innerText")
                            Dim collection3 = collection2(i2).FindElements(By.TagName("div"))
                            For i3 As Integer = 0 To collection3.Count - 1
                                pomocnaTextBoxDoplnovaci = collection3(i3).GetAttribute("textContent").Replace("_", "")
                                odpoved += pomocnaTextBoxDoplnovaci
                                ' When the div text is non-empty, it is typed into the blank's
                                ' input. This happens for the English title only with CheckBox2
                                ' ticked, and for the Czech title in any auto mode. End then
                                ' Shift+Home selects the field's line, so the typed text replaces
                                ' it. The field background is set according to Tema.
                                If typ = "Type the missing word" And pomocnaTextBoxDoplnovaci <> "" And CheckBox2.Checked = True Then
                                    Dim collection4 = collection2(i2).FindElements(By.CssSelector(TextovePoleDoplnovaciPolicko))
                                    If collection4.Count > 0 Then
                                        If Tema = "dark" Then
                                            driver.ExecuteJavaScript("arguments[0].setAttribute(arguments[1], arguments[2]);", collection1(0), "style", "background-color: rgba(32, 47, 54, 1);")
                                        Else
                                            driver.ExecuteJavaScript("arguments[0].setAttribute(arguments[1], arguments[2]);", collection1(0), "style", "background-color: rgba(233, 248, 207, 1);")
                                        End If
                                        collection4(0).SendKeys(Keys.End + Keys.Shift + Keys.Home)
                                        collection4(0).SendKeys(pomocnaTextBoxDoplnovaci)
                                        vyplneno = True
                                    End If
                                End If
                                If typ = "Napište chybějící slovo" And pomocnaTextBoxDoplnovaci <> "" And (Brutus Or HledejNonstop Or AutocontinueFull) Then
                                    Dim collection4 = collection2(i2).FindElements(By.CssSelector(TextovePoleDoplnovaciPolicko))
                                    If collection4.Count > 0 Then
                                        If Tema = "dark" Then
                                            driver.ExecuteJavaScript("arguments[0].setAttribute(arguments[1], arguments[2]);", collection1(0), "style", "background-color: rgba(32, 47, 54, 1);")
                                        Else
                                            driver.ExecuteJavaScript("arguments[0].setAttribute(arguments[1], arguments[2]);", collection1(0), "style", "background-color: rgba(233, 248, 207, 1);")
                                        End If
                                        collection4(0).SendKeys(Keys.End + Keys.Shift + Keys.Home)
                                        collection4(0).SendKeys(pomocnaTextBoxDoplnovaci)
                                        vyplneno = True
                                    End If
                                End If
                            Next
                        Next
                        odpoved = odpoved.Trim
                        ' The answer rebuilt from the blank field counts as verified (1), unlike
                        ' the banner case above, which stores 0.
                        overeno = 1
                    End If
                End If
            End If
            ' If the continue button is already shown, the answer was submitted before this pass
            ' read the page.
            collection1 = driver.FindElements(By.CssSelector(TlacitkoPokracovatZelene))
            If collection1.Count > 0 Then
                zachycenoZmacknutiVsuvu = True
            End If
            Application.DoEvents()
            ' Speaking exercises never use the word bank, so the flag is cleared even if an
            ' earlier pass set it.
            If typ = "Řekněte tuto větu" Or typ = "Speak this sentence" Then BankaSlov = False
            ' The word to pick is part of the title itself. 17 is the length of "Vyberte slovo
            ' pro": that prefix stays as typ and the rest becomes the prompt. Example: "Vyberte
            ' slovo pro X" gives typ "Vyberte slovo pro" and zadani "X".
            If typ.Contains("Vyberte slovo pro") Then
                zadani = typ.Substring(17, typ.Length - 17).Trim
                typ = typ.Substring(0, 17).Trim
            End If
            ' Status notices about waiting an hour, one more try or trying again can be read from
            ' the same elements as a solution. They are discarded so they are never stored or
            ' spoken as answers.
            If odpoved.Contains("Za hodinu se opět zapn") Then odpoved = ""
            If odpoved = "They will be back in 1 hour." Then odpoved = ""
            If odpoved.Contains("Máte ještě jeden pokus") Then odpoved = ""
            If odpoved.Contains("Zkuste to ještě jednou") Then odpoved = ""
            ' First checkpoint. A newer pass supersedes this one before anything on the page is
            ' changed.
            If mujThread <> AktivniThread Then GoTo konecSub
            ' Debounce check: the pass continues only if the page reading equals the stored prvni
            ' value. A new reading is stored and confirmed by a second pass through Timer2. The "x"
            ' suffix keeps this key non-empty, so a cleared prvni never matches.
            If typ & zadani & odpoved & "x" <> prvni Then
                prvni = typ & zadani & odpoved & "x"
                Timer2.Start()
                GoTo konecSub
            End If
            ' From here the pass commits to this exercise and resets the per-exercise answer,
            ' voice and matching state.
            VetaZadaniPosledni = zadani
            Prenos = False
            Oklikavej += 1
            OklikejOdpovediHlas = False
            OklikejBankuHlas = False
            MaxPomerSlovShoda = 0
            MaxPocetSlovShoda = 0
            PouzitoBankaHlas.Clear()
            TextBox4.Text = ""
            ' In dictation mode Timer5 is stopped while the dictation text is cleared and then
            ' started again, so it never runs on a half-cleared state.
            If CheckBox4.Checked = True And AktivniKurz <> "" Then
                Timer5.Stop()
                VymazDiktat()
                Timer5.Start()
            End If
            Application.DoEvents()
            ' With Ladeni on, every pass writes the parsed fields and both thread counters to the
            ' log. Mismatched counters show why a pass was dropped.
            If Ladeni = True Then
                RichTextBox1.AppendText("-----------------------------------------" & vbCrLf)
                RichTextBox1.AppendText("Dovednost:    " & dovednostFiltr.LessonId & vbCrLf)
                RichTextBox1.AppendText("Nazev:        " & typ & vbCrLf)
                RichTextBox1.AppendText("VetaZadani:   " & zadani & vbCrLf)
                RichTextBox1.AppendText("VetaOdpoved:  " & odpoved & vbCrLf)
                RichTextBox1.AppendText("VetaOdpovedAl:" & odpovedAl & vbCrLf)
                RichTextBox1.AppendText("AktivniThread:" & AktivniThread & vbCrLf)
                RichTextBox1.AppendText("MujThread:    " & mujThread & vbCrLf)
                RichTextBox1.AppendText("-----------------------------------------" & vbCrLf)
                RichTextBox1.ScrollToCaret()
            End If
            ' Titles not listed here leave pocetTlacitek at 0, so no clicking or typing is
            ' attempted for them.
            Select Case typ
                Case "Select the missing word", "Fill in the blank", "Choose the correct meaning", "Vyberte správný význam", "Select the correct meaning", "Select the word for", "Vyberte chybějící slovo:", "Doplňte chybějící slovo", "Doplňte chybějící údaj", "Vyberte slovo pro"
                    pocetTlacitek = 1
                Case "Napište v angličtině", "Napište anglicky", "Write this in English", "Napište v češtině", "Napište česky", "Write this in Czech", "Napište chybějící slovo", "Translate"
                    pocetTlacitek = 2
            End Select
            ' In word-bank mode any answer read from the page is discarded, so the lookup below
            ' still runs and can drive the button clicks.
            If BankaSlov = True Then
                odpoved = ""
                PosledniSlovickaCounter = 0
            End If
            ' The store is searched only when there is a title and a prompt but no visible answer,
            ' which means the exercise is still unanswered.
            If typ <> "" And zadani <> "" And odpoved = "" Then
                If mujThread <> AktivniThread Then GoTo konecSub
                ' Only element 0 is blanked. When the query below finds no rows, Nalezeno is not
                ' rebuilt and the later checks on Nalezeno(0) treat the result as "nothing found".
                If Nalezeno.Count > 0 Then Nalezeno(0) = ""
                If NalezenoRep.Count > 0 Then NalezenoRep(0) = ""
                Select Case typ
                    ' These titles are answered in English, so the Czech column is searched and
                    ' the English text returned. docestiny is set only for the two English blank
                    ' titles.
                    Case "Select the missing word", "Fill in the blank", "Napište v angličtině", "Napište anglicky", "Write this in English", "Vyberte správný význam", "Vyberte chybějící slovo:", "Doplňte chybějící slovo", "Doplňte chybějící údaj"
                        If typ = "Select the missing word" Or typ = "Fill in the blank" Then
                            docestiny = True
                        Else
                            docestiny = False
                        End If
                        Dim rs0() As DataRow
                        ' Exact match on the lower-cased Czech column, with verified rows first.
                        ' Single quotes are doubled for the DataTable expression literal, and ";"
                        ' is mapped to ",", as the storing code does, so stored and searched text
                        ' agree.
                        rs0 = lower.Select("Cesky = '" & zadani.ToLower.Replace("'", "''").Replace(";", ",") & "'", "Overeno DESC")
                        If rs0.Count > 0 Then
                            ReDim Nalezeno(rs0.Count - 1)
                            Dim pocet As Integer = 0
                            For i As Integer = 0 To Nalezeno.Count - 1
                                ' Rows of type "Words" or "Units" are skipped. Each remaining
                                ' lower-case row is mapped back to its original-case twin in table
                                ' by its Cas value, formatted with the same pattern used when rows
                                ' are written. This relies on Cas being unique per stored pair.
                                If (rs0(i).Item("Typ") <> "Words") And (rs0(i).Item("Typ") <> "Units") Then
                                    Dim timestamp As String = String.Format("Cas = '{0:dd.MM.yyyy HH:mm:ss.fff tt}'", rs0(i).Item("Cas"))
                                    Nalezeno(pocet) = table.Select(timestamp)(0).Item("Anglicky").ToString.Trim
                                    pocet = pocet + 1
                                End If
                            Next
                            ' pocet becomes the last used index. If every row was skipped, the
                            ' array shrinks to one unset element, which compares equal to "" in
                            ' the checks below.
                            If pocet > 0 Then
                                pocet = pocet - 1
                            End If
                            ReDim Preserve Nalezeno(pocet)
                            ' Duplicates are removed, ignoring case and ?, ! and . characters, and
                            ' the longer spelling is kept. Example: ["hi", "Hi!"] blanks element
                            ' 0. ["Hi.", "hi"] blanks element 1. With equal lengths the later
                            ' entry is blanked.
                            For i As Integer = Nalezeno.Count - 1 To 1 Step -1
                                pomocny = Nalezeno(i).ToLower.Replace("?", "").Replace("!", "").Replace(".", "")
                                For j As Integer = i - 1 To 0 Step -1
                                    If pomocny = Nalezeno(j).ToLower.Replace("?", "").Replace("!", "").Replace(".", "") Then
                                        If Nalezeno(i).Length <= Nalezeno(j).Length Then
                                            Nalezeno(i) = ""
                                            Exit For
                                        Else
                                            Nalezeno(j) = ""
                                        End If
                                    End If
                                Next
                            Next
                            ' Blanked entries are compacted by shifting left and shrinking the
                            ' array by one. When the array would become empty, it is recreated
                            ' with one unset element, so Nalezeno(0) can always be read.
                            For i As Integer = Nalezeno.Count - 1 To 0 Step -1
                                If Nalezeno(i) = "" Then
                                    For j As Integer = i To Nalezeno.Count - 2
                                        Nalezeno(j) = Nalezeno(j + 1)
                                    Next
                                    ReDim Preserve Nalezeno(Nalezeno.Count - 2)
                                    If Nalezeno.Count = 0 Then ReDim Nalezeno(0)
                                End If
                            Next
                            ' The alphabetical sort discards the Overeno ordering. Nalezeno(0),
                            ' which is what gets typed automatically, is therefore the
                            ' alphabetically first candidate.
                            Array.Sort(Nalezeno)
                        End If
                    ' These titles give an English prompt and expect Czech, so the search runs on
                    ' the English column and returns the Czech text. The dedupe and compaction
                    ' steps mirror the branch above.
                    Case "Napište v češtině", "Napište česky", "Write this in Czech", "Choose the correct meaning", "Select the correct meaning"
                        docestiny = True
                        Dim rs0() As DataRow
                        rs0 = lower.Select("Anglicky = '" & zadani.ToLower.Replace("'", "''").Replace(";", ",") & "'", "Overeno DESC")
                        If rs0.Count > 0 Then
                            ReDim Nalezeno(rs0.Count - 1)
                            Dim pocet As Integer = 0
                            For i As Integer = 0 To Nalezeno.Count - 1
                                If (rs0(i).Item("Typ") <> "Words") And (rs0(i).Item("Typ") <> "Units") Then
                                    Dim timestamp As String = String.Format("Cas = '{0:dd.MM.yyyy HH:mm:ss.fff tt}'", rs0(i).Item("Cas"))
                                    Nalezeno(pocet) = table.Select(timestamp)(0).Item("Cesky").ToString.Trim
                                    pocet = pocet + 1
                                End If
                            Next
                            If pocet > 0 Then
                                pocet = pocet - 1
                            End If
                            ReDim Preserve Nalezeno(pocet)
                            For i As Integer = Nalezeno.Count - 1 To 1 Step -1
                                pomocny = Nalezeno(i).ToLower.Replace("?", "").Replace("!", "").Replace(".", "")
                                For j As Integer = i - 1 To 0 Step -1
                                    If pomocny = Nalezeno(j).ToLower.Replace("?", "").Replace("!", "").Replace(".", "") Then
                                        If Nalezeno(i).Length <= Nalezeno(j).Length Then
                                            Nalezeno(i) = ""
                                            Exit For
                                        Else
                                            Nalezeno(j) = ""
                                        End If
                                    End If
                                Next
                            Next
                            For i As Integer = Nalezeno.Count - 1 To 0 Step -1
                                If Nalezeno(i) = "" Then
                                    For j As Integer = i To Nalezeno.Count - 2
                                        Nalezeno(j) = Nalezeno(j + 1)
                                    Next
                                    ReDim Preserve Nalezeno(Nalezeno.Count - 2)
                                    If Nalezeno.Count = 0 Then ReDim Nalezeno(0)
                                End If
                            Next
                            Array.Sort(Nalezeno)
                        End If
                End Select
                Application.DoEvents()
                Try
                    ' Fallback for English blank titles when no exact match was found. The prompt
                    ' is split at the blank and stored sentences are searched for ones starting
                    ' with the text before it and ending with the text after it.
                    If (typ = "Select the missing word" Or typ = "Fill in the blank") And Nalezeno(0) = "" Then
                        Dim zadaniTmp = zadani.Trim.Replace("___", "_")
                        ' Quotes are doubled before splitting because the parts go straight into
                        ' LIKE patterns. After the trim below, "I ___ bread." becomes the parts
                        ' "i" and "bread.".
                        Dim zadaniCasti = zadaniTmp.ToLower.Replace("'", "''").Split("_")
                        If Ladeni = True Then
                            RichTextBox1.AppendText(vbCrLf & "-----------------------------------------" & vbCrLf)
                            RichTextBox1.AppendText("Počet částí zadání: " & zadaniCasti.Length & vbCrLf)
                            RichTextBox1.AppendText("Části zadání : ")
                        End If
                        For i As Integer = 0 To zadaniCasti.Length - 1
                            zadaniCasti(i) = zadaniCasti(i).Trim
                            If Ladeni = True Then
                                If i = 0 Then
                                    RichTextBox1.AppendText(zadaniCasti(i))
                                Else
                                    RichTextBox1.AppendText("|" & zadaniCasti(i))
                                End If
                            End If
                        Next
                        If Ladeni = True Then RichTextBox1.AppendText(vbCrLf)
                        ' The search runs only for a single blank, and only when there is enough
                        ' context: a part must contain a space, or both parts must be non-empty. A
                        ' lone blank with one bare word beside it is not searched.
                        If zadaniCasti.Length = 2 AndAlso (zadaniCasti(0).Contains(" ") Or zadaniCasti(1).Contains(" ") Or (zadaniCasti(0) <> "" And zadaniCasti(1) <> "")) Then 'pomoci slovniho hledani
                            Dim rs0() As DataRow
                            ' Example: the query becomes Cesky like 'i%' and Cesky like '%bread.',
                            ' sorted by Overeno with the highest first.
                            rs0 = lower.Select("Cesky like '" & zadaniCasti(0) & "%' and Cesky like '%" & zadaniCasti(1) & "'", "Overeno DESC")
                            If rs0.Length > 0 Then
                                Dim zadaniSlova() As String = zadani.Split(" ")
                                ReDim Nalezeno(rs0.Length - 1)
                                Dim pocet As Integer = 0
                                For i As Integer = 0 To rs0.Length - 1
                                    Dim timestamp As String = String.Format("Cas = '{0:dd.MM.yyyy HH:mm:ss.fff tt}'", rs0(i).Item("Cas"))
                                    Dim alternativaSlova() As String = table.Select(timestamp)(0).Item("Cesky").Split(" ")
                                    If Ladeni = True Then
                                        RichTextBox1.AppendText("Slova zadání : ")
                                        For j As Integer = 0 To zadaniSlova.Length - 1
                                            If j = 0 Then
                                                RichTextBox1.AppendText(zadaniSlova(j))
                                            Else
                                                RichTextBox1.AppendText("|" & zadaniSlova(j))
                                            End If
                                        Next
                                        RichTextBox1.AppendText(vbCrLf)
                                        RichTextBox1.AppendText("Slova odpověď: ")
                                        For j As Integer = 0 To alternativaSlova.Length - 1
                                            If j = 0 Then
                                                RichTextBox1.AppendText(alternativaSlova(j))
                                            Else
                                                RichTextBox1.AppendText("|" & alternativaSlova(j))
                                            End If
                                        Next
                                        RichTextBox1.AppendText(vbCrLf)
                                    End If
                                    ' Words are compared by position up to the shorter length.
                                    ' Only the slot holding "___" yields a candidate. Example: [I,
                                    ' ___, bread.] against [I, eat, bread.] gives "eat" from the
                                    ' middle slot. Middle slots are taken without checking
                                    ' neighbours.
                                    Dim pocetSlov = zadaniSlova.Length
                                    If zadaniSlova.Length > alternativaSlova.Length Then
                                        pocetSlov = alternativaSlova.Length
                                    End If
                                    For k As Integer = 0 To pocetSlov - 1
                                        If (k > 0) And (k < pocetSlov - 1) Then
                                            If zadaniSlova(k).Contains("___") And alternativaSlova(k) <> "" Then
                                                Nalezeno(pocet) = alternativaSlova(k)
                                                pocet = pocet + 1
                                            End If
                                        ElseIf k = 0 Then
                                            If zadaniSlova(k).Contains("___") And alternativaSlova(k) <> "" And (zadaniSlova(k + 1) = alternativaSlova(k + 1)) Then
                                                Nalezeno(pocet) = alternativaSlova(k)
                                                pocet = pocet + 1
                                            End If
                                        ElseIf k = pocetSlov - 1 Then
                                            If zadaniSlova(k).Contains("___") And alternativaSlova(k) <> "" And (zadaniSlova(k - 1) = alternativaSlova(k - 1)) Then
                                                Nalezeno(pocet) = alternativaSlova(k)
                                                pocet = pocet + 1
                                            End If
                                        End If
                                    Next
                                Next
                                ' Trims the array to the words actually collected. With none
                                ' collected it becomes empty and is then recreated with one unset
                                ' element.
                                ReDim Preserve Nalezeno(pocet - 1)
                                If Nalezeno.Count = 0 Then ReDim Nalezeno(0)
                            End If
                        End If
                        If Ladeni = True Then
                            RichTextBox1.AppendText("-----------------------------------------" & vbCrLf & vbCrLf)
                            RichTextBox1.ScrollToCaret()
                        End If
                    End If
                    ' Same fallback for the Czech-titled blank exercises, searched against the
                    ' English column.
                    If (typ = "Vyberte chybějící slovo:" Or typ = "Doplňte chybějící slovo" Or typ = "Doplňte chybějící údaj") And Nalezeno(0) = "" Then
                        Dim zadaniTmp = zadani.Trim.Replace("___", "_")
                        Dim zadaniCasti = zadaniTmp.ToLower.Replace("'", "''").Split("_")
                        If Ladeni = True Then
                            RichTextBox1.AppendText(vbCrLf & "-----------------------------------------" & vbCrLf)
                            RichTextBox1.AppendText("Počet částí zadání: " & zadaniCasti.Length & vbCrLf)
                            RichTextBox1.AppendText("Části zadání : ")
                        End If
                        For i As Integer = 0 To zadaniCasti.Length - 1
                            zadaniCasti(i) = zadaniCasti(i).Trim
                            If Ladeni = True Then
                                If i = 0 Then
                                    RichTextBox1.AppendText(zadaniCasti(i))
                                Else
                                    RichTextBox1.AppendText("|" & zadaniCasti(i))
                                End If
                            End If
                        Next
                        If Ladeni = True Then RichTextBox1.AppendText(vbCrLf)
                        If zadaniCasti.Length = 2 AndAlso (zadaniCasti(0).Contains(" ") Or zadaniCasti(1).Contains(" ") Or (zadaniCasti(0) <> "" And zadaniCasti(1) <> "")) Then 'pomoci slovniho hledani
                            Dim rs0() As DataRow
                            rs0 = lower.Select("Anglicky like '" & zadaniCasti(0) & "%' and Anglicky like '%" & zadaniCasti(1) & "'", "Overeno DESC")
                            If rs0.Length > 0 Then
                                Dim zadaniSlova() As String = zadani.Split(" ")
                                ReDim Nalezeno(rs0.Length - 1)
                                Dim pocet As Integer = 0
                                For i As Integer = 0 To rs0.Length - 1
                                    Dim timestamp As String = String.Format("Cas = '{0:dd.MM.yyyy HH:mm:ss.fff tt}'", rs0(i).Item("Cas"))
                                    Dim alternativaSlova() As String = table.Select(timestamp)(0).Item("Anglicky").Split(" ")
                                    If Ladeni = True Then
                                        RichTextBox1.AppendText("Slova zadání : ")
                                        For j As Integer = 0 To zadaniSlova.Length - 1
                                            If j = 0 Then
                                                RichTextBox1.AppendText(zadaniSlova(j))
                                            Else
                                                RichTextBox1.AppendText("|" & zadaniSlova(j))
                                            End If
                                        Next
                                        RichTextBox1.AppendText(vbCrLf)
                                        RichTextBox1.AppendText("Slova odpověď: ")
                                        For j As Integer = 0 To alternativaSlova.Length - 1
                                            If j = 0 Then
                                                RichTextBox1.AppendText(alternativaSlova(j))
                                            Else
                                                RichTextBox1.AppendText("|" & alternativaSlova(j))
                                            End If
                                        Next
                                        RichTextBox1.AppendText(vbCrLf)
                                    End If
                                    Dim pocetSlov = zadaniSlova.Length
                                    If zadaniSlova.Length > alternativaSlova.Length Then
                                        pocetSlov = alternativaSlova.Length
                                    End If
                                    For k As Integer = 0 To pocetSlov - 1
                                        If (k > 0) And (k < pocetSlov - 1) Then
                                            If zadaniSlova(k).Contains("___") And alternativaSlova(k) <> "" Then
                                                Nalezeno(pocet) = alternativaSlova(k)
                                                pocet = pocet + 1
                                            End If
                                        ElseIf k = 0 Then
                                            If zadaniSlova(k).Contains("___") And alternativaSlova(k) <> "" And (zadaniSlova(k + 1) = alternativaSlova(k + 1)) Then
                                                Nalezeno(pocet) = alternativaSlova(k)
                                                pocet = pocet + 1
                                            End If
                                        ElseIf k = pocetSlov - 1 Then
                                            If zadaniSlova(k).Contains("___") And alternativaSlova(k) <> "" And (zadaniSlova(k - 1) = alternativaSlova(k - 1)) Then
                                                Nalezeno(pocet) = alternativaSlova(k)
                                                pocet = pocet + 1
                                            End If
                                        End If
                                    Next
                                Next
                                ReDim Preserve Nalezeno(pocet - 1)
                                If Nalezeno.Count = 0 Then ReDim Nalezeno(0)
                            End If
                        End If
                        If Ladeni = True Then
                            RichTextBox1.AppendText("-----------------------------------------" & vbCrLf & vbCrLf)
                            RichTextBox1.ScrollToCaret()
                        End If
                    End If
                Catch ex As Exception
                    ' Any failure in the blank search is logged with its context, and the pass
                    ' continues with whatever Nalezeno holds.
                    RichTextBox1.AppendText("Selhalo vyhledání chybějícího slova. " & vbCrLf)
                    RichTextBox1.AppendText(ex.Message & vbCrLf)
                    RichTextBox1.AppendText(dovednostFiltr.LessonId & vbCrLf)
                    RichTextBox1.AppendText(typ & vbCrLf)
                    RichTextBox1.AppendText(zadani & vbCrLf)
                    RichTextBox1.AppendText(odpoved & vbCrLf)
                    If Nalezeno.Count > 0 Then
                        RichTextBox1.AppendText(Nalezeno(0) & vbCrLf)
                    Else
                        RichTextBox1.AppendText("NIC NENALEZENO" & vbCrLf)
                    End If
                    RichTextBox1.AppendText(AktivniThread & vbCrLf)
                    RichTextBox1.AppendText(mujThread & vbCrLf & vbCrLf)
                    RichTextBox1.ScrollToCaret()
                End Try
                Primary()
                ' Checkpoint before any answer is clicked.
                If mujThread <> AktivniThread Then GoTo konecSub
                Try
                    ' Single-choice answering needs a candidate and either an auto mode or
                    ' CheckBox2.
                    If pocetTlacitek = 1 And Nalezeno(0) <> "" And (Brutus Or HledejNonstop Or AutocontinueFull Or CheckBox2.Checked) Then
                        collection1 = driver.FindElements(By.CssSelector(TlacitkaOdpovedi))
                        ' The button list was fetched once and is not re-read inside these loops.
                        ' They only yield to the message loop for a while before the buttons are
                        ' inspected.
                        For j As Integer = 1 To 10000
                            Application.DoEvents()
                            If collection1.Count > 0 Then Exit For
                        Next
                        If collection1.Count = 0 Then prvni = "" : GoTo konecSub
                        If collection1.Count > 0 Then
                            Dim nalezenoOdpoved As Boolean = False
                            For j2 As Integer = 1 To 10000
                                Application.DoEvents()
                            Next
                            If collection1.Count = 0 Then prvni = "" : GoTo konecSub
                            ' Each button's second span is compared with every candidate, ignoring
                            ' case and ?!. characters, and a match is clicked through JavaScript.
                            ' Exit For leaves only the candidate loop, so the remaining buttons
                            ' are still checked.
                            For i1 As Integer = 0 To collection1.Count - 1
                                Dim collection2 = collection1(i1).FindElements(By.TagName("span"))
                                For i2 As Integer = 0 To Nalezeno.Count - 1
                                    If collection2(1).GetAttribute("innerText").ToLower.Replace("?", "").Replace("!", "").Replace(".", "").Trim = Nalezeno(i2).ToLower.Replace("?", "").Replace("!", "").Replace(".", "").Trim Then
                                        driver.ExecuteJavaScript("arguments[0].click();", collection2(1))
                                        nalezenoOdpoved = True
                                        odpoved = Nalezeno(i2)
                                        ' The answer came from the store, so anoNe blocks storing
                                        ' it again as a new pair.
                                        anoNe = False
                                        Exit For
                                    End If
                                Next
                            Next
                            If nalezenoOdpoved = True Then
                                vyplneno = True
                                PosledniAuto = Now
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ' Clearing prvni makes the debounce check fail on the next pass until a new
                    ' reading is stored. Without Ladeni, the usual stale or unreachable element
                    ' errors are not reported.
                    prvni = ""
                    If Ladeni = True Then
                        RichTextBox1.AppendText("Selhal výběr položky. " & vbCrLf)
                        RichTextBox1.AppendText(ex.Message & vbCrLf)
                        RichTextBox1.AppendText(dovednostFiltr.LessonId & vbCrLf)
                        RichTextBox1.AppendText(typ & vbCrLf)
                        RichTextBox1.AppendText(zadani & vbCrLf)
                        RichTextBox1.AppendText(odpoved & vbCrLf)
                        If Nalezeno.Count > 0 Then
                            RichTextBox1.AppendText((Nalezeno(0)) & vbCrLf)
                        Else
                            RichTextBox1.AppendText("NIC NENALEZENO" & vbCrLf)
                        End If
                        RichTextBox1.AppendText(AktivniThread & vbCrLf)
                        RichTextBox1.AppendText(mujThread & vbCrLf & vbCrLf)
                    Else
                        If ex.Message.Contains("is not reachable by keyboard") = False And ex.Message.Contains("is not clickable") = False And ex.Message.Contains("is no longer attached") = False Then
                            RichTextBox1.AppendText(vbCrLf & "Byl detekován neidentifikovaný objekt. Pravděpodobně došlo ke změně na straně Duolinga. Možná pomůže restartování programu. " & vbCrLf & vbCrLf)
                        End If
                    End If
                    RichTextBox1.ScrollToCaret()
                End Try
                Try
                    ' Typed or word-bank answering runs only while this pass is still current.
                    If pocetTlacitek = 2 And mujThread = AktivniThread Then
                        Try
                            ' Button layouts are tried in order: the three bank button selectors,
                            ' each inside the bank area. No bank area means typed input and clears
                            ' the microphone flag.
                            Dim bankaSlovObal = driver.FindElements(By.CssSelector(BankaSlovOblast))
                            For j As Integer = 1 To 1000
                                Application.DoEvents()
                                If bankaSlovObal.Count > 0 Then Exit For
                            Next
                            If bankaSlovObal.Count = 0 Then
                                BankaSlov = False
                                OdpovezenoNaMikrofon = False
                            Else
                                BankaSlov = True
                                collection1 = bankaSlovObal(0).FindElements(By.CssSelector(TlacitkoBankaTyp1))
                                For j As Integer = 1 To 1000
                                    Application.DoEvents()
                                    If collection1.Count > 0 Then Exit For
                                Next
                                If collection1.Count = 0 Then
                                    collection1 = bankaSlovObal(0).FindElements(By.CssSelector(TlacitkoBankaTyp2))
                                    For j As Integer = 1 To 1000
                                        Application.DoEvents()
                                        If collection1.Count > 0 Then Exit For
                                    Next
                                End If
                                If collection1.Count = 0 Then
                                    collection1 = bankaSlovObal(0).FindElements(By.CssSelector(TlacitkoBankaTyp3))
                                    For j As Integer = 1 To 1000
                                        Application.DoEvents()
                                        If collection1.Count > 0 Then Exit For
                                    Next
                                End If
                            End If
                            ' The bank is clicked in any auto mode, after a spoken answer, or for
                            ' Czech answers with CheckBox2 ticked. The loop of DoEvents before it
                            ' is only a pause.
                            If BankaSlov = True AndAlso (Brutus Or HledejNonstop Or OdpovezenoNaMikrofon Or (docestiny = True And CheckBox2.Checked = True)) Then
                                For j As Integer = 1 To 1000
                                    Application.DoEvents()
                                    Application.DoEvents()
                                    Application.DoEvents()
                                    Application.DoEvents()
                                    Application.DoEvents()
                                Next
                                If collection1.Count > 0 Then
                                    ' A spoken answer is used once. Its flag is cleared and the
                                    ' current AktivniThread is remembered, so a repeated pass with
                                    ' the same AktivniThread leaves the bank untouched and does
                                    ' not click a second set of words.
                                    Dim smazatNahodneTlacitka As Boolean = True
                                    If OdpovezenoNaMikrofon = True Then
                                        OdpovezenoNaMikrofon = False
                                        OdpovezenoNaMikrofonThread = AktivniThread
                                    Else
                                        If AktivniThread = OdpovezenoNaMikrofonThread Then smazatNahodneTlacitka = False
                                    End If
                                    If smazatNahodneTlacitka Then
                                        Dim slovaBankaText As List(Of String) = New List(Of String)
                                        Dim slovaBankaIndex As New List(Of Integer)
                                        ' Button labels are read once, lower-cased and stripped of
                                        ' dots, for the matching pass. The clicking pass re-reads
                                        ' them from the elements.
                                        For Each slovickoBanka As IWebElement In collection1
                                            slovaBankaText.Add(slovickoBanka.Text.ToLower.Replace(".", ""))
                                        Next
                                        Dim TlacitkoBankaNenalezeno As Boolean = False
                                        For k As Integer = 1 To 12
                                            For Each nalezenaOdpoved As String In Nalezeno
                                                If Ladeni = True Then
                                                    RichTextBox1.AppendText(nalezenaOdpoved & vbCrLf)
                                                    RichTextBox1.ScrollToCaret()
                                                End If
                                                Dim odpovedSlova() As String
                                                Select Case k
                                                    Case 1
                                                        odpovedSlova = nalezenaOdpoved.ToLower.Replace("?", "").Replace("!", "").Replace(".", "").Replace(",", "").Replace("-", " ").Replace(":", "").Trim.Split(" ")
                                                    Case 2
                                                        odpovedSlova = nalezenaOdpoved.ToLower.Replace("?", "").Replace("!", "").Replace(".", "").Replace(",", "").Replace("-", " ").Replace(":", "").Replace("n't", " n't").Trim.Split(" ")
                                                    Case 3
                                                        odpovedSlova = nalezenaOdpoved.ToLower.Replace("?", "").Replace("!", "").Replace(".", "").Replace(",", "").Replace("-", " ").Replace(":", "").Replace("'s", " 's").Trim.Split(" ")
                                                    Case 4
                                                        odpovedSlova = nalezenaOdpoved.ToLower.Replace("?", "").Replace("!", "").Replace(".", "").Replace(",", "").Replace("-", " ").Replace(":", "").Replace("o'clock", "o 'clock").Trim.Split(" ")
                                                    Case 5
                                                        odpovedSlova = nalezenaOdpoved.ToLower.Replace("?", "").Replace("!", "").Replace(".", "").Replace(",", "").Replace("-", " ").Replace(":", "").Replace("n't", " n't").Replace("o'clock", "o 'clock").Trim.Split(" ")
                                                    Case 6
                                                        odpovedSlova = nalezenaOdpoved.ToLower.Replace("?", "").Replace("!", "").Replace(".", "").Replace(",", "").Replace(":", "").Trim.Split(" ")
                                                    Case 7
                                                        odpovedSlova = nalezenaOdpoved.ToLower.Replace("?", "").Replace("!", "").Replace(".", "").Replace(",", "").Replace(":", "").Replace("n't", " n't").Trim.Split(" ")
                                                    Case 8
                                                        odpovedSlova = nalezenaOdpoved.ToLower.Replace("?", "").Replace("!", "").Replace(".", "").Replace(",", "").Replace(":", "").Replace("'s", " 's").Trim.Split(" ")
                                                    Case 9
                                                        odpovedSlova = nalezenaOdpoved.ToLower.Replace("?", "").Replace("!", "").Replace(".", "").Replace(",", "").Replace(":", "").Replace("o'clock", "o 'clock").Trim.Split(" ")
                                                    Case 10
                                                        odpovedSlova = nalezenaOdpoved.ToLower.Replace("?", "").Replace("!", "").Replace(".", "").Replace(",", "").Replace(":", "").Replace("n't", " n't").Replace("o'clock", "o 'clock").Trim.Split(" ")
                                                    Case 11
                                                        odpovedSlova = nalezenaOdpoved.ToLower.Replace("?", "").Replace("!", "").Replace(".", "").Replace(",", "").Replace("-", " ").Replace(":", "").Replace("let's", "let 's").Trim.Split(" ")
                                                    Case 12
                                                        odpovedSlova = nalezenaOdpoved.ToLower.Replace("?", "").Replace("!", "").Replace(".", "").Replace(",", "").Replace("-", " ").Replace(":", "").Replace("'re", " 're").Trim.Split(" ")
                                                End Select
                                                TlacitkoBankaNenalezeno = False
                                                slovaBankaIndex.Clear()
                                                ' Every answer word must claim a different button
                                                ' with exactly the same label, so repeated words
                                                ' need repeated buttons. "the cat and the dog" needs
                                                ' two "the" buttons. A single missing word rejects
                                                ' the candidate.
                                                For Each slovickoOdpoved As String In odpovedSlova
                                                    Dim NenalezenoStr As Boolean = False
                                                    For j As Integer = 0 To slovaBankaText.Count - 1
                                                        If slovickoOdpoved = slovaBankaText(j) And slovaBankaIndex.Contains(j) = False Then
                                                            slovaBankaIndex.Add(j)
                                                            NenalezenoStr = True
                                                            Exit For
                                                        End If
                                                    Next
                                                    If NenalezenoStr = False Then
                                                        TlacitkoBankaNenalezeno = True
                                                        Exit For
                                                    End If
                                                Next
                                                ' Only after a full match are the buttons clicked,
                                                ' in answer order. Each button is used at most once
                                                ' and a short DoEvents pause follows each click.
                                                If TlacitkoBankaNenalezeno = False Then
                                                    slovaBankaIndex.Clear()
                                                    For Each slovickoOdpoved As String In odpovedSlova
                                                        For j As Integer = 0 To collection1.Count - 1
                                                            If slovickoOdpoved = collection1(j).Text.ToLower.Replace(".", "") And slovaBankaIndex.Contains(j) = False Then
                                                                driver.ExecuteJavaScript("arguments[0].click();", collection1(j))
                                                                slovaBankaIndex.Add(j)
                                                                For jj As Integer = 1 To 200
                                                                    Application.DoEvents()
                                                                    Application.DoEvents()
                                                                    Application.DoEvents()
                                                                    Application.DoEvents()
                                                                Next
                                                                Exit For
                                                            End If
                                                        Next
                                                    Next
                                                    ' In auto modes the clicked candidate becomes the
                                                    ' answer and the click time is recorded. A spoken
                                                    ' answer keeps the sentence heard by the microphone,
                                                    ' and full autocontinue starts Timer9.
                                                    If Brutus Or HledejNonstop Or (docestiny = True And CheckBox2.Checked = True) Then
                                                        odpoved = nalezenaOdpoved
                                                        vyplneno = True
                                                        PosledniAuto = Now
                                                    Else
                                                        odpoved = OdpovezenoNaMikrofonVeta
                                                        If AutocontinueFull = True Then Timer9.Start()
                                                    End If
                                                    Exit For
                                                End If
                                            Next
                                            ' Once any candidate fits under a tokenization, no
                                            ' later variant is tried.
                                            If TlacitkoBankaNenalezeno = False Then
                                                Exit For
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            RichTextBox1.AppendText("Selhalo oklikávání slovíček. " & ex.Message & vbCrLf)
                        End Try
                        ' Typed path: used only when nothing was filled and no answer is known.
                        If vyplneno = False And odpoved = "" Then
                            If BankaSlov = False Then
                                collection1 = driver.FindElements(By.CssSelector(TextovePoleSOdpovedi))
                                For j As Integer = 1 To 1000
                                    Application.DoEvents()
                                    If collection1.Count > 0 Then Exit For
                                Next
                                For j As Integer = 1 To 10000
                                    Application.DoEvents()
                                Next
                                If collection1.Count = 0 Then prvni = "" : GoTo konecSub
                                If Brutus Or HledejNonstop Or (CheckBox4.Checked = True) Or (docestiny = True And CheckBox2.Checked = True) Then
                                    If Tema = "dark" Then
                                        driver.ExecuteJavaScript("arguments[0].setAttribute(arguments[1], arguments[2]);", collection1(0), "style", "background-color: rgba(32, 47, 54, 1);")
                                    Else
                                        driver.ExecuteJavaScript("arguments[0].setAttribute(arguments[1], arguments[2]);", collection1(0), "style", "background-color: rgba(233, 248, 207, 1);")
                                    End If
                                    ' With no candidate, after a long pause, "... " is typed into
                                    ' an empty field as a placeholder.
                                    If Nalezeno(0) = "" Then
                                        For j As Integer = 1 To 40000
                                            Application.DoEvents()
                                        Next
                                        For j As Integer = 1 To 10000
                                            Application.DoEvents()
                                            If collection1.Count > 0 Then Exit For
                                        Next
                                        If collection1.Count = 0 Then prvni = "" : GoTo konecSub
                                        If collection1(0).Text.Length = 0 Then
                                            collection1(0).SendKeys("... ")
                                        End If
                                    End If
                                End If
                            End If
                            ' Dictation mode for English answers outside the auto modes. zadani is
                            ' non-empty here because of the earlier lookup condition, so taking
                            ' its last character is valid. Only ".", "?" and "!" are kept as the
                            ' expected final mark.
                            If CheckBox4.Checked = True And Not (docestiny = True Or Brutus Or HledejNonstop) Then
                                Dim posledniZnak As String = zadani.Substring(zadani.Length - 1, 1)
                                If posledniZnak = "." Or posledniZnak = "?" Or posledniZnak = "!" Then
                                    VetaZadaniZnak = posledniZnak
                                Else
                                    VetaZadaniZnak = ""
                                End If
                                If Nalezeno(0) <> "" Then
                                    ReDim SlovaNalezeno(Nalezeno.Count - 1)
                                    ' The per-candidate word tables have a fixed second bound of
                                    ' 50, which covers word indexes 0 to 50.
                                    ReDim SlovaDuplicita(Nalezeno.Count - 1, 50)
                                    ReDim NalezenoRep(Nalezeno.Count - 1)
                                    ReDim pole(Nalezeno.Count - 1, 50)
                                    ReDim tolerancePocet(Nalezeno.Count - 1)
                                    For m As Integer = 0 To Nalezeno.Count - 1
                                        NalezenoRep(m) = " " & Nalezeno(m) & " "
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " are not ", " aren't ", RegexOptions.IgnoreCase)
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " cannot ", " can't ", RegexOptions.IgnoreCase)
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " could not ", " couldn't ", RegexOptions.IgnoreCase)
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " did not ", " didn't ", RegexOptions.IgnoreCase)
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " does not ", " doesn't ", RegexOptions.IgnoreCase)
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " do not ", " don't ", RegexOptions.IgnoreCase)
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " had not ", " hadn't ", RegexOptions.IgnoreCase)
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " has not ", " hasn't ", RegexOptions.IgnoreCase)
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " have not ", " haven't ", RegexOptions.IgnoreCase)
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " should not ", " shouldn't ", RegexOptions.IgnoreCase)
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " was not ", " wasn't ", RegexOptions.IgnoreCase)
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " were not ", " weren't ", RegexOptions.IgnoreCase)
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " will not ", " won't ", RegexOptions.IgnoreCase)
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " would not ", " wouldn't ", RegexOptions.IgnoreCase)
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " is not ", " isn't ", RegexOptions.IgnoreCase)
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " he will ", " he'll ", RegexOptions.IgnoreCase)
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " I will ", " I'll ", RegexOptions.IgnoreCase)
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " it will ", " it'll ", RegexOptions.IgnoreCase)
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " she will ", " she'll ", RegexOptions.IgnoreCase)
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " they will ", " they'll ", RegexOptions.IgnoreCase)
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " we will ", " we'll ", RegexOptions.IgnoreCase)
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " you will ", " you'll ", RegexOptions.IgnoreCase)
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " it is ", " it's ", RegexOptions.IgnoreCase)
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " that is ", " that's ", RegexOptions.IgnoreCase)
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " there is ", " there's ", RegexOptions.IgnoreCase)
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " what is ", " what's ", RegexOptions.IgnoreCase)
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " where is ", " where's ", RegexOptions.IgnoreCase)
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " who is ", " who's ", RegexOptions.IgnoreCase)
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " I am ", " I'm ", RegexOptions.IgnoreCase)
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " I have ", " I've ", RegexOptions.IgnoreCase)
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " we are ", " we're ", RegexOptions.IgnoreCase)
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " you are ", " you're ", RegexOptions.IgnoreCase)
                                        NalezenoRep(m) = System.Text.RegularExpressions.Regex.Replace(NalezenoRep(m), " let us ", " let's ", RegexOptions.IgnoreCase)
                                        ' A split "'re n't" from earlier tokens is rejoined.
                                        ' Hyphens become spaces and quotes are removed, after
                                        ' which three hyphenated phrases are restored.
                                        NalezenoRep(m) = NalezenoRep(m).Replace("'re n't ", " aren't ")
                                        NalezenoRep(m) = NalezenoRep(m).Replace("-", " ")
                                        NalezenoRep(m) = NalezenoRep(m).Replace("""", "")
                                        NalezenoRep(m) = NalezenoRep(m).Replace("right of way", "right-of-way")
                                        NalezenoRep(m) = NalezenoRep(m).Replace("sixteen year old", "sixteen-year-old")
                                        NalezenoRep(m) = NalezenoRep(m).Replace("four hundred year old", "four-hundred-year-old")
                                        NalezenoRep(m) = NalezenoRep(m).Trim
                                        SlovaNalezeno(m) = NalezenoRep(m).Split(" ")
                                        ' SlovaDuplicita(m, k) is True when word k appears
                                        ' elsewhere in the same candidate, ignoring case and ?!.
                                        ' characters.
                                        For k As Integer = 0 To SlovaNalezeno(m).Length - 1
                                            Dim pomocneSlovo As String = SlovaNalezeno(m)(k).ToLower.Replace("?", "").Replace("!", "").Replace(".", "").Trim
                                            SlovaDuplicita(m, k) = False
                                            For l As Integer = 0 To SlovaNalezeno(m).Length - 1
                                                If k <> l Then
                                                    If pomocneSlovo = SlovaNalezeno(m)(l).ToLower.Replace("?", "").Replace("!", "").Replace(".", "").Trim Then
                                                        SlovaDuplicita(m, k) = True
                                                        Exit For
                                                    End If
                                                End If
                                            Next
                                        Next
                                        If Ladeni = True Then
                                            RichTextBox1.AppendText(NalezenoRep(m) & vbCrLf)
                                            For Each slovo As String In SlovaNalezeno(m)
                                                RichTextBox1.AppendText(slovo & " ")
                                            Next
                                            RichTextBox1.AppendText(vbCrLf)
                                        End If
                                    Next
                                    If Ladeni = True Then
                                        RichTextBox1.AppendText(vbCrLf)
                                        RichTextBox1.ScrollToCaret()
                                    End If
                                End If
                                If collection1.Count = 0 Then prvni = "" : GoTo konecSub
                                ' The field is cleared twice with select-all and delete, then the
                                ' dictation transfer state is reset and Prenos is set to True.
                                If BankaSlov = False Then
                                    collection1(0).SendKeys(Keys.End + Keys.Shift + Keys.Home)
                                    collection1(0).SendKeys(Keys.Delete)
                                    collection1(0).SendKeys(Keys.End + Keys.Shift + Keys.Home)
                                    collection1(0).SendKeys(Keys.Delete)
                                End If
                                PosledniPreneseno = ""
                                Vybrano = 0
                                OdpovezenoNaMikrofon = False
                                Prenos = True
                            End If
                            ' Auto-typing of the first candidate into the typed-answer field.
                            ' Select-all before sending makes the text replace anything left in
                            ' the field.
                            If Nalezeno(0) <> "" And BankaSlov = False And (Brutus Or HledejNonstop Or (docestiny = True And CheckBox2.Checked = True)) Then
                                For j As Integer = 1 To 10000
                                    Application.DoEvents()
                                Next
                                If collection1.Count = 0 Then prvni = "" : GoTo konecSub
                                collection1(0).SendKeys(Keys.End + Keys.Shift + Keys.Home)
                                collection1(0).SendKeys(Keys.Delete)
                                collection1(0).SendKeys(Keys.End + Keys.Shift + Keys.Home)
                                collection1(0).SendKeys(Nalezeno(0))
                                vyplneno = True
                            End If
                        End If
                    End If
                Catch ex As Exception
                    prvni = ""
                    If Ladeni = True Then
                        RichTextBox1.AppendText("Selhalo vyplňování teček nebo odpověďi. " & vbCrLf)
                        RichTextBox1.AppendText(ex.Message & vbCrLf)
                        RichTextBox1.AppendText(dovednostFiltr.LessonId & vbCrLf)
                        RichTextBox1.AppendText(typ & vbCrLf)
                        RichTextBox1.AppendText(zadani & vbCrLf)
                        RichTextBox1.AppendText(odpoved & vbCrLf)
                        If Nalezeno.Count > 0 Then
                            RichTextBox1.AppendText((Nalezeno(0)) & vbCrLf)
                        Else
                            RichTextBox1.AppendText("NIC NENALEZENO" & vbCrLf)
                        End If
                        RichTextBox1.AppendText(AktivniThread & vbCrLf)
                        RichTextBox1.AppendText(mujThread & vbCrLf & vbCrLf)
                    Else
                        If ex.Message.Contains("is not reachable by keyboard") = False And ex.Message.Contains("is not clickable") = False And ex.Message.Contains("is no longer attached") = False Then
                            RichTextBox1.AppendText(vbCrLf & "Byl detekován neidentifikovaný objekt. Pravděpodobně došlo ke změně na straně Duolinga. Možná pomůže restartování programu. " & vbCrLf & vbCrLf)
                        End If
                    End If
                    RichTextBox1.ScrollToCaret()
                End Try
            End If
            Primary()
            If mujThread <> AktivniThread Then GoTo konecSub
            ' When nothing was filled in dictation mode, the answer buttons or the word bank are
            ' switched to voice clicking for the listed Czech titles. The dictation text is
            ' cleared first.
            If vyplneno = False And CheckBox4.Checked = True Then
                If typ = "Přečtěte si a odpovězte" Or typ = "Dokončete rozhovor" Or typ = "Doplňte chybějící údaj" Or typ = "Doplňte chybějící údaje" Or typ = "Vyberte správný význam" Or typ = "Vyberte chybějící slovo:" Or typ = "Doplňte chybějící slovo" Or typ = "Doplňte chybějící slova" Then
                    If (driver.FindElements(By.CssSelector(TlacitkaOdpovedi)).Count > 0) Then
                        PosledniSlovickaCounter = 0
                        Timer5.Stop()
                        PosledniPreneseno = ""
                        TextBox3.Text = ""
                        TextBox4.Text = ""
                        VymazDiktat()
                        Timer5.Start()
                        OklikejOdpovediHlas = True
                    End If
                End If
                If typ = "Doplňte chybějící údaj" Or typ = "Doplňte chybějící údaje" Or typ = "Doplňte chybějící slovo" Or typ = "Doplňte chybějící slova" Or typ = "Vyberte chybějící slovo:" Then
                    If (driver.FindElements(By.CssSelector(BankaSlovOblast)).Count > 0) Then
                        PosledniSlovickaCounter = 0
                        Timer5.Stop()
                        PosledniPreneseno = ""
                        TextBox3.Text = ""
                        TextBox4.Text = ""
                        VymazDiktat()
                        Timer5.Start()
                        OklikejBankuHlas = True
                    End If
                End If
            End If
            ' Ranking of stored alternatives against the typed answer. This runs only for typed
            ' exercises that have an answer and at least one candidate.
            If pocetTlacitek = 2 And typ <> "" And zadani <> "" And odpoved <> "" And Nalezeno(0) <> "" Then
                collection1 = driver.FindElements(By.CssSelector(TextovePoleSOdpovedi))
                If collection1.Count > 0 Then
                    Alternativy.Add(collection1(0).Text.Trim)
                    ' A multi-line answer box is not ranked. Candidates equal to the typed text or
                    ' to the shown answer, after removing ?!., characters, are skipped.
                    If Alternativy(0).Contains(vbCrLf) = False Then
                        For j As Integer = 0 To Nalezeno.Count - 1
                            pomocny = Nalezeno(j).ToLower.Replace("?", "").Replace("!", "").Replace(".", "").Replace(",", "")
                            If pomocny <> "" AndAlso
                            pomocny <> Alternativy(0).ToLower.Replace("?", "").Replace("!", "").Replace(".", "").Replace(",", "") AndAlso
                            pomocny <> odpoved.ToLower.Replace("?", "").Replace("!", "").Replace(".", "").Replace(",", "") Then
                                Alternativy.Add(Nalezeno(j))
                            End If
                        Next
                        ReDim odpovedAlMax(Alternativy.Count)
                        ' Words are compared after removing ?!., and splitting on spaces, hyphens
                        ' and apostrophes. A one-point start is given when exactly one side
                        ' contains an apostrophe.
                        SlovaOdpoved = Alternativy(0).ToLower.Replace("?", "").Replace("!", "").Replace(".", "").Replace(",", "").Replace("-", " ").Replace("'", " ").Split(" ").ToList
                        For j As Integer = 1 To Alternativy.Count - 1
                            odpovedAlMax(j) = 0
                            If Alternativy(0).Contains("'") = True And Alternativy(j).Contains("'") = False Then odpovedAlMax(j) = 1
                            If Alternativy(0).Contains("'") = False And Alternativy(j).Contains("'") = True Then odpovedAlMax(j) = 1
                            SlovaAlternativa = Alternativy(j).ToLower.Replace("?", "").Replace("!", "").Replace(".", "").Replace(",", "").Replace("-", " ").Replace("'", " ").Split(" ").ToList
                            For k As Integer = 0 To SlovaOdpoved.Count - 1
                                Dim existuje As Boolean = False
                                Dim mezera1 As Integer = 0
                                Dim mezera2 As Integer = 0
                                For l As Integer = 0 To SlovaAlternativa.Count - 1
                                    If (SlovaOdpoved(k) = (SlovaAlternativa(l))) Then
                                        existuje = True
                                        odpovedAlMax(j) = odpovedAlMax(j) + 1
                                        If (SlovaOdpoved(k).Length > 3) Then odpovedAlMax(j) = odpovedAlMax(j) + 1
                                        If (k = l) Or (SlovaOdpoved.Count - 1 - k = SlovaAlternativa.Count - 1 - l) Then odpovedAlMax(j) = odpovedAlMax(j) + 1
                                        If (k = l + mezera1) Or (SlovaOdpoved.Count - 1 - k = SlovaAlternativa.Count - 1 - l + mezera2) Then odpovedAlMax(j) = odpovedAlMax(j) + 1
                                        mezera1 = k - l
                                        mezera2 = (SlovaOdpoved.Count - 1 - k) - (SlovaAlternativa.Count - 1 - l)
                                    End If
                                Next
                                If existuje = False Then
                                    odpovedAlMax(j) = odpovedAlMax(j) - 1
                                End If
                            Next
                            For l As Integer = 0 To SlovaAlternativa.Count - 1
                                Dim existuje As Boolean = False
                                Dim mezera1 As Integer = 0
                                Dim mezera2 As Integer = 0
                                For k As Integer = 0 To SlovaOdpoved.Count - 1
                                    If (SlovaAlternativa(l) = (SlovaOdpoved(k))) Then
                                        existuje = True
                                        odpovedAlMax(j) = odpovedAlMax(j) + 1
                                        If (SlovaAlternativa(l).Length > 3) Then odpovedAlMax(j) = odpovedAlMax(j) + 1
                                        If (l = k) Or (SlovaAlternativa.Count - 1 - l = SlovaOdpoved.Count - 1 - k) Then odpovedAlMax(j) = odpovedAlMax(j) + 1
                                        If (l = k + mezera1) Or (SlovaAlternativa.Count - 1 - l = SlovaOdpoved.Count - 1 - k + mezera2) Then odpovedAlMax(j) = odpovedAlMax(j) + 1
                                        mezera1 = l - k
                                        mezera2 = (SlovaAlternativa.Count - 1 - l) - (SlovaOdpoved.Count - 1 - k)
                                    End If
                                Next
                                If existuje = False Then
                                    odpovedAlMax(j) = odpovedAlMax(j) - 1
                                End If
                            Next
                        Next
                        ' Bubble sort by score, descending, over indexes 1 and up. Index 0, the
                        ' typed text, stays first.
                        For k As Integer = 1 To Alternativy.Count - 1
                            For j As Integer = 1 To Alternativy.Count - 2
                                If odpovedAlMax(j) < odpovedAlMax(j + 1) Then
                                    cislo = odpovedAlMax(j)
                                    odpovedAlMax(j) = odpovedAlMax(j + 1)
                                    odpovedAlMax(j + 1) = cislo
                                    pomocny = Alternativy(j)
                                    Alternativy(j) = Alternativy(j + 1)
                                    Alternativy(j + 1) = pomocny
                                End If
                            Next
                        Next
                    End If
                End If
            End If
            ' When autocontinue is on but nothing was filled, a recent auto action older than 5 or
            ' 7 seconds (depending on the reading setting) is moved back to a fixed old date, but
            ' only if Hlaseno has run down to 0 or below. Hlaseno is then set to 2.
            If vyplneno = False And Autocontinue = True Then
                Dim sekundyAuto As Integer
                If ComboBox2.SelectedItem = "Nečíst zadání" Then
                    sekundyAuto = 5
                Else
                    sekundyAuto = 7
                End If
                If DateDiff(DateInterval.Second, PosledniAuto, Now) < sekundyAuto And Hlaseno <= 0 Then PosledniAuto = CDate("2020-01-01")
                Hlaseno = 2
            End If
            ' Leading dots and the "meaning" labels are removed from all three texts before
            ' direction detection and storing.
            odpoved = odpoved.TrimStart("."c).Trim
            odpoved = odpoved.Replace(vbCrLf, "").Replace("Význam:", "").Replace("Meaning:", "").Trim
            zadani = zadani.Replace(vbCrLf, "").Replace("Význam:", "").Replace("Meaning:", "").Trim
            odpovedAl = odpovedAl.Replace(vbCrLf, "").Replace("Význam:", "").Replace("Meaning:", "").Trim
            ' Direction is taken from the title's language: Czech titles give "CJ->AJ" and English
            ' titles give "AJ->CJ". When the direction changes, NactiDovednosti is called.
            Select Case typ
                Case "Napište v češtině", "Napište česky", "Napište v angličtině", "Napište anglicky", "Napište, co slyšíte", "Vyberte správný význam", "Vyberte chybějící slovo:", "Doplňte chybějící slovo", "Doplňte chybějící údaj", "Napište chybějící slovo", "Vyberte slovo pro", "Řekněte tuto větu", "Seřaďte slova, která slyšíte", "Vyberte slova, která slyšíte", "Poslouchejte a vyberte chybějící slovo", "Dokončete větu"
                    kurz = "CJ->AJ"
                Case "Write this in Czech", "Write this in English", "Type what you hear", "Choose the correct meaning", "Select the correct meaning", "Select the missing word", "Fill in the blank", "Translate", "Select the word for", "Write ""the violin"" in Czech", "Type the missing word", "Speak this sentence", "Tap what you hear"
                    kurz = "AJ->CJ"
            End Select
            If kurz <> "" And AktivniKurz <> kurz Then
                AktivniKurz = kurz
                NactiDovednosti()
            End If
            Dim zapisOdpoved As String = ""
            Dim zapisZadani As String = ""
            Dim zapisAlternativaAnglicky As String = ""
            Dim zapisAlternativaCesky As String = ""
            ' The first letter of the alternative is capitalized. Strings of one character are
            ' left as they are.
            If odpovedAl.Length > 1 Then odpovedAl = odpovedAl.Substring(0, 1).ToUpper & odpovedAl.Substring(1)
            ' Prompt and answer are sorted into the store's two columns. zapisZadani goes to Cesky
            ' and zapisOdpoved to Anglicky. In the second group the page prompt is the English
            ' side, and the alternative goes to whichever side the answer language is.
            Select Case typ
                Case "Napište v angličtině", "Napište anglicky", "Write this in English", "Napište, co slyšíte", "Vyberte správný význam", "Vyberte chybějící slovo:", "Doplňte chybějící slovo", "Doplňte chybějící údaj", "Select the missing word", "Fill in the blank", "Napište chybějící slovo", "Vyberte slovo pro", "Seřaďte slova, která slyšíte", "Vyberte slova, která slyšíte", "Speak this sentence", "Dokončete větu"
                    zapisZadani = zadani
                    zapisOdpoved = odpoved
                    zapisAlternativaAnglicky = odpovedAl
                Case "Napište v češtině", "Napište česky", "Write this in Czech", "Type what you hear", "Choose the correct meaning", "Select the correct meaning", "Translate", "Select the word for", "Write ""the violin"" in Czech", "Type the missing word", "Tap what you hear", "Řekněte tuto větu", "Poslouchejte a vyberte chybějící slovo"
                    zapisOdpoved = zadani
                    zapisZadani = odpoved
                    zapisAlternativaCesky = odpovedAl
            End Select
            Application.DoEvents()
            ' When prepinat is set, the reading mode follows the direction: delayed reading for
            ' "CJ->AJ", immediate reading for "AJ->CJ". Each switch happens only once per
            ' direction change.
            If prepinat = True Then
                If kurz = "CJ->AJ" And HlasZadaniZpozden = False Then
                    ComboBox2.SelectedItem = "Se zpožděním"
                    HlasZadaniZapnut = False
                    HlasZadaniZpozden = True
                End If
                If kurz = "AJ->CJ" And HlasZadaniZapnut = False Then
                    ComboBox2.SelectedItem = "Číst zadání"
                    HlasZadaniZapnut = True
                    HlasZadaniZpozden = False
                End If
            End If
            ' Contains("") is always True, so an empty previous prompt would block reading. The
            ' placeholder prevents that on the first pass.
            If VetaZadaniMinule = "" Then VetaZadaniMinule = "aaa"
            ' Reading is skipped for blank and dictation titles, and in continuous search. It is
            ' also skipped when the text repeats the previous prompt, except in speaking
            ' exercises.
            If zapisOdpoved <> "" And typ <> "Select the missing word" And typ <> "Fill in the blank" And typ <> "Napište, co slyšíte" And (zapisOdpoved.Contains(VetaZadaniMinule) = False Or typ = "Řekněte tuto větu" Or typ = "Speak this sentence") And (HledejNonstop = False) Then
                precti = zapisOdpoved
                If ComboBox2.SelectedItem.ToString = "Číst zadání" Or (odpoved <> "" And (zapisOdpoved = odpoved Or typ = "Řekněte tuto větu" Or typ = "Speak this sentence") And typ <> "Choose the correct meaning" And typ <> "Select the correct meaning" And typ <> "Type the missing word") Then
                    Mluvi = True
                    Timer3.Start()
                ElseIf ComboBox2.SelectedItem.ToString = "Se zpožděním" Then
                    ' The delay grows with length: 40 ms per character minus 500 with a comma, or
                    ' minus 800 without, and never below 10. Example: "Hello, how are you doing
                    ' today?" has 31 characters, giving 740 ms.
                    Dim zpozdeni As Integer = 0
                    If precti.Contains(",") Then
                        zpozdeni = precti.Length * 40 - 500
                    Else
                        zpozdeni = precti.Length * 40 - 800
                    End If
                    If zpozdeni < 10 Then zpozdeni = 10
                    Timer4.Interval = zpozdeni
                    Mluvi = True
                    Timer4.Start()
                End If
            End If
            VetaZadaniMinule = zadani
            ' In continuous search, a prompt containing the target, with ?!. removed, is announced
            ' instead of continuing. Otherwise a filled exercise is submitted through
            ' ZkontrolujAPokracuj and Hlaseno is counted down.
            If HledejNonstop = True And zadani.ToLower.Contains(HledejVetu.ToLower.Replace("?", "").Replace("!", "").Replace(".", "").Trim) Then
                precti = "Wow! I have found it!"
                Mluvi = True
                Timer3.Start()
            Else
                If vyplneno = True And (HledejNonstop = True Or Autocontinue = True) Then
                    ZkontrolujAPokracuj(True)
                    PosledniAuto = Now
                    Hlaseno -= 1
                End If
            End If
            ' Speaking exercises in full autocontinue use the last-input tick. If continue was
            ' already shown, the pass continues only when there has been no keyboard or mouse
            ' input since the recorded tick. Otherwise it records the current tick and starts
            ' Timer11. cbSize must be set before each GetLastInputInfo call.
            If AutocontinueFull = True AndAlso (typ = "Řekněte tuto větu" Or typ = "Speak this sentence") Then
                If zachycenoZmacknutiVsuvu = True Then
                    lastInputInf.cbSize = Marshal.SizeOf(lastInputInf)
                    If GetLastInputInfo(lastInputInf) AndAlso PosledniAkce = lastInputInf.dwTime Then
                        ZkontrolujAPokracuj(True)
                    End If
                Else
                    lastInputInf.cbSize = Marshal.SizeOf(lastInputInf)
                    If GetLastInputInfo(lastInputInf) Then
                        PosledniAkce = lastInputInf.dwTime
                    End If
                    Timer11.Start()
                End If
            End If
            ' An empty side is filled with a marked placeholder that carries the raw text, so a
            ' stored row never has a blank column.
            If zapisOdpoved = "" Then zapisOdpoved = "######### Odpoved: " & odpoved
            If zapisZadani = "" Then zapisZadani = "######### Zadani: " & zadani

            ' One specific blank pair is never stored.
            If typ <> "" And zadani <> "" And odpoved <> "" And Not (zapisOdpoved = "am" And zapisZadani = "I ___ bread.") Then
                Try
                    ' An alternative counts as new only if it is non-empty and, after removing
                    ' ?!., characters and collapsing spaces, is not already among the candidates.
                    ' The window title then counts it using Czech plural forms for 1, for 2 to 4,
                    ' and for 5 or more.
                    If odpovedAl.Length > 0 Then
                        pomocny = System.Text.RegularExpressions.Regex.Replace(odpovedAl.ToLower.Replace("?", "").Replace("!", "").Replace(".", "").Replace(",", "").Trim, "\s+", " ")
                        For Each slovoNalezeno As String In Nalezeno
                            If pomocny = (slovoNalezeno.ToLower.Replace("?", "").Replace("!", "").Replace(".", "").Replace(",", "").Trim) Then overenoSoucasteVety = False
                        Next
                    Else
                        overenoSoucasteVety = False
                    End If
                    If overenoSoucasteVety = True Then
                        PridanoVet += 1
                        pomocnaZadani = "(přidáno)"
                        Dim osloveni2 As String = ""
                        If osloveni = " " Then
                            osloveni2 = "DuoBooster - "
                        Else
                            osloveni2 = "DuoBooster -" & osloveni & "- "
                        End If
                        If PridanoVet = 1 Then Text = osloveni2 & "Nalezena " & PridanoVet & " alternativa."
                        If PridanoVet > 1 And PridanoVet < 5 Then Text = osloveni2 & "Nalezeny " & PridanoVet & " alternativy."
                        If PridanoVet >= 5 And PridanoVet < 10 Then Text = osloveni2 & "Nalezeno " & PridanoVet & " alternativ. Výborně!"
                        If PridanoVet >= 10 Then Text = osloveni2 & "Nalezeno " & PridanoVet & " alternativ. Skvělé, jen tak dál!"
                    End If
                    RichTextBox1.AppendText(vbCrLf)
                    ' The log uses two columns when the width sirka fits the prompt, the widest
                    ' answer and 4 spaces, and half of it fits the widest answer plus 2. Example:
                    ' sirka 80 with a 20-character prompt and a 25-character answer gives two
                    ' columns at 40.
                    Dim sirkaOdpovedi As Integer = odpoved.Length
                    For Each nalezenoSlovo In Alternativy
                        If nalezenoSlovo.Length > sirkaOdpovedi Then sirkaOdpovedi = nalezenoSlovo.Length
                    Next
                    If sirka > (zadani.Length + sirkaOdpovedi + 4) And (sirka / 2) > (sirkaOdpovedi + 2) Then
                        RichTextBox1.AppendText((" " & zadani).PadRight(sirka / 2) & "  " & odpoved & vbCrLf)
                        If Alternativy.Count > 0 Then
                            If Alternativy(0) <> odpoved Then RichTextBox1.AppendText(("  Odpověď " & pomocnaZadani & ":").PadRight(sirka / 2) & "  " & Alternativy(0) & vbCrLf)
                            For i As Integer = 1 To Alternativy.Count - 1
                                RichTextBox1.AppendText(("  Alternativa " & i & " (" & odpovedAlMax(i) & "):").PadRight(sirka / 2) & "  " & Alternativy(i) & vbCrLf)
                            Next
                        End If
                    Else
                        RichTextBox1.AppendText(" " & zadani & vbCrLf & "  " & odpoved & vbCrLf)
                        If Alternativy.Count > 0 Then
                            If Alternativy(0) <> odpoved Then RichTextBox1.AppendText("  " & Alternativy(0) & " " & pomocnaZadani & vbCrLf)
                            For i As Integer = 1 To Alternativy.Count - 1
                                RichTextBox1.AppendText("  " & Alternativy(i) & vbCrLf)
                            Next
                        End If
                    End If
                    RichTextBox1.ScrollToCaret()
                    ' Dictation exercises are logged but never stored.
                    If typ = "Napište, co slyšíte" Then anoNe = False
                    If anoNe = True Then
                        ' A lesson id is kept only if the filter's predicate finds it in
                        ' Dovednosti. Misses raise NeznamaDovednost (up to 10) and hits lower it,
                        ' and above 2 everything is stored as "practice". Example: after four
                        ' misses the counter is 4, so the next hit leaves it at 3 and still stores
                        ' "practice".
                        If dovednostFiltr.LessonId <> "practice" Then
                            Dim vysledek As Object() = Dovednosti.Find(AddressOf dovednostFiltr.MatchesLessonUrl)
                            If IsNothing(vysledek) = True Then
                                dovednostFiltr.LessonId = "practice"
                                If NeznamaDovednost < 10 Then NeznamaDovednost += 1
                            Else
                                If NeznamaDovednost > 0 Then NeznamaDovednost -= 1
                            End If
                            If NeznamaDovednost > 2 Then
                                dovednostFiltr.LessonId = "practice"
                            End If
                        End If
                        ' Cas is stored with milliseconds and matches the pattern lookups use to
                        ' map rows from lower back to table. The hundredths-precision stamp is
                        ' used only to wait for the clock to advance.
                        Dim timestampMilis As String = String.Format("{0:dd.MM.yyyy HH:mm:ss.fff tt}", Now)
                        Dim timestamp As String = String.Format("{0:dd.MM.yyyy HH:mm:ss.ff}", Now)
                        ' Each pair goes into table as typed and into lower in lower case, with
                        ' the same Cas, so a lookup hit in lower can always find its original-case
                        ' row.
                        row = table.NewRow()
                        row("Cas") = timestampMilis
                        row("Overeno") = overeno
                        row("Kurz") = kurz
                        row("Dovednost") = dovednostFiltr.LessonId
                        row("Typ") = typ
                        row("Anglicky") = zapisOdpoved.Replace(";", ",")
                        row("Cesky") = zapisZadani.Replace(";", ",")
                        table.Rows.Add(row)
                        row = lower.NewRow()
                        row("Cas") = timestampMilis
                        row("Overeno") = overeno
                        row("Kurz") = kurz
                        row("Dovednost") = dovednostFiltr.LessonId
                        row("Typ") = typ
                        row("Anglicky") = zapisOdpoved.Replace(";", ",").ToLower
                        row("Cesky") = zapisZadani.Replace(";", ",").ToLower
                        lower.Rows.Add(row)
                        ZpracovanoVet += 1
                        If zapisAlternativaAnglicky <> "" Then
                            ' The loop spins until the hundredths stamp changes, so the
                            ' alternative's Cas differs from the main row's. Alternatives are
                            ' stored with Overeno 0.
                            Do Until timestamp <> String.Format("{0:dd.MM.yyyy HH:mm:ss.ff}", Now)
                                Application.DoEvents()
                                Application.DoEvents()
                                Application.DoEvents()
                            Loop
                            timestampMilis = String.Format("{0:dd.MM.yyyy HH:mm:ss.fff tt}", Now)
                            row = table.NewRow()
                            row("Cas") = timestampMilis
                            row("Overeno") = 0
                            row("Kurz") = kurz
                            row("Dovednost") = dovednostFiltr.LessonId
                            row("Typ") = typ
                            row("Anglicky") = zapisAlternativaAnglicky.Replace(";", ",")
                            row("Cesky") = zapisZadani.Replace(";", ",")
                            table.Rows.Add(row)
                            row = lower.NewRow()
                            row("Cas") = timestampMilis
                            row("Overeno") = 0
                            row("Kurz") = kurz
                            row("Dovednost") = dovednostFiltr.LessonId
                            row("Typ") = typ
                            row("Anglicky") = zapisAlternativaAnglicky.Replace(";", ",").ToLower
                            row("Cesky") = zapisZadani.Replace(";", ",").ToLower
                            lower.Rows.Add(row)
                            ZpracovanoVet += 1
                        End If
                        ' A Czech alternative is stored against the English answer under the same
                        ' timing rule.
                        If zapisAlternativaCesky <> "" Then
                            Do Until timestamp <> String.Format("{0:dd.MM.yyyy HH:mm:ss.ff}", Now)
                                Application.DoEvents()
                                Application.DoEvents()
                                Application.DoEvents()
                            Loop
                            timestampMilis = String.Format("{0:dd.MM.yyyy HH:mm:ss.fff tt}", Now)
                            row = table.NewRow()
                            row("Cas") = timestampMilis
                            row("Overeno") = 0
                            row("Kurz") = kurz
                            row("Dovednost") = dovednostFiltr.LessonId
                            row("Typ") = typ
                            row("Anglicky") = zapisOdpoved.Replace(";", ",")
                            row("Cesky") = zapisAlternativaCesky.Replace(";", ",")
                            table.Rows.Add(row)
                            row = lower.NewRow()
                            row("Cas") = timestampMilis
                            row("Overeno") = 0
                            row("Kurz") = kurz
                            row("Dovednost") = dovednostFiltr.LessonId
                            row("Typ") = typ
                            row("Anglicky") = zapisOdpoved.Replace(";", ",").ToLower
                            row("Cesky") = zapisAlternativaCesky.Replace(";", ",").ToLower
                            lower.Rows.Add(row)
                            ZpracovanoVet += 1
                        End If
                    End If
                Catch ex As Exception
                    RichTextBox1.AppendText("Selhalo přidání věty do databáze." & vbCrLf)
                    RichTextBox1.AppendText(ex.Message & vbCrLf)
                    RichTextBox1.AppendText(dovednostFiltr.LessonId & vbCrLf)
                    RichTextBox1.AppendText(typ & vbCrLf)
                    RichTextBox1.AppendText(zadani & vbCrLf)
                    RichTextBox1.AppendText(odpoved & vbCrLf)
                    If Nalezeno.Count > 0 Then
                        RichTextBox1.AppendText(Nalezeno(0) & vbCrLf)
                    Else
                        RichTextBox1.AppendText("NIC NENALEZENO" & vbCrLf)
                    End If
                    RichTextBox1.AppendText(AktivniThread & vbCrLf)
                    RichTextBox1.AppendText(mujThread & vbCrLf & vbCrLf)
                    RichTextBox1.ScrollToCaret()
                End Try
            End If
            ' Set only when a pass runs through without an exception or an early bail-out.
            Zpracovano = True
        Catch ex As Exception
            ' Clearing prvni makes the next pass fail the debounce check until a new reading is
            ' stored. Stale-page and dialog errors are logged only with Ladeni on.
            prvni = ""
            If (ex.Message.Contains("or the document has been refreshed") Or ex.Message.Contains("Encountered unhandled user prompt dialog") Or ex.Message.Contains("is not reachable by keyboard") Or ex.Message.Contains("The element reference of") Or ex.Message.Contains("The element with the reference")) = False Or Ladeni = True Then
                RichTextBox1.AppendText("Selhalo načítání textů ze stránky nebo vyhledávání v databázi. " & vbCrLf)
                RichTextBox1.AppendText(ex.Message & vbCrLf)
                RichTextBox1.AppendText(dovednostFiltr.LessonId & vbCrLf)
                RichTextBox1.AppendText(typ & vbCrLf)
                RichTextBox1.AppendText(zadani & vbCrLf)
                RichTextBox1.AppendText(odpoved & vbCrLf)
                If Nalezeno.Count > 0 Then
                    RichTextBox1.AppendText(Nalezeno(0) & vbCrLf)
                Else
                    RichTextBox1.AppendText("NIC NENALEZENO" & vbCrLf)
                End If
                RichTextBox1.AppendText(AktivniThread & vbCrLf)
                RichTextBox1.AppendText(mujThread & vbCrLf & vbCrLf)
                RichTextBox1.ScrollToCaret()
            End If
        End Try
' Every path ends here. Timer1 is restarted to schedule the next scan.
konecSub:
100:    Timer1.Start()
        ' Once more than 99 sentences have been processed, UlozData(False) is called.
        If ZpracovanoVet > 99 Then
            UlozData(False)
        End If
        ' With Ladeni on, NactiDefinice is called after every pass.
        If Ladeni = True Then NactiDefinice()
    End Sub
    ''' <summary>
    ''' Watches the page for a new reading of the exercise through a signature of what Main reads:
    ''' the address, the texts of the title, prompt, solution and blank-field elements, and the
    ''' answer field only while the accepted banner is shown. The word bank, the answer field being
    ''' typed into and the banner headings are left out, so the program's own clicks and typing start
    ''' no pass. On a change, or when prvni has been cleared after a failure, it raises AktivniThread
    ''' so that a running pass gives way, and starts Timer2 for a new pass of Main; it waits until Main
    ''' starts it again.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try
            Dim stav As String = driver.ExecuteJavaScript(Of String)(
                "var t = function (s) { return Array.prototype.map.call(document.querySelectorAll(s), function (e) { return e.innerText; }).join('\n'); };" &
                "return location.href + '\n' + Array.prototype.slice.call(arguments, 2).map(t).join('\n') + '\n' + (document.querySelector(arguments[0]) ? t(arguments[1]) : '');",
                OdpovedSpravneUplne, TextovePoleSOdpovedi, NazevCviceni, ZadaniProVyberoveCviceni, ZadaniProDoplnovaniSlova, ZadaniProDoplnovaniSlova2,
                ZadaniObycejne, ZadaniObycejneStare, ZadaniObycejneStareCs, ZadaniDokonceteRozhovor, ZadaniDoplnteUdaj, ZadaniPrecteteSi,
                OdpovedSpravneAlternativa, OdpovedChybaText, TextovePoleDoplnovaci)
            If stav <> StavStranky Or prvni = "" Then
                StavStranky = stav
                AktivniThread += 1
                Timer1.Stop()
                Timer2.Start()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ' Lets the pending events run, so that a newer page state seen by Timer1 supersedes the pass.
    Private Sub Primary()
        For i As Integer = 1 To 5
            Application.DoEvents()
        Next
    End Sub
End Class
