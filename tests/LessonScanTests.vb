Imports OpenQA.Selenium

Public Class LessonScanTests
    <Fact>
    Public Sub ExerciseAnsweredByHandIsLoggedWithItsAlternativesAndStoredOnce()
        ' Each test deletes and rewrites the data folder first, so stored sentences from an
        ' earlier test cannot satisfy the row counts below.
        NovaSlozka()
        Dim f = Spust()
        Try
            ' The row count is read before the lesson opens, so the check at the end measures only
            ' what this one exercise adds to the store.
            Dim tabulka = CType(Pole(f, "table"), DataTable)
            Dim pred = tabulka.Rows.Count
            OtevriLekci(f, 0)
            Prvek(f, Odpoved).SendKeys("Good day.")
            Prvek(f, Zkontrolovat).Click()
            Assert.True(Cekej(Function() f.RichTextBox1.Text.Contains("Good day.")))
            ' A condition that is never true makes Cekej pump events for the full three seconds,
            ' so the log finishes listing the alternatives before they are checked.
            Cekej(Function() False, 3)
            Assert.Contains("Dobrý den.", f.RichTextBox1.Text)
            Assert.Contains("Good afternoon.", f.RichTextBox1.Text)
            Assert.Contains("Hello.", f.RichTextBox1.Text)
            Assert.Contains("(přidáno)", f.RichTextBox1.Text)
            ' The form's title carries the summary of the search, and its end is compared.
            Assert.EndsWith("Nalezena 1 alternativa.", f.Text)
            Assert.Equal(pred + 2, tabulka.Rows.Count)
            ' Assert.Single means the typed pair exists exactly once, so a second scan of the same
            ' exercise must not have stored it again.
            Assert.Single(tabulka.Select("Anglicky = 'Good day.' and Cesky = 'Dobrý den.'"))
            ' The lower table holds lowercased copies of the pairs, so the same sentence must
            ' appear there once in lowercase too.
            Assert.Single(CType(Pole(f, "lower"), DataTable).Select("Anglicky = 'good day.' and Cesky = 'dobrý den.'"))
        Finally
            Ukonci(f)
        End Try
    End Sub

    <Fact>
    Public Sub WrongAnswerStoresTheCorrectSolutionWithoutAnAlternative()
        NovaSlozka()
        Dim f = Spust()
        Try
            OtevriLekci(f, 2)
            Prvek(f, Odpoved).SendKeys("Mám sestru.")
            Prvek(f, Zkontrolovat).Click()
            Assert.True(Cekej(Function() f.RichTextBox1.Text.Contains("Mám bratra a sestru.")))
            Dim tabulka = CType(Pole(f, "table"), DataTable)
            ' The correct solution is stored with Overeno '1', even though the typed answer was
            ' wrong.
            Assert.Single(tabulka.Select("Anglicky = 'I have a brother and a sister.' and Cesky = 'Mám bratra a sestru.' and Overeno = '1'"))
            ' The wrong answer itself leaves no row behind.
            Assert.Empty(tabulka.Select("Cesky = 'Mám sestru.'"))
            Assert.Equal(0, Pole(f, "PridanoVet"))
        Finally
            Ukonci(f)
        End Try
    End Sub

    <Fact>
    Public Sub BrutusTypesTheStoredAnswerAndClicksTheStoredChoice()
        NovaSlozka()
        Dim f = Spust()
        Try
            ' The keyword is typed into the log box, where the form picks it up and arms the
            ' automatic answering before the lesson opens.
            NapisDoLogu(f, "brutus")
            OtevriLekci(f, 0)
            ' Exercise 0 asks for "Dobrý den.", which the base sentences store twice; the expected
            ' text is "Good afternoon.", the row with Overeno 1, not "Hello.".
            Assert.True(Cekej(Function() Prvek(f, Odpoved).Text = "Good afternoon."))
            OtevriLekci(f, 1)
            ' The page keeps the clicked choice in its script variable vybrano.
            Assert.True(Cekej(Function() CStr(CType(Prohlizec(f), IJavaScriptExecutor).ExecuteScript("return vybrano")) = "The cat is sleeping."))
            Assert.True(Cekej(Function() f.RichTextBox1.Text.Contains("The cat is sleeping.")))
        Finally
            Ukonci(f)
        End Try
    End Sub

    ' The program's own tile clicks are no new reading, so the pass that clicked them goes on to check and continue.
    <Fact>
    Public Sub BrutusAutocontinueChecksAndContinuesAKnownWordBankExercise()
        ' An extra known sentence is added so the word-bank exercise 3 has a stored answer.
        NovaSlozka(ZakladniVety.Append(New String() {"01.12.2026 10:00:03.000 dop.", "1", "CJ->AJ", "practice", "Napište v angličtině", "My brother and my sister are going to the cinema tonight.", "Můj bratr a moje sestra jdou dnes večer do kina."}))
        Dim f = Spust()
        Try
            NapisDoLogu(f, "brutus autocontinue")
            OtevriLekci(f, 3)
            ' The page variable n is the exercise index, so reaching 4 from 3 means one pass
            ' typed, checked and continued.
            Assert.True(Cekej(Function() CLng(CType(Prohlizec(f), IJavaScriptExecutor).ExecuteScript("return n")) = 4, 30))
            ' A check button that shows only after the answer is typed is still clicked.
            Prohlizec(f).Navigate().GoToUrl("https://www.duolingo.com/lesson?n=0&po=4000")
            ' Starting from exercise 0, any n of 1 or more shows the delayed check button was
            ' clicked and the lesson moved on.
            Assert.True(Cekej(Function() CLng(CType(Prohlizec(f), IJavaScriptExecutor).ExecuteScript("return n")) >= 1, 40))
        Finally
            Ukonci(f)
        End Try
    End Sub

    ' The accepted banner's heading does not change what Main reads, so the blank exercise is logged and stored once.
    <Fact>
    Public Sub BlankExerciseAnsweredRightIsLoggedAndStoredOnce()
        NovaSlozka()
        Dim f = Spust()
        Try
            OtevriLekci(f, 5)
            Prvek(f, "[data-test='challenge-text-input'] input").SendKeys("drink")
            Prvek(f, Zkontrolovat).Click()
            ' The full eight seconds pass before counting, giving a duplicate log entry time to
            ' appear.
            Cekej(Function() False, 8)
            Assert.Single(System.Text.RegularExpressions.Regex.Matches(f.RichTextBox1.Text, "I drink water\."))
            Assert.Single(CType(Pole(f, "table"), DataTable).Select("Anglicky = 'I drink water.' and Cesky = 'Piju vodu.'"))
        Finally
            Ukonci(f)
        End Try
    End Sub

    <Fact>
    Public Sub HledejNonstopAnnouncesTheSearchAndTheFoundSentence()
        NovaSlozka()
        Dim f = Spust()
        Try
            ' Both keywords go in one append, separated by LF, so each lands on its own line of
            ' the log box.
            NapisDoLogu(f, "hledejnonstop Kočka spí" & vbLf & "autocontinue")
            OtevriLekci(f, 0)
            Assert.True(Cekej(Function() f.RichTextBox1.Text.Contains("Hledám větu: Kočka spí")))
            ' precti holds the last text handed to speech.
            Assert.True(Cekej(Function() f.precti = "Wow! I have found it!"))
            ' The page stops on the exercise whose prompt is the searched sentence.
            Assert.Equal("Kočka spí.", Prvek(f, "[data-test='challenge-choice-prompt']").Text)
        Finally
            Ukonci(f)
        End Try
    End Sub
End Class

Public Class LessonUrlFilterTests
    <Fact>
    Public Sub MatchesTheSkillOfTheLessonReadingLegendaryAsLevel()
        Dim filtr As New DuoBooster.LessonUrlFilter("unit/2/level/3")
        ' The argument is a skill row of number, name and URL; a legendary URL of the same unit
        ' and number still matches a level filter.
        Assert.True(filtr.MatchesLessonUrl({2, "Rodina", "https://www.duolingo.com/lesson/unit/2/legendary/3"}))
        ' "unit/12/level/3" contains "2/level/3" yet must not match, so the test requires the unit
        ' number to be compared whole.
        Assert.False(filtr.MatchesLessonUrl({12, "Jídlo", "https://www.duolingo.com/lesson/unit/12/level/3"}))
        ' An empty filter matches no lesson.
        Assert.False(New DuoBooster.LessonUrlFilter("").MatchesLessonUrl({2, "Rodina", "https://www.duolingo.com/lesson/unit/2/level/3"}))
    End Sub
End Class

Public Class AutocontinueTests
    ' Timer11 clicks the microphone of a speaking exercise only when no input came since Main armed it
    ' (GetLastInputInfo through the user32 stand-in); xdotool makes input on the X server.
    <Fact>
    Public Sub SpeakingExerciseMicrophoneIsClickedOnlyWithoutInputInBetween()
        NovaSlozka()
        Dim f = Spust()
        Try
            NapisDoLogu(f, "autocontinuefull")
            ' The lambda looks the button up on every call, so it always reads the text currently
            ' rendered.
            Dim tlacitko = Function() Prohlizec(f).FindElement(By.CssSelector("[data-test='challenge-speak-button']")).Text
            OtevriLekci(f, 6)
            ' Moving the mouse makes real input after Main armed the microphone, so it must stay
            ' unclicked.
            Process.Start("xdotool", "mousemove --sync 10 10").WaitForExit()
            Cekej(Function() False, 3)
            Assert.Equal("Mikrofon", tlacitko())
            ' Reopening the exercise arms it again, and with no input since, the click happens and
            ' the label changes.
            OtevriLekci(f, 6, "https://www.duolingo.com/practice")
            Assert.True(Cekej(Function() tlacitko() = "Poslouchám…", 5))
        Finally
            Ukonci(f)
        End Try
    End Sub
End Class
