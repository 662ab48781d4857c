Imports System.Text
Imports System.Windows.Forms

Public Class StoreTests
    <Fact>
    Public Sub SavedStoreLoadsBackWholeWithQuotesAndSemicolons()
        NovaSlozka()
        Dim f = Spust()
        Try
            Dim tabulka = CType(Pole(f, "table"), DataTable)
            ' The added row puts quotes and semicolons in its text fields and milliseconds in its
            ' time, all of which must survive a save and a reload.
            tabulka.Rows.Add(New DateTime(2026, 12, 2, 15, 30, 0, 250), "0", "CJ->AJ", "practice", "Napište v angličtině", """Quoted"" start; and semicolon", "Citát; se středníkem")
            ' Sentences from all sources are turned off before saving.
            f.CheckBox1.Checked = False
            f.UlozData(False)
            ' Saving resets the count of processed sentences.
            Assert.Equal(0, Pole(f, "ZpracovanoVet"))
        Finally
            Ukonci(f)
        End Try
        ' Ukonci cleared the default instance, so this starts a new form that reloads the file
        ' just written.
        f = Spust()
        Try
            ' Six means the five base sentences plus the added one.
            Assert.Contains("Hotovo, bylo nalezeno 6 vět.", f.RichTextBox1.Text)
            ' No tamper or rejection message means the saved control total matched the saved rows.
            Assert.DoesNotContain("byl pozměněn", f.RichTextBox1.Text)
            Assert.DoesNotContain("vyřazena", f.RichTextBox1.Text)
            Dim radek = CType(Pole(f, "table"), DataTable).Select("Cesky = 'Citát; se středníkem'").Single()
            Assert.Equal("""Quoted"" start; and semicolon", radek("Anglicky"))
            Assert.Equal(New DateTime(2026, 12, 2, 15, 30, 0, 250), radek("Cas"))
            ' The user name is read back from the control row.
            Assert.Equal("Tester", f.uzivatel)
        Finally
            Ukonci(f)
        End Try
    End Sub

    <Fact>
    Public Sub ChangedFileIsRolledBackWholeAndBadLinesAreRejected()
        NovaSlozka()
        ' A control total of 5 does not match the characters of the row, so the whole file is
        ' refused.
        ZapisVety(Path.Combine(Slozka, "VetyZmenene.csv"), {New String() {"03.12.2026 10:00:00.000 dop.", "1", "CJ->AJ", "practice", "Napište v angličtině", "Bread.", "Chléb."}}, soucet:=5)
        ' The appended line has only four fields, and it also breaks the control total of
        ' Vety.csv.
        File.AppendAllText(Path.Combine(Slozka, "Vety.csv"), "04.12.2026 10:00:00.000 dop.;1;CJ->AJ;jen tři pole" & vbCrLf, Encoding.GetEncoding("Windows-1250"))
        Dim f = Spust()
        Try
            Dim log = f.RichTextBox1.Text
            Assert.Contains("VetyZmenene.csv byl pozměněn nebo pochází z jiné verze. Žádné věty z tohoto souboru nebyly načteny.", log)
            Assert.Contains("Řádka 04.12.2026 10:00:00.000 dop. má nesprávný počet polí a bude vyřazena.", log)
            Assert.Contains("Soubor " & Path.Combine(Slozka, "Vety.csv") & " byl pozměněn", log)
            ' No row of the refused file reaches the table.
            Assert.Empty(CType(Pole(f, "table"), DataTable).Select("Cesky = 'Chléb.'"))
        Finally
            Ukonci(f)
        End Try
    End Sub

    <Fact>
    Public Sub SentencesFromAllSourcesReadAnotherStationAndShareThisOne()
        NovaSlozka()
        ' Another station's file is placed in the shared folder under another user.
        ZapisVety(Path.Combine(Spolecna, "VetySTANICE2.csv"), {New String() {"03.12.2026 10:00:00.000 dop.", "1", "CJ->AJ", "practice", "Napište v angličtině", "Bread.", "Chléb."}}, "Anna", "STANICE2")
        Dim f = Spust()
        Try
            ' It stays unread until sentences from all sources are turned on.
            Assert.Empty(CType(Pole(f, "lower"), DataTable).Select("Cesky = 'chléb.'"))
            f.CheckBox1.Checked = True
            ' Six is the five base sentences plus the other station's one.
            Assert.Contains("Hotovo, ve všech zdrojích bylo nalezeno 6 vět.", f.RichTextBox1.Text)
            Assert.Single(CType(Pole(f, "lower"), DataTable).Select("Cesky = 'chléb.'"))
            ' This writes this station's shared file, VetySTANICE1.csv, which is renamed below.
            f.UlozSpolecnaData()
            f.UlozData(False)
        Finally
            Ukonci(f)
        End Try
        File.Delete(Path.Combine(Spolecna, "VetySTANICE2.csv"))
        ' After the rename, this station's saved sentences are read as those of another station.
        File.Move(Path.Combine(Spolecna, "VetySTANICE1.csv"), Path.Combine(Spolecna, "VetySTANICE3.csv"))
        ' Vety.csv is rewritten with one row and the all-sources flag set, which the next start
        ' must restore.
        ZapisVety(Path.Combine(Slozka, "Vety.csv"), ZakladniVety.Take(1), zdroje:=True)
        f = Spust()
        Try
            Assert.True(f.CheckBox1.Checked)
            Assert.Contains("Hotovo, ve všech zdrojích bylo nalezeno 6 vět.", f.RichTextBox1.Text)
            ' The renamed file still passes its control check.
            Assert.DoesNotContain("byl pozměněn", f.RichTextBox1.Text)
        Finally
            Ukonci(f)
        End Try
    End Sub

    <Fact>
    Public Sub ScoreTableRanksTheScoreRowsOfTheUsers()
        ' Today's date in the file's format, so two score rows fall on the current day.
        Dim dnes = String.Format("{0:dd.MM.yyyy}", DateTime.Now)
        NovaSlozka(ZakladniVety.Concat({
            New String() {dnes & " 08:00:00.000 dop.", "0", "Score", "Message", "Message", "Anna", "7"},
            New String() {dnes & " 09:00:00.000 dop.", "0", "Score", "Message", "Message", "Tester", "3"},
            New String() {"01.12.2026 09:00:00.000 dop.", "0", "Score", "Message", "Message", "Tester", "9"}}))
        Dim f = Spust()
        Dim skore = DuoBooster.My.MyProject.Forms.Form3
        Try
            skore.Show()
            Cekej(Function() False, 1)
            ' Each grid row is turned into "Borec=score", the score taken from the second cell.
            Dim den = skore.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("Borec").Value & "=" & r.Cells(1).Value).ToList()
            Dim celkem = skore.DataGridView2.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("Borec").Value & "=" & r.Cells(1).Value).ToList()
            Assert.Equal("Tester=9", den(0))
            Assert.Equal("Anna=7", den(1))
            ' The totals add each user's rows: Tester 3 + 9 = 12, Anna 7, and 19 in all.
            Assert.Equal({"Tester=12", "Anna=7", "Celkem=19"}, celkem)
            Assert.StartsWith("FANTASTICKÉ ! Držíte denní i celkový rekord!", skore.Label1.Text)
            ' konec is cleared first, so only closing the score form can set it.
            f.konec = False
            skore.Close()
            Assert.True(f.konec)
        Finally
            ' The default score form is cleared so the next test gets a new one.
            DuoBooster.My.MyProject.Forms.Form3 = Nothing
            Ukonci(f)
        End Try
    End Sub
End Class
