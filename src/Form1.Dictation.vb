Imports OpenQA.Selenium
Imports OpenQA.Selenium.Firefox
Imports OpenQA.Selenium.Edge
Imports OpenQA.Selenium.IE
Imports OpenQA.Selenium.Interactions
Imports OpenQA.Selenium.Internal
Imports OpenQA.Selenium.Support.UI
Imports OpenQA.Selenium.Support.Events
Imports System.Text.RegularExpressions
Imports System.Collections.ObjectModel
Imports System.Runtime.InteropServices


Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' Polls a speech-to-text page for its live preview and final transcript, then turns the final
    ''' transcript into text for the exercise's answer field. In transfer mode the transcript is
    ''' lowercased and normalised (contractions, spellings, digits and symbols to words) and cut
    ''' into 7-character word keys. Each expected sentence in NalezenoRep is then mapped word by
    ''' word into the matrix pole, whose entries are transcript positions or the markers 777, 888
    ''' and 999. The sentences are scored from that matrix, the best one becomes Vybrano, and the
    ''' longest prefix of its words that the matches support is typed into the answer field through
    ''' driver; outside transfer mode the raw transcript is typed as is. Progress is kept in form
    ''' fields such as PreviewMikrofon, PreviewMikrofonAll, PosledniNacteno and PosledniPreneseno,
    ''' so each call reacts only to what changed since the last one, while BeziMikrofon keeps calls
    ''' from overlapping.
    ''' </summary>
    Private Sub MainMikrofon(sender As Object, e As EventArgs) Handles Timer5.Tick
        ' Guard against re-entry: Application.DoEvents further down can dispatch other queued
        ' events while this call is still running, and a nested call returns here at once instead
        ' of sharing the half-updated state.
        If BeziMikrofon Then Exit Sub
        BeziMikrofon = True

        Try
            If CheckBox4.Checked Then
                ' Reads the live preview from the speech page opened in driver2; FindElements
                ' returns an empty collection rather than throwing when the element is absent, so
                ' a missing element just skips this step.
                Dim podokno As ReadOnlyCollection(Of IWebElement) = driver2.FindElements(By.Id("speech-text"))
                If podokno.Count > 0 Then
                    ' Only a changed preview is processed, so repeated polls of the same text add
                    ' nothing to PreviewMikrofonAll.
                    If PreviewMikrofon <> podokno(0).Text Then
                        TextBox2.Text = podokno(0).Text
                        TextBox2.SelectionStart = TextBox2.Text.Length
                        Dim PosledniPreviewMikrofon As String = PreviewMikrofon
                        PreviewMikrofon = podokno(0).Text
                        ' Empty text and the page's placeholder messages are shown in TextBox2 but
                        ' never added to the accumulated preview words.
                        If PreviewMikrofon <> "" And PreviewMikrofon <> "No speech was detected. Please try again." And PreviewMikrofon <> "..." Then
                            ' When the previous preview was empty the whole text is new; otherwise
                            ' only the grown part is appended, e.g. previous "i have" and current
                            ' "i have a dog" appends "a dog".
                            If PosledniPreviewMikrofon = "" Then
                                PreviewMikrofonAll = PreviewMikrofonAll + " " + PreviewMikrofon.Trim
                            Else
                                PreviewMikrofonAll = PreviewMikrofonAll + " " + PreviewMikrofon.Replace(PosledniPreviewMikrofon, "").Trim
                            End If
                        End If
                    End If
                End If

                ' The final transcript is taken from the last textEditor element, and TextBox3 is
                ' updated only when it changed and is non-empty.
                Dim podokno2 As ReadOnlyCollection(Of IWebElement) = driver2.FindElements(By.Id("textEditor"))
                If podokno2.Count > 0 Then
                    If PosledniNacteno <> podokno2(podokno2.Count - 1).Text Then
                        PosledniNacteno = podokno2(podokno2.Count - 1).Text
                        If PosledniNacteno <> "" Then
                            TextBox3.Text = PosledniNacteno
                            TextBox3.SelectionStart = TextBox3.Text.Length
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure talking to the speech page turns microphone reading off by unticking
            ' CheckBox4 and stopping Timer5; the nested Try keeps a failure while logging from
            ' escaping.
            Try
                RichTextBox1.AppendText(vbNewLine + "Došlo k chybě při komunikaci se Speech To Text. Vypínám mikrofon. " + ex.Message + vbNewLine)
                CheckBox4.Checked = False
                Timer5.Stop()
                RichTextBox1.ScrollToCaret()
            Catch ex2 As Exception
                'hotovo
            End Try
        End Try

        Try
            ' Prenos selects the matching mode; otherwise the raw transcript is typed as it is
            ' (the Else branch at the end).
            If Prenos Then
                If NalezenoRep(0) <> "" Then
                    ' precti follows the current choice only while Mluvi is false, here and again
                    ' after a new sentence is chosen.
                    If Not Mluvi Then precti = NalezenoRep(Vybrano)
                    Dim VstupPrevod As String = PosledniNacteno.ToLower().Trim
                    Dim PoleNahrazeni As String = ""
                    If VstupPrevod <> "" Then
                        ' Padding with spaces lets the whole-word patterns below, which all start
                        ' and end with a space, also match the first and last word.
                        VstupPrevod = " " + VstupPrevod + " "
                        ' Spoken long forms become the contractions the expected sentences may
                        ' use, so "do not" can match an answer word "don't".
                        VstupPrevod = Replace(VstupPrevod, " are not ", " aren't ")
                        VstupPrevod = Replace(VstupPrevod, " cannot ", " can't ")
                        VstupPrevod = Replace(VstupPrevod, " could not ", " couldn't ")
                        VstupPrevod = Replace(VstupPrevod, " did not ", " didn't ")
                        VstupPrevod = Replace(VstupPrevod, " does not ", " doesn't ")
                        VstupPrevod = Replace(VstupPrevod, " do not ", " don't ")
                        VstupPrevod = Replace(VstupPrevod, " had not ", " hadn't ")
                        VstupPrevod = Replace(VstupPrevod, " has not ", " hasn't ")
                        VstupPrevod = Replace(VstupPrevod, " have not ", " haven't ")
                        VstupPrevod = Replace(VstupPrevod, " should not ", " shouldn't ")
                        VstupPrevod = Replace(VstupPrevod, " was not ", " wasn't ")
                        VstupPrevod = Replace(VstupPrevod, " were not ", " weren't ")
                        VstupPrevod = Replace(VstupPrevod, " will not ", " won't ")
                        VstupPrevod = Replace(VstupPrevod, " would not ", " wouldn't ")
                        VstupPrevod = Replace(VstupPrevod, " is not ", " isn't ")
                        VstupPrevod = Replace(VstupPrevod, " he will ", " he'll ")
                        VstupPrevod = Replace(VstupPrevod, " i will ", " i'll ")
                        VstupPrevod = Replace(VstupPrevod, " it will ", " it'll ")
                        VstupPrevod = Replace(VstupPrevod, " she will ", " she'll ")
                        VstupPrevod = Replace(VstupPrevod, " they will ", " they'll ")
                        VstupPrevod = Replace(VstupPrevod, " we will ", " we'll ")
                        VstupPrevod = Replace(VstupPrevod, " you will ", " you'll ")
                        VstupPrevod = Replace(VstupPrevod, " it is ", " it's ")
                        VstupPrevod = Replace(VstupPrevod, " he is ", " he's ")
                        VstupPrevod = Replace(VstupPrevod, " she is ", " she's ")
                        VstupPrevod = Replace(VstupPrevod, " that is ", " that's ")
                        VstupPrevod = Replace(VstupPrevod, " there is ", " there's ")
                        VstupPrevod = Replace(VstupPrevod, " what is ", " what's ")
                        VstupPrevod = Replace(VstupPrevod, " where is ", " where's ")
                        VstupPrevod = Replace(VstupPrevod, " who is ", " who's ")
                        VstupPrevod = Replace(VstupPrevod, " i am ", " i'm ")
                        VstupPrevod = Replace(VstupPrevod, " i have ", " i've ")
                        VstupPrevod = Replace(VstupPrevod, " we are ", " we're ")
                        VstupPrevod = Replace(VstupPrevod, " you are ", " you're ")
                        VstupPrevod = Replace(VstupPrevod, " let us ", " let's ")
                        VstupPrevod = Replace(VstupPrevod, "'re n't ", " aren't ")

                        ' British spellings and joined forms are mapped to one variant so they
                        ' compare equal to the expected words.
                        VstupPrevod = Replace(VstupPrevod, "goodnight", "good night")
                        VstupPrevod = Replace(VstupPrevod, "colour", "color")
                        VstupPrevod = Replace(VstupPrevod, "colourful", "colorful")
                        VstupPrevod = Replace(VstupPrevod, "favourite", "favorite")
                        VstupPrevod = Replace(VstupPrevod, "fairytale", "fairy tale")

                        ' All hyphens are turned into spaces first; only the listed compounds are
                        ' re-joined, so the order of these three steps matters.
                        VstupPrevod = Replace(VstupPrevod, "-", " ")
                        VstupPrevod = Replace(VstupPrevod, "right of way", "right-of-way")
                        VstupPrevod = Replace(VstupPrevod, "sixteen year old", "sixteen-year-old")
                        VstupPrevod = Replace(VstupPrevod, "four hundred year old", "four-hundred-year-old")

                        ' Number words that digit-by-digit replacement cannot produce are
                        ' collected in PoleNahrazeni, which is only matched through PoleHodnot2;
                        ' e.g. "25" adds " twenty" here, while the transcript itself becomes " two
                        ' five" below.
                        If System.Text.RegularExpressions.Regex.IsMatch(VstupPrevod, "[0-9][0-9][0-9][0-9]") Then PoleNahrazeni += " thousand"
                        If System.Text.RegularExpressions.Regex.IsMatch(VstupPrevod, "[0-9][0-9][0-9]") Then PoleNahrazeni += " hundred and"
                        If System.Text.RegularExpressions.Regex.IsMatch(VstupPrevod, "2[0-9]") Then PoleNahrazeni += " twenty"
                        If System.Text.RegularExpressions.Regex.IsMatch(VstupPrevod, "3[0-9]") Then PoleNahrazeni += " thirty"
                        If System.Text.RegularExpressions.Regex.IsMatch(VstupPrevod, "4[0-9]") Then PoleNahrazeni += " forty"
                        If System.Text.RegularExpressions.Regex.IsMatch(VstupPrevod, "5[0-9]") Then PoleNahrazeni += " fifty"
                        If System.Text.RegularExpressions.Regex.IsMatch(VstupPrevod, "6[0-9]") Then PoleNahrazeni += " sixty"
                        If System.Text.RegularExpressions.Regex.IsMatch(VstupPrevod, "7[0-9]") Then PoleNahrazeni += " seventy"
                        If System.Text.RegularExpressions.Regex.IsMatch(VstupPrevod, "8[0-9]") Then PoleNahrazeni += " eighty"
                        If System.Text.RegularExpressions.Regex.IsMatch(VstupPrevod, "9[0-9]") Then PoleNahrazeni += " ninety"

                        ' Teens are replaced before single digits so "15" becomes " fifteen" and
                        ' not " one five".
                        VstupPrevod = Replace(VstupPrevod, "10", " ten")
                        VstupPrevod = Replace(VstupPrevod, "11", " eleven")
                        VstupPrevod = Replace(VstupPrevod, "12", " twelve")
                        VstupPrevod = Replace(VstupPrevod, "13", " thirteen")
                        VstupPrevod = Replace(VstupPrevod, "14", " fourteen")
                        VstupPrevod = Replace(VstupPrevod, "15", " fifteen")
                        VstupPrevod = Replace(VstupPrevod, "16", " sixteen")
                        VstupPrevod = Replace(VstupPrevod, "17", " seventeen")
                        VstupPrevod = Replace(VstupPrevod, "18", " eighteen")
                        VstupPrevod = Replace(VstupPrevod, "19", " nineteen")

                        ' Ordinals must be replaced before the single digits, otherwise "1st"
                        ' would already have become " onest".
                        VstupPrevod = Replace(VstupPrevod, "1st", "first")
                        VstupPrevod = Replace(VstupPrevod, "2nd", "second")
                        VstupPrevod = Replace(VstupPrevod, "3rd", "third")

                        ' Each remaining digit becomes its own word; the leading space keeps
                        ' adjacent digits apart, e.g. "25" gives " two five".
                        VstupPrevod = Replace(VstupPrevod, "0", " zero")
                        VstupPrevod = Replace(VstupPrevod, "1", " one")
                        VstupPrevod = Replace(VstupPrevod, "2", " two")
                        VstupPrevod = Replace(VstupPrevod, "3", " three")
                        VstupPrevod = Replace(VstupPrevod, "4", " four")
                        VstupPrevod = Replace(VstupPrevod, "5", " five")
                        VstupPrevod = Replace(VstupPrevod, "6", " six")
                        VstupPrevod = Replace(VstupPrevod, "7", " seven")
                        VstupPrevod = Replace(VstupPrevod, "8", " eight")
                        VstupPrevod = Replace(VstupPrevod, "9", " nine")

                        VstupPrevod = System.Text.RegularExpressions.Regex.Replace(VstupPrevod, "[0-9]", " ")

                        ' Currency, unit and percent symbols become words, with spaces so they
                        ' split into separate words.
                        VstupPrevod = Replace(VstupPrevod, "€", " euros ")
                        VstupPrevod = Replace(VstupPrevod, "$", " dollars ")
                        VstupPrevod = Replace(VstupPrevod, "kg", " kilograms")
                        VstupPrevod = Replace(VstupPrevod, "km", " kilometers")
                        VstupPrevod = Replace(VstupPrevod, "%", " percent")
                        ' A colon is replaced by several time-phrase words so that an expected
                        ' sentence written with any of them can find its words in the transcript.
                        VstupPrevod = Replace(VstupPrevod, ":", " a quarter to half past ")
                        ' Any " to " (including the one the colon replacement inserts) adds "two"
                        ' to the pool, and the word checks below add the other spelling or form of
                        ' a word, so either variant in the expected sentence can be credited.
                        If VstupPrevod.Contains(" to ") Then PoleNahrazeni += " two"
                        If VstupPrevod.Contains(" man ") Then PoleNahrazeni += " men"
                        If VstupPrevod.Contains(" woman ") Then PoleNahrazeni += " women"
                        If VstupPrevod.Contains("theatre") Then PoleNahrazeni += " theater"
                        If VstupPrevod.Contains("theater") Then PoleNahrazeni += " theatre"
                        If VstupPrevod.Contains("oclock") Then PoleNahrazeni += " o'clock"
                        If VstupPrevod.Contains("checks") Then PoleNahrazeni += " czechs"
                        If VstupPrevod.Contains("jewellery") Then PoleNahrazeni += " jewelry"
                        If VstupPrevod.Contains("cell phone") Then PoleNahrazeni += " cellphone"
                        If VstupPrevod.Contains("everyday") Then PoleNahrazeni += " every day"
                        If VstupPrevod.Contains("traveller") Then PoleNahrazeni += " traveler"


                        VstupPrevod = System.Text.RegularExpressions.Regex.Replace(VstupPrevod, " {2,}", " ").Trim

                        ' Words are stripped of the punctuation that the expected words lose below
                        ' and compared by their first 7 characters only, padded with spaces:
                        ' "a" becomes "a" plus six spaces and "favorite" becomes "favorit", so
                        ' longer words sharing a 7-letter start compare equal.
                        Dim PoleHodnot() = VstupPrevod.Split(" ")
                        For i = 0 To PoleHodnot.Count - 1
                            PoleHodnot(i) = PoleHodnot(i).Replace("?", "").Replace("!", "").Replace(".", "").Replace(",", "").PadRight(7, " ").Substring(0, 7)
                        Next
                        ' The second word list holds every accumulated preview word plus the pool
                        ' words, in the same 7-character form, and is only used for the 777
                        ' fallback.
                        Dim PoleHodnot2() = (PreviewMikrofonAll.ToLower() + PoleNahrazeni).Split(" ")
                        For i = 0 To PoleHodnot2.Count - 1
                            PoleHodnot2(i) = PoleHodnot2(i).PadRight(7, " ").Substring(0, 7)
                        Next

                        For i2 = 0 To NalezenoRep.Count - 1
                            ' When the transcript has more words than the sentence, the column
                            ' just past its last word is set to 999; the scoring below treats any
                            ' value of 500 or more as a word without a transcript position when it
                            ' looks ahead.
                            If PoleHodnot.Count > SlovaNalezeno(i2).Count Then
                                pole(i2, SlovaNalezeno(i2).Count) = 999
                            End If
                            ' Entry meanings in pole: -1 not found, 0 to 499 the transcript index
                            ' the word matched, 888 a word from the fixed list, 777 found only
                            ' among preview or pool words.
                            For i = 0 To SlovaNalezeno(i2).Count - 1
                                pole(i2, i) = -1
                                ' The expected word is stripped of punctuation and lowercased
                                ' before being cut to the same 7-character key as the transcript
                                ' words.
                                Dim klicSlova As String = SlovaNalezeno(i2)(i).ToLower.Replace("?", "").Replace("!", "").Replace(".", "").Replace(",", "").Trim.PadRight(7, " ").Substring(0, 7)
                                ' Words whose key occurs in this fixed list are accepted as 888
                                ' without being heard, but only once the transcript has at least
                                ' as many words as this word's index plus one.
                                If "františ kateřin žofie  matěj  žofie's matěj's katerin anna   brno   dlouhá dvořák dvořáko dvořák' jakub  jakub's jitka  jitka's krátká martin martin' milan  mr     mrs    nová   novotná novotný rhine  vltava ".Contains(klicSlova) And PoleHodnot.Count - 1 >= i Then
                                    pole(i2, i) = 888
                                Else
                                    ' Each expected word takes the first matching transcript index
                                    ' not already taken by an earlier word of the same sentence;
                                    ' e.g. for "the cat and the dog" spoken exactly, the first
                                    ' "the" gets 0 and the second "the" gets 3.
                                    For i3 = 0 To PoleHodnot.Count - 1
                                        If PoleHodnot(i3) = klicSlova Then
                                            Dim JeNaHorsiPozici As Boolean = False
                                            For i4 = 0 To i - 1
                                                If pole(i2, i4) = i3 Then
                                                    JeNaHorsiPozici = True
                                                    Exit For
                                                End If
                                            Next
                                            If Not JeNaHorsiPozici Then
                                                pole(i2, i) = i3
                                                Exit For
                                            End If
                                        End If
                                    Next

                                    ' Only when SlovaDuplicita is False for this word and no
                                    ' transcript index was found may a match among the preview and
                                    ' pool words mark it 777.
                                    If Not SlovaDuplicita(i2, i) Then
                                        'pokud stejné slovo ještě není nalezeno zde, a je postě napříč více větama = příznak 777
                                        For i3 = 0 To PoleHodnot2.Count - 1
                                            If PoleHodnot2(i3) = klicSlova AndAlso pole(i2, i) = -1 Then
                                                pole(i2, i) = 777
                                                Exit For
                                            End If
                                        Next
                                    End If
                                End If
                            Next
                            ' Allowed skips are a third of the sentence's word count, rounded: 8
                            ' words give 2.67, so 3.
                            tolerancePocet(i2) = Math.Round(SlovaNalezeno(i2).Count / 3)
                        Next
                        ' The look-ahead window for skipped words starts at TrackBar2 and grows by
                        ' one for every "?" in the final transcript; TextBox4 shows the result.
                        Dim ZvysDoPreskoceni As Integer = TrackBar2.Value

                        ZvysDoPreskoceni += PosledniNacteno.Split("?").Count - 1
                        TextBox4.Text = ZvysDoPreskoceni.ToString

                        Dim PoleBodovani(NalezenoRep.Count - 1) As Integer
                        Dim BodySupr As Integer = 0
                        Dim BodySuprPozice As Integer = 0
                        ' With a single expected sentence no scoring is done and BodySuprPozice
                        ' stays 0.
                        If NalezenoRep.Count > 1 Then
                            For i2 = 0 To NalezenoRep.Count - 1
                                PoleBodovani(i2) = 0
                                For i = 0 To SlovaNalezeno(i2).Count - 1
                                    ' Only real transcript positions earn points; -1 and the
                                    ' 777/888 markers cost 2 each.
                                    If pole(i2, i) > -1 AndAlso pole(i2, i) < 500 Then
                                        ' Points fall with distance from the expected index,
                                        ' capped at 3: word 2 found at index 2 earns 6, found at
                                        ' index 7 the difference 5 is capped and earns 3.
                                        Dim RozdilIndexu As Integer = Math.Abs(pole(i2, i) - i)
                                        If RozdilIndexu > 3 Then RozdilIndexu = 3
                                        PoleBodovani(i2) += (6 - RozdilIndexu)
                                        ' The last word earns 2 more when its position is after
                                        ' the previous word's, provided that previous word was
                                        ' found.
                                        If i = SlovaNalezeno(i2).Count - 1 Then
                                            If i > 0 Then
                                                If pole(i2, i) > pole(i2, i - 1) Then
                                                    If pole(i2, i - 1) > -1 Then PoleBodovani(i2) += 2
                                                End If
                                            End If
                                        Else
                                            ' Otherwise a bonus of 2 is given when the next word
                                            ' lies later in the transcript; if the next word has
                                            ' no real position the word after it is checked, and
                                            ' failing that the previous one, so one unmatched
                                            ' neighbour does not cost the order bonus.
                                            If pole(i2, i + 1) < 500 Then
                                                If pole(i2, i) < pole(i2, i + 1) Then 'je o dva dále, moje slovo může být špatně vysloveno a mám z checke.cz o slovo dříve
                                                    PoleBodovani(i2) += 2
                                                End If
                                            Else
                                                If pole(i2, i + 2) < 500 Then
                                                    If pole(i2, i) < pole(i2, i + 2) Then  'je o tři dále, mám vynechané slovo v mluvě
                                                        PoleBodovani(i2) += 2
                                                    End If
                                                Else
                                                    If i > 0 Then
                                                        If pole(i2, i) > pole(i2, i - 1) Then 'je před ním, moje slovo může být špatně vysloveno a mám z checke.cz o slovo později
                                                            If pole(i2, i - 1) > -1 Then PoleBodovani(i2) += 2
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Else
                                        PoleBodovani(i2) -= 2
                                    End If
                                Next
                                ' A whole expected sentence found inside the normalised transcript
                                ' adds 50, which outweighs the per-word points of most sentences.
                                If VstupPrevod.Contains(NalezenoRep(i2).ToLower.Replace("?", "").Replace("!", "").Replace(".", "").Replace(",", "").Replace(":", "").Trim) Then
                                    PoleBodovani(i2) += 50 'pokud je celá věta obsažena v mluvě
                                End If
                            Next

                            ' The strictly greater comparison keeps the earliest of equal scores,
                            ' and when no score is above 0 sentence 0 stays selected.
                            For i2 = 0 To NalezenoRep.Count - 1
                                If PoleBodovani(i2) > BodySupr Then
                                    BodySupr = PoleBodovani(i2)
                                    BodySuprPozice = i2
                                End If
                            Next
                        End If
                        Vybrano = BodySuprPozice
                        If Not Mluvi Then precti = NalezenoRep(Vybrano)

                        Dim VyslednyText As String = ""
                        Dim JePreskoceno As Integer = 0
                        ' Words of the chosen sentence are accepted in order, so only a prefix of
                        ' it is ever typed.
                        For i = 0 To SlovaNalezeno(Vybrano).Count - 1
                            Dim PovolitSlovo As Boolean = False
                            If pole(Vybrano, i) > -1 Then
                                PovolitSlovo = True
                            Else
                                For i2 = i + 1 To Math.Min(i + ZvysDoPreskoceni, SlovaNalezeno(Vybrano).Count - 1) 'kontrola z větší rezervou než jen o jedno  
                                    ' The window ends at the sentence's last word. Each matching
                                    ' later word in it uses one skip, so one missing word can
                                    ' consume several, and once JePreskoceno exceeds tolerancePocet
                                    ' no further gaps are bridged.
                                    If pole(Vybrano, i2) > -1 And JePreskoceno <= tolerancePocet(Vybrano) And PoleHodnot.Count - 1 >= i2 Then 'slovo se našlo někde dále, mám ho povolit i když je vynechané slovo
                                        PovolitSlovo = True
                                        JePreskoceno += 1
                                    End If
                                Next
                            End If
                            If PovolitSlovo Then
                                VyslednyText = VyslednyText + SlovaNalezeno(Vybrano)(i) + " "
                            Else
                                Exit For 'pokud nenašel slovo, dále hledat nemá cenu
                            End If
                        Next
                        VyslednyText = VyslednyText.Trim
                        If Ladeni And PreviewMikrofonAll + PoleNahrazeni <> PosledniVypsanoDoKonzole Then
                            PosledniVypsanoDoKonzole = PreviewMikrofonAll + PoleNahrazeni
                            RichTextBox1.AppendText(vbNewLine + PreviewMikrofonAll + PoleNahrazeni + vbNewLine)
                            RichTextBox1.ScrollToCaret()
                        End If

                        If VyslednyText <> "" Then
                            'napište text do správného pole
                            VyslednyText = VyslednyText.Substring(0, 1).ToUpper + VyslednyText.Substring(1)
                            ' On the first successful transfer the time of the user's last
                            ' keyboard or mouse input is stored in PosledniAkce; the Win32 call
                            ' requires cbSize to be set to the structure size first.
                            If PosledniPreneseno = "" Then
                                'pokud jde o první úspěšné převedení, zaznamená čas poslední akce uživatele
                                lastInputInf.cbSize = System.Runtime.InteropServices.Marshal.SizeOf(lastInputInf)
                                If GetLastInputInfo(lastInputInf) Then
                                    PosledniAkce = lastInputInf.dwTime
                                End If
                            End If

                            ' The answer field is rewritten only when the result changed since the
                            ' last transfer.
                            If VyslednyText <> PosledniPreneseno Then
                                Try
                                    ' In BankaSlov mode nothing is typed, but the result is still
                                    ' recorded and checked below.
                                    If Not BankaSlov Then
                                        ' Application.DoEvents lets the form handle pending events
                                        ' before typing, which is why the BeziMikrofon guard
                                        ' exists; End, Shift+Home and Delete clear the field so
                                        ' the new text replaces the old.
                                        Dim podokno As ReadOnlyCollection(Of IWebElement) = driver.FindElements(By.CssSelector(TextovePoleSOdpovedi))
                                        Application.DoEvents()
                                        podokno(0).SendKeys(Keys.End + Keys.Shift + Keys.Home)
                                        podokno(0).SendKeys(Keys.Delete)
                                        podokno(0).SendKeys(Keys.End + Keys.Shift + Keys.Home)
                                        podokno(0).SendKeys(VyslednyText)
                                    End If
                                    ' PosledniPreneseno is set only after typing succeeds; if
                                    ' podokno is empty, indexing it throws into the empty Catch
                                    ' and the same text is tried again on the next call.
                                    PosledniPreneseno = VyslednyText
                                    Timer13.Start()
                                    ' Only a result equal to the whole sentence, ignoring case,
                                    ' marks the sentence as answered, ends transfer mode and
                                    ' starts Timer2, and only when AktivniThread differs from
                                    ' OdpovezenoNaMikrofonThread.
                                    If BankaSlov And VyslednyText.ToLower = NalezenoRep(Vybrano).ToLower And AktivniThread <> OdpovezenoNaMikrofonThread Then
                                        OdpovezenoNaMikrofon = True
                                        OdpovezenoNaMikrofonVeta = NalezenoRep(Vybrano)
                                        Prenos = False
                                        Timer2.Start()
                                    End If

                                    'zastav pokud je režim autocontinue
                                    If AutocontinueFull And Not BankaSlov Then
                                        ' Timer9 runs only while the typed result is the complete
                                        ' sentence; a partial result stops it again.
                                        If VyslednyText.ToLower = NalezenoRep(Vybrano).ToLower Then
                                            Timer9.Start()
                                        Else
                                            Timer9.Stop()
                                        End If
                                    End If
                                Catch ex As Exception
                                End Try
                            End If

                        End If
                    End If
                End If
            Else
                ' Plain mode types the raw transcript once per change, and not while Timer9 is
                ' running.
                If PosledniNacteno <> "" And PosledniNacteno <> PosledniPreneseno And Not Timer9.Enabled Then
                    'klasický mód
                    '(i když automaticky převádím, tak zohledňuji nepřevedený poslední)
                    '(to má význam hlavně při navazujících slovech v Traduce, kde nepřevedení mi značně vadí. Naváže vždycky jen jedno)
                    Try
                        If Not BankaSlov Then
                            Dim podokno As ReadOnlyCollection(Of IWebElement) = driver.FindElements(By.CssSelector(TextovePoleSOdpovedi))
                            podokno(0).SendKeys(Keys.End + Keys.Shift + Keys.Home)
                            podokno(0).SendKeys(Keys.Delete)
                            podokno(0).SendKeys(Keys.End + Keys.Shift + Keys.Home)
                            ' VetaZadaniZnak is appended after the transcript; the field is
                            ' cleared first just as in transfer mode.
                            podokno(0).SendKeys(PosledniNacteno + VetaZadaniZnak)
                        End If
                        ' Recording the transcript here keeps the same text from being typed again
                        ' on the next poll.
                        PosledniPreneseno = PosledniNacteno
                    Catch ex As Exception
                    End Try
                End If
            End If
        Catch ex As Exception
            RichTextBox1.AppendText(ex.Message + vbNewLine)
            RichTextBox1.ScrollToCaret()
        End Try
        ' Both Try blocks catch their errors, so control reaches this reset and the next call is
        ' not locked out.
        BeziMikrofon = False
    End Sub

End Class
