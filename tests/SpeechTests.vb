Imports System.Windows.Forms
Imports OpenQA.Selenium

Public Class SpeechTests
    Const Zadani As String = "I have a brother and a sister."

    <Fact>
    Public Sub ReadingModeDecidesWhetherAndWhenThePromptIsSpoken()
        NovaSlozka()
        Dim f = Spust()
        Try
            ' Events are pumped for a second and the speech record cleared, so start-up speech
            ' does not count.
            Cekej(Function() False, 1)
            Vyslovene()
            f.ComboBox2.SelectedItem = "Číst zadání"
            OtevriLekci(f, 2)
            Assert.True(Cekej(Function() Vyslovene().Contains(Zadani), 5))
            ' Exercise 1 is opened in between so that exercise 2 becomes a new prompt again;
            ' OtevriLekci waits for VetaZadaniPosledni to change to it.
            OtevriLekci(f, 1)
            f.ComboBox2.SelectedItem = "Se zpožděním"
            OtevriLekci(f, 2, "https://www.duolingo.com/practice")
            ' The delay grows with the prompt: 30 characters times 40 is 1200, minus 800 gives 400
            ' ms.
            Assert.Equal(Zadani.Length * 40 - 800, f.Timer4.Interval)
            Assert.True(Cekej(Function() Vyslovene().Contains(Zadani), 5))
            OtevriLekci(f, 1, "https://www.duolingo.com/practice")
            f.ComboBox2.SelectedItem = "Nečíst zadání"
            ' Even on a skill address, this mode keeps the prompt silent.
            OtevriLekci(f, 2, "https://www.duolingo.com/lesson/unit/1/level/1")
            Cekej(Function() False, 2)
            Assert.DoesNotContain(Zadani, Vyslovene())
        Finally
            Ukonci(f)
        End Try
    End Sub

    <Fact>
    Public Sub VoiceChoiceGreetsWithTheVoiceNameAndBezHlasuStaysSilent()
        NovaSlozka()
        Dim f = Spust()
        Try
            Cekej(Function() False, 1)
            Vyslovene()
            f.ComboBox1.SelectedItem = "eSpeak Alicia English"
            ' The greeting takes the user name "Tester" from the control row of the Vety file.
            Assert.Equal("Hello Tester , my name is Alicia. How do you do?", f.precti)
            ' The recorded call shows the voice, speed 175 and amplitude 200 given to espeak-ng.
            Assert.True(Cekej(Function() Vyslovene().Contains("en-us+Alicia -s 175 -a 200 -- Hello Tester , my name is Alicia. How do you do?"), 5))
            f.TrackBar1.Value = 5
            Vyvolej(f.TrackBar1, "OnScroll", EventArgs.Empty)
            f.CheckBox3.Checked = True
            ' At trackbar value 5 the speed is 146, and CheckBox3 puts " - " between the words.
            Assert.True(Cekej(Function() Vyslovene().Contains("-s 146 -a 200 -- Hello - Tester - , - my - name - is - Alicia. - How - do - you - do?"), 5))
            f.ComboBox1.SelectedItem = "Bez hlasu"
            ' A click that would otherwise speak produces nothing once "Bez hlasu" is chosen.
            Vyvolej(f.TrackBar1, "OnClick", EventArgs.Empty)
            Cekej(Function() False, 2)
            Assert.Equal("", Vyslovene())
        Finally
            Ukonci(f)
        End Try
    End Sub

    <Fact>
    Public Sub TrackBarClickCyclesTheStoredAlternativesOfTheLastAnswer()
        NovaSlozka()
        Dim f = Spust()
        Try
            OtevriLekci(f, 0)
            Prvek(f, Odpoved).SendKeys("Good day.")
            Prvek(f, Zkontrolovat).Click()
            ' Answering "Good day." leaves two stored alternatives in Alternativy.
            Assert.True(Cekej(Function() f.Alternativy.Count = 2))
            Cekej(Function() False, 1)
            Vyslovene()
            ' Each click moves to the next alternative, here "Hello.", then "Good day.".
            Vyvolej(f.TrackBar1, "OnClick", EventArgs.Empty)
            Assert.Equal("Hello.", f.precti)
            Vyvolej(f.TrackBar1, "OnClick", EventArgs.Empty)
            Assert.Equal("Good day.", f.precti)
            Assert.True(Cekej(Function() Vyslovene().Contains("-- Good day."), 5))
        Finally
            Ukonci(f)
        End Try
    End Sub

    <Fact>
    Public Sub DoubleClickMarksTheLastPromptCompleteOnceAndTheReportCountsItsTranslations()
        ' The file already holds one Komplet row for "Dobrý den." with Cesky "2".
        NovaSlozka(ZakladniVety.Concat({New String() {"02.12.2026 10:00:00.000 dop.", "0", "Komplet", "Dobrý den.", "Message", "Anna", "2"}}))
        Dim f = Spust()
        Try
            OtevriLekci(f, 0)
            Vyvolej(f.RichTextBox1, "OnDoubleClick", EventArgs.Empty)
            ' The second double-click on the same prompt adds nothing, leaving the file's row and
            ' one new one, the newest with Cesky "2".
            Vyvolej(f.RichTextBox1, "OnDoubleClick", EventArgs.Empty)
            Dim tabulka = CType(Pole(f, "table"), DataTable)
            Assert.Equal(2, tabulka.Select("Kurz = 'Komplet' and Dovednost = 'Dobrý den.'").Length)
            Assert.Equal("2", tabulka.Select("Kurz = 'Komplet' and Dovednost = 'Dobrý den.'", "Cas DESC")(0)("Cesky"))
            OtevriLekci(f, 1)
            Vyvolej(f.RichTextBox1, "OnDoubleClick", EventArgs.Empty)
            Vyvolej(f.RichTextBox1, "OnDoubleClick", EventArgs.Empty)
            Assert.Single(tabulka.Select("Kurz = 'Komplet' and Dovednost = 'Kočka spí.'"))
            ' The log marks the prompt as complete after its text.
            Assert.Contains("Kočka spí.   ##### Věta byla označena jako kompletní. #####", f.RichTextBox1.Text)
            ' A double-click on the form itself writes the report, one prompt and its count per
            ' tab-separated line.
            Vyvolej(f, "OnDoubleClick", EventArgs.Empty)
            Assert.Contains("Dobrý den." & vbTab & "2", f.RichTextBox1.Text)
        Finally
            Ukonci(f)
        End Try
    End Sub

    <Fact>
    Public Sub NightModeFollowsThePageTheme()
        NovaSlozka()
        Dim f = Spust()
        Try
            ' The page's theme switch is clicked, and the form follows it.
            Prohlizec(f).FindElement(By.Id("tema")).Click()
            Assert.True(Cekej(Function() f.CheckBox6.Checked, 5))
            ' Night mode drops the window border and shows CheckBox7.
            Assert.Equal(FormBorderStyle.None, f.FormBorderStyle)
            Assert.True(f.CheckBox7.Visible)
            Assert.Equal("Den", f.CheckBox6.Text)
            Prohlizec(f).FindElement(By.Id("tema")).Click()
            Assert.True(Cekej(Function() Not f.CheckBox6.Checked, 5))
            Assert.Equal(FormBorderStyle.Sizable, f.FormBorderStyle)
            Assert.False(f.CheckBox7.Visible)
            Assert.Equal("Noc", f.CheckBox6.Text)
        Finally
            Ukonci(f)
        End Try
    End Sub
End Class
