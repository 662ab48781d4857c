Imports System.Windows.Forms
Imports OpenQA.Selenium
Imports Keys = System.Windows.Forms.Keys

Public Class ConversationTests
    <Fact>
    Public Sub EnterSendsAndStoresTheLineAndUpAndDownWalkTheHistory()
        NovaSlozka()
        Dim f = Spust()
        Dim k = DuoBooster.My.MyProject.Forms.Form2
        Try
            For Each radka In {"Hello there", "Second line"}
                k.TextBox1.Text = radka
                ' Each line is sent by raising Enter on the box, and the test expects every send
                ' to leave the box empty.
                Vyvolej(k.TextBox1, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                Assert.Equal("", k.TextBox1.Text)
            Next
            ' The send is expected to log its failure text in Form2's log. The Up presses below
            ' still find both lines, so a failed send still keeps the line in history.
            Assert.Contains("Došlo k chybě při odesílání zprávy umělé inteligenci.", k.RichTextBox1.Text)
            k.TextBox1.Text = "rozepsáno"
            Dim klavesa = Function(kod As Keys) As String
                              Vyvolej(k.TextBox1, "OnKeyDown", New KeyEventArgs(kod))
                              Return k.TextBox1.Text
                          End Function
            ' History runs from the newest line. Up stops at the oldest line, so a third Up keeps
            ' "Hello there". Down past the newest line restores the unsent draft "rozepsáno".
            Assert.Equal("Second line", klavesa(Keys.Up))
            Assert.Equal("Hello there", klavesa(Keys.Up))
            Assert.Equal("Hello there", klavesa(Keys.Up))
            Assert.Equal("Second line", klavesa(Keys.Down))
            Assert.Equal("rozepsáno", klavesa(Keys.Down))
        Finally
            ' Setting the My.Forms default instance to Nothing disposes it, so the next test gets
            ' a fresh Form2.
            DuoBooster.My.MyProject.Forms.Form2 = Nothing
            Ukonci(f)
        End Try
    End Sub

    <Fact>
    Public Sub TranslatorResultComesIntoTheLineOncePerChange()
        NovaSlozka()
        Dim f = Spust()
        Dim k = DuoBooster.My.MyProject.Forms.Form2
        Try
            Vyvolej(k.Button1, "OnClick", EventArgs.Empty)
            Dim vstup = CType(Pole(k, "driver4"), IWebDriver).FindElement(By.CssSelector(".er8xn"))
            vstup.SendKeys("Dobrý den.")
            Assert.True(Cekej(Function() k.TextBox1.Text = "Dobrý den.", 10))
            k.TextBox1.Text = "Good afternoon."
            Assert.True(Cekej(Function() String.Join(" ", CType(Pole(k, "driver3"), IWebDriver).FindElements(By.CssSelector("[jsname='W297wb']")).Select(Function(e) e.Text)) = "Good afternoon.", 10))
            ' This condition never holds, so the call simply waits out its limit. It leaves time
            ' for a repeated translation to arrive, and the line must still read "Good
            ' afternoon.", which shows the result is applied only once per change.
            Cekej(Function() False, 3)
            Assert.Equal("Good afternoon.", k.TextBox1.Text)
            ' Appending text is a new change, so the whole updated source text must come into the
            ' line again.
            vstup.SendKeys(" Ahoj.")
            Assert.True(Cekej(Function() k.TextBox1.Text = "Dobrý den. Ahoj.", 10))
        Finally
            Volej(k, "ZavriPrekladace")
            DuoBooster.My.MyProject.Forms.Form2 = Nothing
            Ukonci(f)
        End Try
    End Sub
End Class
