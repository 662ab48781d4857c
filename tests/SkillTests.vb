Imports System.Windows.Forms
Imports OpenQA.Selenium

Public Class SkillTests
    ''' <summary>
    ''' These addresses are the two skill rows of the base sentences.
    ''' </summary>
    Const Skill1 As String = "https://www.duolingo.com/lesson/unit/1/level/1"
    Const Skill2 As String = "https://www.duolingo.com/lesson/unit/2/level/3"

    <Fact>
    Public Sub CourseFromTheMenuListsItsSkillsAndAVisitedSkillIsLogged()
        ' The added skill belongs to another course, so it must stay out of the listed skills and
        ' out of MaxDovednost.
        NovaSlozka(ZakladniVety.Concat({New String() {"01.12.2026 10:00:06.000 dop.", "1", "AJ->CJ", "7", "Units", "Food", "https://www.duolingo.com/lesson/unit/7/level/1"}}))
        Dim f = Spust()
        Try
            Assert.True(Cekej(Function() f.RichTextBox1.Text.Contains("Dovednosti kurzu CJ->AJ.")))
            ' The skill list is written in fixed-width columns, so the padding inside these
            ' strings is part of the expected text.
            Assert.Contains("   1    Pozdravy                          " & Skill1, f.RichTextBox1.Text)
            Assert.Contains("   2    Rodina                            " & Skill2, f.RichTextBox1.Text)
            Assert.DoesNotContain("Food", f.RichTextBox1.Text)
            ' MaxDovednost is the highest skill number of the listed course: 2, not the 7 of the
            ' other course.
            Assert.Equal(2, Pole(f, "MaxDovednost"))
            Prohlizec(f).Navigate().GoToUrl(Skill2)
            ' Only visiting the address logs the skill and updates PosledniDovednost.
            Assert.True(Cekej(Function() f.RichTextBox1.Text.Contains("Dovednost  2 - Rodina                            " & Skill2)))
            Assert.Equal(2, Pole(f, "PosledniDovednost"))
        Finally
            Ukonci(f)
        End Try
    End Sub

    <Fact>
    Public Sub ClickedSkillLinkOpensTheSkillAndLogsIt()
        NovaSlozka()
        Dim f = Spust()
        Try
            Assert.True(Cekej(Function() f.RichTextBox1.Text.Contains(Skill2)))
            ' The link event is raised directly, and the navigation is asserted without waiting,
            ' so the handler navigates before it returns.
            Vyvolej(f.RichTextBox1, "OnLinkClicked", New LinkClickedEventArgs(Skill2))
            Assert.Equal(Skill2, Prohlizec(f).Url)
            Assert.Contains("Dovednost  2 - Rodina", f.RichTextBox1.Text)
            Assert.Equal(2, Pole(f, "PosledniDovednost"))
        Finally
            Ukonci(f)
        End Try
    End Sub

    <Fact>
    Public Sub VoiceCommandsChooseTheAddressAndAnswerAloud()
        NovaSlozka()
        Dim f = Spust()
        Try
            ' This keyword makes TextBox3 writable, which the voice commands below need.
            NapisDoLogu(f, "ladění")
            Assert.True(Cekej(Function() Not f.TextBox3.ReadOnly))
            ' This clears the speech record so that only replies to the commands are seen.
            Vyslovene()
            ' Each command is written into TextBox3; the form clears the box once handled, then
            ' navigates and answers aloud.
            Dim povel = Sub(text As String, adresa As String, odpoved As String)
                            f.TextBox3.Text = text
                            Assert.True(Cekej(Function() f.TextBox3.Text = "" And Prohlizec(f).Url = adresa), text)
                            Assert.True(Cekej(Function() Vyslovene().Contains(odpoved), 5), odpoved)
                        End Sub
            povel("Navigate to skill 1.", Skill1, "OK, navigating to skill 1.")
            ' From skill 1 the next skill is 2.
            povel("navigate to the next skill", Skill2, "OK, the next skill is 2.")
            ' With skill 2 the last of the course, asking for the next one stays on 2 and says so.
            povel("navigate to the next skill", Skill2, "It is the last, navigating to skill 2.")
            povel("Navigate to the same skill again!", Skill2, "OK, navigating to skill 2 again.")
            povel("navigate practice", "https://www.duolingo.com/practice", "OK, navigating to a practice lesson.")
            povel("navigate tree", "https://duome.eu/exampleuser/tree", "OK, switching to the duo-me skill tree.")
        Finally
            Ukonci(f)
        End Try
    End Sub

    ' The tiles are clicked in the spoken order, one a tick; a word spoken twice is clicked twice. Main arms the
    ' tile clicks only while dictation runs, which stops at its window search under Mono, so the test arms them.
    <Fact>
    Public Sub VoiceAnswerClicksTheWordBankTilesInTheSpokenOrder()
        NovaSlozka()
        Dim f = Spust()
        Try
            OtevriLekci(f, 0)
            Dim js = CType(Prohlizec(f), IJavaScriptExecutor)
            ' A word-bank exercise is pushed into the page's list with the tile "a" twice, and the
            ' page jumps to it.
            js.ExecuteScript("seznam.push({typ: 'Doplňte chybějící slova', druh: 'banka', zadani: 'Vidím kočku a netopýra.', odpoved: 'I see a cat and a bat.', dlazdice: ['bat', 'a', 'cat', 'I', 'and', 'see', 'a']}); n = seznam.length - 1; ukaz()")
            Assert.True(Cekej(Function() CStr(Pole(f, "VetaZadaniPosledni")) = "Vidím kočku a netopýra."))
            Nastav(f, "OklikejBankuHlas", True)
            f.TextBox3.Text = "I see a cat and a bat."
            ' The wait ends once seven words are placed, one per tick, or after twenty seconds.
            Cekej(Function() CStr(js.ExecuteScript("return odpovedUzivatele()")).Split(" "c).Length = 7, 20)
            ' The tiles carry no period, so the placed answer lacks the final one, and "a" appears
            ' twice because it was spoken twice.
            Assert.Equal("I see a cat and a bat", js.ExecuteScript("return odpovedUzivatele()"))
        Finally
            Ukonci(f)
        End Try
    End Sub

    ''' <summary>
    ''' The trait marks a test meant to run under a faked clock, since the purchase depends on the
    ''' hour.
    ''' </summary>
    <Fact, Trait("Cas", "faketime")>
    Public Sub StreakFreezeIsBoughtAtFourAndVerifiedOnTheNextDay()
        NovaSlozka()
        Dim f = Spust()
        Try
            ' The shop renders its item late, as a slowly loading page does.
            CType(Prohlizec(f), IJavaScriptExecutor).ExecuteScript("localStorage.setItem('po', 1500)")
            ' The timer's tick is raised directly instead of waiting for its interval.
            Vyvolej(f.Timer14, "OnTick", EventArgs.Empty)
            ' At any other hour the tick buys nothing and the browser stays on the learn page.
            If DateTime.Now.Hour <> 4 Then
                Assert.DoesNotContain("zmrazení", f.RichTextBox1.Text)
                Assert.Equal("https://www.duolingo.com/learn", Prohlizec(f).Url)
                Return
            End If
            Assert.Contains("Zakoupeno zmrazení.", f.RichTextBox1.Text)
            Assert.Equal(DateTime.Now.Date, CDate(Pole(f, "Zakoupeno")).Date)
            ' A second tick on the day of purchase does not verify it yet.
            Vyvolej(f.Timer14, "OnTick", EventArgs.Empty)
            Assert.DoesNotContain("Ověřeno zmrazení.", f.RichTextBox1.Text)
            ' Moving the purchase date back a day makes the next tick verify it.
            Nastav(f, "Zakoupeno", DateTime.Now.AddDays(-1))
            Vyvolej(f.Timer14, "OnTick", EventArgs.Empty)
            Assert.Contains("Ověřeno zmrazení.", f.RichTextBox1.Text)
        Finally
            Ukonci(f)
        End Try
    End Sub
End Class
