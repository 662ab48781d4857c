''' <summary>
''' Checks a single start-up against a fresh data folder with a Definice.txt: the five base
''' sentences are counted in the log, the NazevCviceni field takes the file's value, the voice list
''' ends with "Bez hlasu", three reading modes are offered, a greeting is queued and the start page
''' is opened.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub StartLoadsSentencesDefinitionsAndVoicesAndOpensTheStartPage()
        NovaSlozka()
        File.WriteAllText(Path.Combine(Slozka, "Definice.txt"), "# test" & vbLf & "NazevCviceni=h1.nadpis" & vbLf)
        Dim f = Spust()
        Try
            Assert.Contains("Hotovo, bylo nalezeno 5 vět.", f.RichTextBox1.Text)
            Assert.Equal("h1.nadpis", Pole(f, "NazevCviceni"))
            Assert.True(f.ComboBox1.Items.Count > 1)
            Assert.Equal("Bez hlasu", f.ComboBox1.Items(f.ComboBox1.Items.Count - 1))
            Assert.Equal({"Číst zadání", "Se zpožděním", "Nečíst zadání"}, f.ComboBox2.Items.Cast(Of String))
            Assert.Contains("my name is Jalravia", f.precti)
            Assert.Equal("https://www.duolingo.com/learn", Prohlizec(f).Url)
        Finally
            Ukonci(f)
        End Try
    End Sub
End Class
