' Helpers of the tests: the program's data folder, Vety files written as the program writes them, the main form
' started as the program starts it (its default instance), its events pumped until a condition holds, and
' Form1's private members reached through reflection.
Imports System.Reflection
Imports System.Text
Imports System.Windows.Forms
Imports OpenQA.Selenium

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module Pomocnik
    Public ReadOnly Slozka As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "DuoBooster")
    Public ReadOnly Spolecna As String = Path.Combine(Slozka, "Spolecne")

    ' Sentences of the stand-in lesson (stubs/web/www.duolingo.com/cviceni.json) and two skills.
    Public ReadOnly ZakladniVety As String()() = {
        New String() {"01.12.2026 10:00:00.000 dop.", "1", "CJ->AJ", "practice", "Napište v angličtině", "Good afternoon.", "Dobrý den."},
        New String() {"01.12.2026 10:00:01.000 dop.", "0", "CJ->AJ", "practice", "Napište v angličtině", "Hello.", "Dobrý den."},
        New String() {"01.12.2026 10:00:02.000 dop.", "1", "CJ->AJ", "practice", "Vyberte správný význam", "The cat is sleeping.", "Kočka spí."},
        New String() {"01.12.2026 10:00:04.000 dop.", "1", "CJ->AJ", "1", "Units", "Pozdravy", "https://www.duolingo.com/lesson/unit/1/level/1"},
        New String() {"01.12.2026 10:00:05.000 dop.", "1", "CJ->AJ", "2", "Units", "Rodina", "https://www.duolingo.com/lesson/unit/2/level/3"}}

    ' Writes a Vety file with its control row; soucet replaces the character total when it is given, zdroje sets
    ' the flag of sentences from all sources.
    Public Sub ZapisVety(soubor As String, radky As IEnumerable(Of String()), Optional uzivatel As String = "Tester", Optional stanice As String = "STANICE1", Optional soucet As Long = -1, Optional zdroje As Boolean = False)
        If soucet < 0 Then soucet = radky.Sum(Function(r) r.Sum(Function(p) CLng(p.Length)))
        Dim text As New List(Of String) From {"Cas;Overeno;Kurz;Dovednost;Typ;Anglicky;Cesky"}
        text.AddRange(radky.Select(Function(r) String.Join(";", r)))
        text.Add(String.Join(";", {"11.11.2222 11:11:11.11", If(zdroje, "-1", "0"), uzivatel, "Config", "1.0.0.0", soucet.ToString, stanice}))
        Directory.CreateDirectory(Path.GetDirectoryName(soubor))
        File.WriteAllLines(soubor, text, Encoding.GetEncoding("Windows-1250"))
    End Sub

    ' A fresh data folder holding only the given Vety.csv.
    Public Sub NovaSlozka(Optional radky As IEnumerable(Of String()) = Nothing)
        If Directory.Exists(Slozka) Then Directory.Delete(Slozka, True)
        ZapisVety(Path.Combine(Slozka, "Vety.csv"), If(radky, ZakladniVety))
    End Sub

    ' Starts the main form as the program does: the application's settings, then the default instance of the
    ' form shown, which runs its Load.
    Private Aplikace As DuoBooster.My.MyApplication

    Public Function Spust() As DuoBooster.Form1
        If Aplikace Is Nothing Then Aplikace = New DuoBooster.My.MyApplication()
        Dim f = DuoBooster.My.MyProject.Forms.Form1
        f.Show()
        Cekej(Function() False, 1)
        Return f
    End Function

    ' Ends a started form without its closing dialogs: Chrome is quit, the timers stopped, the form disposed.
    Public Sub Ukonci(f As DuoBooster.Form1)
        For Each clen In GetType(DuoBooster.Form1).GetFields(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
            If clen.FieldType Is GetType(Timer) Then CType(clen.GetValue(f), Timer)?.Stop()
        Next
        Try
            Prohlizec(f).Quit()
        Catch ex As Exception
        End Try
        DuoBooster.My.MyProject.Forms.Form1 = Nothing
    End Sub

    Public Function Prohlizec(f As DuoBooster.Form1) As IWebDriver
        Return CType(Pole(f, "driver"), IWebDriver)
    End Function

    ' Lets the form's events and timers run until the condition holds or the time is up.
    Public Function Cekej(podminka As Func(Of Boolean), Optional sekund As Integer = 20) As Boolean
        Dim konec = DateTime.Now.AddSeconds(sekund)
        While DateTime.Now < konec
            Application.DoEvents()
            If podminka() Then Return True
            Threading.Thread.Sleep(20)
        End While
        Return podminka()
    End Function

    ' What espeak-ng was asked to say since the last call (tests/hlas/espeak-ng records it).
    Public Function Vyslovene() As String
        Dim soubor = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "hlas.log")
        If Not File.Exists(soubor) Then Return ""
        Dim text = File.ReadAllText(soubor)
        File.Delete(soubor)
        Return text
    End Function

    ' Raises a control's event as Windows Forms does, through its protected On... method.
    Public Sub Vyvolej(ovladac As Object, metoda As String, argumenty As EventArgs)
        ovladac.GetType().GetMethod(metoda, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public, Nothing, {argumenty.GetType()}, Nothing).Invoke(ovladac, {argumenty})
    End Sub

    Public Function Pole(o As Object, nazev As String) As Object
        Return o.GetType().GetField(nazev, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(o)
    End Function

    Public Sub Nastav(o As Object, nazev As String, hodnota As Object)
        o.GetType().GetField(nazev, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(o, hodnota)
    End Sub

    Public Function Volej(o As Object, nazev As String, ParamArray argumenty As Object()) As Object
        Return o.GetType().GetMethod(nazev, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(o, argumenty)
    End Function
End Module

Public Module Stranka
    Public Const Odpoved As String = "[data-test='challenge-translate-input']"
    Public Const Zkontrolovat As String = "[data-test='player-check']"
    Public Const Pokracovat As String = "[data-test='player-continue']"

    ' Opens the stand-in lesson at exercise n (from 0) and waits until a pass of Main has read its prompt.
    Public Sub OtevriLekci(f As DuoBooster.Form1, n As Integer, Optional adresa As String = "https://www.duolingo.com/lesson")
        Prohlizec(f).Navigate().GoToUrl(adresa & "?n=" & n)
        Cekej(Function() Prohlizec(f).FindElements(By.CssSelector("[data-test='challenge-header']")).Count > 0)
        Dim zadani = CStr(CType(Prohlizec(f), IJavaScriptExecutor).ExecuteScript("return cv.zadani"))
        Assert.True(Cekej(Function() CStr(Pole(f, "VetaZadaniPosledni")) = zadani), "Main did not read the prompt " & zadani & ": prvni=" & CStr(Pole(f, "prvni")) & ", AktivniThread=" & CStr(Pole(f, "AktivniThread")) & ", Timer1=" & f.Timer1.Enabled & ", Timer2=" & f.Timer2.Enabled & ", log=" & f.RichTextBox1.Text)
    End Sub

    Public Function Prvek(f As DuoBooster.Form1, selektor As String) As IWebElement
        Return Prohlizec(f).FindElement(By.CssSelector(selektor))
    End Function

    ' Keywords are typed into the log box as a user does; Timer12 reads them.
    Public Sub NapisDoLogu(f As DuoBooster.Form1, text As String)
        f.RichTextBox1.AppendText(text & vbLf)
        Cekej(Function() False, 1)
    End Sub
End Module
