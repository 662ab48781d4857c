Imports System.Collections.ObjectModel
Imports System.Runtime.InteropServices
Imports OpenQA.Selenium
Imports OpenQA.Selenium.Chrome
Imports OpenQA.Selenium.Support.Extensions


''' <summary>
''' Runs a conversation with a web chatbot through four Chrome sessions driven by Selenium: driver1
''' holds the chat page, driver2 a dictation page, and driver3 and driver4 two translation pages set
''' to English→Czech and Czech→English. Form2_Shown opens the chat and calls Inicializace, which
''' clicks through the page's start buttons and starts Timer1. Main then polls the chat bubbles,
''' echoes new user bubbles and queues each new bot reply in Odpoved for VyslovOdpoved to print and
''' hand to Form1. Text in TextBox1 is mirrored between the box, the dictation page and the
''' translators, and kept in History for arrow-key recall. Most waits loop over
''' Application.DoEvents, so timer handlers can run inside one another; BeziMikrofon and the
''' disabled controls guard those re-entrant paths.
''' </summary>
Public Class Form2
    ''' <summary>
    ''' Win32 call that fills dwTime with the tick count of the last keyboard or mouse input
    ''' anywhere on the system, not just in this window; cbSize must be set before each call.
    ''' </summary>
    Public Declare Function GetLastInputInfo Lib "user32.dll" Alias "GetLastInputInfo" (ByRef plii As LASTINPUTINFO) As Boolean
    ''' <summary>
    ''' driver1 is the chat page, driver2 the dictation page, driver3 the English→Czech translator
    ''' that receives edits and replies, and driver4 the Czech→English translator whose output
    ''' Timer6 copies into TextBox1.
    ''' </summary>
    Dim driver1 As IWebDriver
    Dim driver2 As IWebDriver
    Dim driver3 As IWebDriver
    Dim driver4 As IWebDriver
    ''' <summary>
    ''' Id of the Chrome process whose window title matches the chat page; 0 means it was not found
    ''' and Form2_Shown gives up.
    ''' </summary>
    Dim MitsukuProcID As Integer = 0
    Dim SpeechProcID As Integer = 0
    ''' <summary>
    ''' The page's app-container element; every bubble lookup is made inside Chat(0), so
    ''' Inicializace must fill it before Timer1 starts.
    ''' </summary>
    Dim Chat As ReadOnlyCollection(Of IWebElement)
    ''' <summary>
    ''' Index of the last bot and user bubble already shown; -1 makes Main take a fresh baseline so
    ''' bubbles already on the page are not echoed.
    ''' </summary>
    Dim PosledniBot As Integer = -1
    Dim PosledniUser As Integer = -1
    ''' <summary>
    ''' Sent lines, indexes 0 to 1000 at first and grown when full; PosledniHistory is the last filled
    ''' index and -1 means empty.
    ''' </summary>
    Dim History(1000) As String
    Dim PosledniHistory As Integer = -1
    ''' <summary>
    ''' Draft text saved when the user leaves the end of the history with the Up key, restored when
    ''' Down moves past the newest entry.
    ''' </summary>
    Dim Aktualni As String = ""
    ''' <summary>
    ''' History cursor; PosledniHistory + 1 means "past the newest entry", i.e. editing a new line.
    ''' </summary>
    Dim Ukazatel As Integer = 0
    ''' <summary>
    ''' Bot reply waiting to be printed; non-empty blocks Main from queueing the next one until
    ''' VyslovOdpoved clears it.
    ''' </summary>
    Dim Odpoved As String = ""
    ''' <summary>
    ''' Set when the chat asks to set up an account; the next Main tick stops Timer1 and reloads the
    ''' page through Inicializace.
    ''' </summary>
    Dim reinit As Boolean = False
    ''' <summary>
    ''' Last text read from or written to the dictation paragraph, used to detect new dictation.
    ''' </summary>
    Dim PosledniNacteno As String = ""
    ''' <summary>
    ''' Re-entry guard for MainMikrofon, whose DoEvents loops let Timer4 tick again before it
    ''' returns.
    ''' </summary>
    Dim BeziMikrofon As Boolean = False
    ''' <summary>
    ''' Number of 500 ms Timer4 ticks with unchanged dictation; reaching TrackBar1.Value * 2 sends
    ''' the line.
    ''' </summary>
    Dim CitacBezezmeny As Integer = 0
    ''' <summary>
    ''' True while the user is typing or otherwise giving input, which pauses the silence counter in
    ''' MainMikrofon.
    ''' </summary>
    Dim RucniEditace As Boolean = False
    Dim Odentrovano As Boolean = False
    ''' <summary>
    ''' Last translation copied into TextBox1, so the same text is not rewritten every second.
    ''' </summary>
    Dim MinulyPreklad As String = ""
    ''' <summary>
    ''' dwTime from the last GetLastInputInfo reading; a different reading means new user input
    ''' since then.
    ''' </summary>
    Dim PosledniAkce As Integer
    ''' <summary>
    ''' Layout must match the Win32 LASTINPUTINFO structure: two unsigned 32-bit fields, size first.
    ''' </summary>
    Structure LASTINPUTINFO
        <MarshalAs(UnmanagedType.U4)> Public cbSize As Integer
        <MarshalAs(UnmanagedType.U4)> Public dwTime As Integer
    End Structure
    Dim lastInputInf As LASTINPUTINFO
    ''' <summary>
    ''' Stops Form1.Timer1 for the whole setup; it is restarted when Inicializace finishes or when
    ''' this handler fails.
    ''' </summary>
    Private Sub Form2_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Try
            Form1.Timer1.Stop()
            RichTextBox1.AppendText(vbNewLine + vbNewLine)

            Dim options As ChromeOptions = New ChromeOptions()
            options.AddArguments("--disable-web-security")
            options.AddArguments("--disable-gpu")
            options.UnhandledPromptBehavior = UnhandledPromptBehavior.Accept
            options.AddArguments("--window-size=1024,768")
            driver1 = New ChromeDriver(options)
            ' Every chromedriver process on the machine is passed to Form1.ShowWindow with 0, not
            ' only the one just started.
            Dim Chromedrivers As Process() = Process.GetProcessesByName("chromedriver")
            For Each Proces In Chromedrivers
                Form1.ShowWindow(Proces.MainWindowHandle.ToInt32, 0)
            Next
            ' Lets the new browser and the form process pending messages before focus is moved.
            For c = 1 To 1000
                System.Windows.Forms.Application.DoEvents()
            Next
            AppActivate(Form1.BrowserProcID)
            Me.Activate()
            TextBox1.Focus()
            Try
                driver1.Navigate.GoToUrl("https://www.pandorabots.com/mitsuku/")
            Catch ex As Exception
                RichTextBox1.AppendText(vbNewLine + "Došlo k chybě při načítání umělé inteligence. " + ex.Message + vbNewLine)
                RichTextBox1.ScrollToCaret()
            End Try
            For c = 1 To 1000
                System.Windows.Forms.Application.DoEvents()
            Next
            ' Waits up to 10000 passes for a Chrome window whose title matches the chat page.
            ' MitsukuProcID is reset to 0 for each non-matching process, so it stays non-zero only
            ' when the loop breaks right after a match.
            For d = 1 To 10000
                Dim processlist As Process() = Process.GetProcessesByName("chrome")
                For Each Browser In processlist
                    If Browser.MainWindowTitle.Contains("Kuki - Chat with me!") Then
                        MitsukuProcID = Browser.Id
                    Else
                        MitsukuProcID = 0
                    End If
                    If MitsukuProcID > 0 Then Exit For
                    System.Windows.Forms.Application.DoEvents()
                Next
                If MitsukuProcID > 0 Then Exit For
            Next
            If MitsukuProcID = 0 Then
                RichTextBox1.AppendText("Nepodařilo se navázat spojení s umělou inteligencí, možná je zaneprázdněna. Zkuste to znovu za pár minut.")
                Form1.Timer1.Start()
                Exit Sub
            End If

            ' Applies the same ShowWindow call with 0 to the chat browser's main window.
            Form1.ShowWindow(Process.GetProcessById(MitsukuProcID).MainWindowHandle.ToInt32, 0)
            Me.Activate()
            TextBox1.Focus()

            Inicializace()

        Catch ex As Exception
            RichTextBox1.AppendText(vbNewLine + "Došlo k chybě při inicializaci spojení s umělou inteligencí. " + ex.Message + vbNewLine)
            RichTextBox1.ScrollToCaret()
            Form1.Timer1.Start()
        End Try
    End Sub

    ''' <summary>
    ''' Brings the chat page to a state where messages can be sent, then enables TextBox1 and starts
    ''' Timer1. Also called from Main after an account prompt, with reinit set, to reload the page
    ''' first.
    ''' </summary>
    Public Sub Inicializace()
        Try
            ' Makes the first Main tick re-baseline on the bubbles present after this (re)load.
            PosledniBot = -1
            PosledniUser = -1

            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            ' Pokud došlo k nenačtení kvůli slabému připojení:
            If reinit = True Then
                reinit = False
                driver1.Navigate.GoToUrl("https://www.pandorabots.com/mitsuku/")
            End If
            ' Polls up to 10,000 times for app-container; if it never appears, Chat(0) below
            ' throws and the Catch reports the error.
            For d = 1 To 10000
                Chat = driver1.FindElements(By.Id("app-container"))
                System.Windows.Forms.Application.DoEvents()
                If Chat.Count > 0 Then Exit For
            Next
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            Dim Tlacitka As ReadOnlyCollection(Of IWebElement) = Chat(0).FindElements(By.CssSelector("[class='pb-quickReply']"))
            Dim Hranice As Integer = 50000000
            Dim JeCookie As Boolean = False
            ' Up to 10 rounds of looking for start buttons: the first round may wait up to
            ' 50,000,000 polls for any to appear, later rounds only 500,000. Buttons are scanned
            ' from last to first and the first one whose text is "just chat", "accept" or "accept
            ' all cookies" is clicked by script. Only the cookie button ends the rounds early;
            ' otherwise all 10 rounds run, each followed by a fixed DoEvents pause.
            For q = 1 To 10
                If q > 1 Then
                    Hranice = 500000
                End If
                For d = 1 To Hranice
                    Tlacitka = Chat(0).FindElements(By.CssSelector("[class='pb-quickReply']"))
                    System.Windows.Forms.Application.DoEvents()
                    If Tlacitka.Count > 0 Then Exit For
                Next

                For d = Tlacitka.Count - 1 To 0 Step -1
                    If Tlacitka(d).GetAttribute("innerText").ToLower = "just chat" Then
                        driver1.ExecuteJavaScript("arguments[0].click();", Tlacitka(d))
                        Exit For
                    ElseIf Tlacitka(d).GetAttribute("innerText").ToLower = "accept" Then
                        driver1.ExecuteJavaScript("arguments[0].click();", Tlacitka(d))
                        Exit For
                    ElseIf Tlacitka(d).GetAttribute("innerText").ToLower = "accept all cookies" Then
                        driver1.ExecuteJavaScript("arguments[0].click();", Tlacitka(d))
                        JeCookie = True
                        Exit For
                    End If
                Next
                For d = 1 To 100000
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Application.DoEvents()
                Next
                If JeCookie = True Then
                    Exit For
                End If
            Next
            ' Waits for at least one bot bubble; only then are typing and polling enabled.
            Dim Odpovedi As ReadOnlyCollection(Of IWebElement) = Chat(0).FindElements(By.CssSelector("[class='pb-chat-bubble pb-chat-bubble__bot']"))
            For d = 1 To 50000000
                Odpovedi = Chat(0).FindElements(By.CssSelector("[class='pb-chat-bubble pb-chat-bubble__bot']"))
                System.Windows.Forms.Application.DoEvents()
                If Odpovedi.Count > 0 Then Exit For
            Next
            If Odpovedi.Count > 0 Then
                TextBox1.Enabled = True
                Timer1.Start()
            End If
            Form1.TopMost = False
            Form1.Timer1.Start()
            Me.Activate()
            TextBox1.Focus()
        Catch ex As Exception
            Try
                RichTextBox1.AppendText(vbNewLine + "Došlo k obecné chybě při inicializaci konverzace. " + ex.Message + vbNewLine)
                RichTextBox1.ScrollToCaret()
            Catch ex2 As Exception
            End Try
            Form1.Timer1.Start()
        End Try
    End Sub

    ''' <summary>
    ''' Timer1 handler. The first tick comes after 3000 ms, then the interval drops to 500 ms. Each
    ''' tick echoes a new user bubble, and when a new bot bubble appears it picks the reply text,
    ''' stores it in Odpoved and starts Timer2 so VyslovOdpoved prints it after a delay.
    ''' </summary>
    Private Sub Main(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try
            ' Pokud došlo k nenačtení kvůli slabému připojení:
            If reinit = True Then
                Timer1.Stop()
                Inicializace()
                Exit Sub
            End If

            Timer1.Interval = 500

            If PosledniBot = -1 Then
                Me.Activate()
                TextBox1.Focus()
                ' Baseline: bubbles already present now are treated as seen. Since the same counts
                ' are read again below, this tick shows nothing new.
                PosledniBot = Chat(0).FindElements(By.CssSelector("[class='pb-chat-bubble pb-chat-bubble__bot']")).Count - 1
                PosledniUser = Chat(0).FindElements(By.CssSelector("[class='pb-chat-bubble pb-chat-bubble__user']")).Count - 1

            End If


            Dim Ja As ReadOnlyCollection(Of IWebElement) = Chat(0).FindElements(By.CssSelector("[class='pb-chat-bubble pb-chat-bubble__user']"))
            ' Only the newest user bubble is echoed; if several appeared between ticks, the
            ' earlier ones are skipped.
            If Ja.Count - 1 > PosledniUser Then
                PosledniUser = Ja.Count - 1
                RichTextBox1.AppendText(Ja(PosledniUser).Text + vbNewLine + vbNewLine)
                RichTextBox1.ScrollToCaret()
            End If
            Dim Bot As ReadOnlyCollection(Of IWebElement) = Chat(0).FindElements(By.CssSelector("[class='pb-chat-bubble pb-chat-bubble__bot']"))
            Dim Posun As Integer = 0

            ' A new bubble is taken only once VyslovOdpoved has finished the previous reply and
            ' cleared Odpoved; until then it waits for a later tick.
            If Bot.Count - 1 > PosledniBot And Odpoved = "" Then
                PosledniBot = Bot.Count - 1
                ' Walks back over up to 5 trailing bubbles containing "***" or "account" to find
                ' the last real reply. Example: if the last two bubbles are an account notice and
                ' a "***" line, Posun ends at 2 and the reply is taken from the third-from-last
                ' bubble.
                For d = 1 To 5
                    If Bot(PosledniBot - Posun).Text.Contains("***") Or Bot(PosledniBot - Posun).Text.ToLower.Contains("account") Then
                        Posun += 1
                    End If
                Next
                If Bot(PosledniBot).Text.ToLower.Contains("please set up an account") Then
                    reinit = True
                End If
                ' When the newest bubble contains "www", dots are left untouched so a dotted
                ' address is not split; otherwise ". " is inserted after every dot and double
                ' spaces are collapsed.
                If Bot(PosledniBot).Text.Contains("www") Then
                    Odpoved = Bot(PosledniBot - Posun).Text.TrimStart("."c)
                Else
                    Odpoved = Bot(PosledniBot - Posun).Text.TrimStart("."c).Replace(".", ". ").Replace("  ", " ")
                End If
                ' Pro delší texty delší odstup
                If PosledniHistory > -1 Then Timer2.Interval = History(PosledniHistory).Length * 10 + 1000
                Timer2.Start()
            End If
            ' Runs on every tick while a reply is pending, so the translator keeps receiving the
            ' user's last line and the reply until Odpoved is cleared.
            If Odpoved <> "" And PosledniHistory > -1 Then NastavPrekladBot(History(PosledniHistory) + vbNewLine + vbNewLine + Odpoved)
        Catch ex As Exception
            ' A stale element after the page redraws only leaves "***" in the log; other errors
            ' print the message.
            If ex.Message.ToLower.Contains("element is not attached to the page document") Then
                RichTextBox1.AppendText("***")
            Else
                RichTextBox1.AppendText(vbNewLine + "Došlo k chybě při komunikaci s umělou inteligencí. " + ex.Message + vbNewLine)
            End If
            RichTextBox1.ScrollToCaret()
        End Try
    End Sub

    ''' <summary>
    ''' Prints the queued reply with every line indented by five spaces, then passes it to Form1
    ''' through precti and Mluvi and waits until Form1.Mluvi turns False. The dictation page's mic
    ''' button is clicked before and after the wait, so it is toggled twice around it. Clearing
    ''' Odpoved last lets Main take the next bot bubble.
    ''' </summary>
    Private Sub VyslovOdpoved(sender As Object, e As EventArgs) Handles Timer2.Tick
        Timer2.Stop()
        Dim Mezera = "     "
        RichTextBox1.AppendText(Mezera + Odpoved.Replace(vbNewLine, vbNewLine + Mezera) + vbNewLine + vbNewLine + vbNewLine)
        RichTextBox1.ScrollToCaret()
        Form1.Alternativy.Clear()
        Form1.precti = Odpoved
        If IsNothing(driver2) = False Then StartStop()
        Form1.Mluvi = True
        Form1.Timer3.Start()
        While Form1.Mluvi
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
        End While
        If IsNothing(driver2) = False Then StartStop()
        Odpoved = ""
    End Sub

    ''' <summary>
    ''' Any change in the box restarts the silence countdown and, through Timer3, schedules
    ''' PoZmeneTextu.
    ''' </summary>
    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        CitacBezezmeny = 0
        ProgressBar1.Value = TrackBar1.Value * 2 - CitacBezezmeny
        Timer3.Start()

    End Sub

    ''' <summary>
    ''' Timer3 handler, run once shortly after a text change. Because TextBox1 is multiline and
    ''' accepts Return, Enter leaves a line break in the box; this undoes that edit and joins the
    ''' lines with spaces, keeping the caret at the end. The text is then pushed to the translator
    ''' unless Odentrovano is True, and the flag is cleared.
    ''' </summary>
    Private Sub PoZmeneTextu(sender As Object, e As EventArgs) Handles Timer3.Tick
        Timer3.Stop()
        Dim novyText As String = TextBox1.Text.Replace(vbNewLine + vbNewLine, vbNewLine)
        If TextBox1.Lines.Length > 1 Then
            TextBox1.Undo()
            TextBox1.Text = novyText.Replace(vbNewLine, " ").Trim()
            TextBox1.SelectionStart = TextBox1.Text.Length
        End If
        If Odentrovano = False Then NastavPrekladEdit()
        Odentrovano = False
    End Sub

    ''' <summary>
    ''' Handles history recall with Up and Down and sending with Enter. Example with three entries
    ''' (0 to 2) and Ukazatel at 3: Up shows 2, Up shows 1, Down shows 2, Down returns to 3 and
    ''' restores the saved draft.
    ''' </summary>
    Private Sub TextBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyDown
        RucniEditace = True
        CitacBezezmeny = 0
        ProgressBar1.Value = TrackBar1.Value * 2 - CitacBezezmeny
        ' Saves the current text as the draft only while the cursor is past the newest entry.
        If Ukazatel = PosledniHistory + 1 Then
            Aktualni = TextBox1.Text
        End If
        If e.KeyCode = System.Windows.Forms.Keys.Up Then
            Ukazatel -= 1
            If Ukazatel < 0 Then Ukazatel = 0
            ' With an empty history, Up leaves the text unchanged.
            If PosledniHistory > -1 Then
                TextBox1.Text = History(Ukazatel)
                TextBox1.SelectionStart = TextBox1.Text.Length
            End If
        End If

        If e.KeyCode = System.Windows.Forms.Keys.Down Then
            Ukazatel += 1
            If Ukazatel < 0 Then Ukazatel = 0
            If Ukazatel > PosledniHistory Then
                Ukazatel = PosledniHistory + 1
                TextBox1.Text = Aktualni
                TextBox1.SelectionStart = TextBox1.Text.Length
            Else
                TextBox1.Text = History(Ukazatel)
                TextBox1.SelectionStart = TextBox1.Text.Length
            End If
        End If

        ' Blank or whitespace-only text is never sent or stored.
        If e.KeyCode = System.Windows.Forms.Keys.Enter And TextBox1.Text.Trim() <> "" Then
            RucniEditace = False
            ' Records the current input time, so MainMikrofon does not count this keystroke as new
            ' input.
            lastInputInf.cbSize = Marshal.SizeOf(lastInputInf)
            If GetLastInputInfo(lastInputInf) Then
                PosledniAkce = lastInputInf.dwTime
            End If
            ' Stores the line, moves the cursor past it, hands off to Odesli and clears the
            ' dictation page.
            PosledniHistory += 1
            If PosledniHistory > History.GetUpperBound(0) Then ReDim Preserve History(PosledniHistory * 2)
            History(PosledniHistory) = TextBox1.Text
            Ukazatel = PosledniHistory + 1
            Odesli()
            VymazDiktat()
        End If
        ' Every key except Left and Right schedules NastavDiktat through Timer5, copying the box
        ' into the dictation page 500 ms later.
        If e.KeyCode <> System.Windows.Forms.Keys.Left And e.KeyCode <> System.Windows.Forms.Keys.Right Then Timer5.Start()
    End Sub
    Private Sub PoStiskuKlavesy(sender As Object, e As EventArgs) Handles Timer5.Tick
        Timer5.Stop()
        NastavDiktat()
    End Sub
    ''' <summary>
    ''' Opens the two translator sessions if they are not open yet, then starts Timer6. driver4 is
    ''' set to Czech→English and its output is copied into TextBox1 each second; driver3 is set to
    ''' English→Czech and receives the box text and bot replies. The button is disabled throughout,
    ''' since the DoEvents loops would otherwise let a second click re-enter.
    ''' </summary>
    Private Sub PrekladaceOn(sender As Object, e As EventArgs) Handles Button1.Click

        Button1.Enabled = False


        ' Attribute selector text used for both translator pages; the last element that matches it
        ' is clicked.
        Dim kOdesliDoprostred As String = "class='VfPpkd-LgbsSe VfPpkd-LgbsSe-OWXEXe-k8QpJ VfPpkd-LgbsSe-OWXEXe-dgl2Hf nCP5yc AjY5Oe DuMIQc'"


        Try
            If IsNothing(driver4) = True Then
                Dim options As ChromeOptions = New ChromeOptions()
                options.AddArguments("--disable-web-security")
                options.AddArguments("--disable-gpu")
                options.UnhandledPromptBehavior = UnhandledPromptBehavior.Accept
                options.AddArguments("allow-file-access-from-files")
                options.AddArguments("use-fake-device-for-media-stream")
                options.AddArguments("use-fake-ui-for-media-stream")
                ' Window position places the translator to the right of this 1086-pixel-wide form,
                ' below the other translator window.
                options.AddArguments("--window-size=800,600")
                options.AddArguments("--window-position=1110,500")

                Try
                    driver4 = New ChromeDriver(options)
                Catch ex As Exception
                    RichTextBox1.AppendText(vbNewLine + "Došlo k chybě při inicializaci automatického překladače2. " + ex.Message + vbNewLine)
                    RichTextBox1.ScrollToCaret()
                End Try
                Dim Chromedrivers As Process() = Process.GetProcessesByName("chromedriver")
                For Each Proces In Chromedrivers
                    Form1.ShowWindow(Proces.MainWindowHandle.ToInt32, 0)
                Next
                For c = 1 To 1000
                    System.Windows.Forms.Application.DoEvents()
                Next
                Me.Activate()
                TextBox1.Focus()
                Try
                    driver4.Navigate.GoToUrl("https://translate.google.cz/?hl=cs#view=home&op=translate&sl=cs&tl=en")
                Catch ex As Exception
                    RichTextBox1.AppendText(vbNewLine + "Došlo k chybě při načítání automatického překladače2. " + ex.Message + vbNewLine)
                    RichTextBox1.ScrollToCaret()
                End Try

                For c = 1 To 1000
                    System.Windows.Forms.Application.DoEvents()
                Next

                Dim Tlacitka As ReadOnlyCollection(Of IWebElement) = driver4.FindElements(By.CssSelector("[" + kOdesliDoprostred.Replace(Chr(34), "'") + "]"))
                For d = 1 To 100
                    Tlacitka = driver4.FindElements(By.CssSelector("[" + kOdesliDoprostred.Replace(Chr(34), "'") + "]"))
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Application.DoEvents()
                    If Tlacitka.Count > 0 Then Exit For
                Next

                If Tlacitka.Count > 0 Then driver4.ExecuteJavaScript("arguments[0].click();", Tlacitka(Tlacitka.Count - 1))

                For d = 1 To 10000
                    System.Windows.Forms.Application.DoEvents()
                Next
                ' Clicks the first two elements whose language code is en (the only one, if there is
                ' one), pausing briefly after each.
                Dim Tlacitka2 As ReadOnlyCollection(Of IWebElement) = driver4.FindElements(By.CssSelector("[data-language-code='en']"))
                For d = 1 To 1000
                    Tlacitka2 = driver4.FindElements(By.CssSelector("[data-language-code='en']"))
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Application.DoEvents()
                    If Tlacitka2.Count > 0 Then Exit For
                Next
                If Tlacitka2.Count > 0 Then
                    For d = 0 To Math.Min(1, Tlacitka2.Count - 1)
                        driver4.ExecuteJavaScript("arguments[0].click();", Tlacitka2(d))
                        System.Windows.Forms.Application.DoEvents()
                        System.Windows.Forms.Application.DoEvents()
                        System.Windows.Forms.Application.DoEvents()
                        System.Windows.Forms.Application.DoEvents()
                        System.Windows.Forms.Application.DoEvents()
                    Next
                End If
            End If

            If IsNothing(driver3) = True Then
                Dim options As ChromeOptions = New ChromeOptions()
                options.AddArguments("--disable-web-security")
                options.AddArguments("--disable-gpu")
                options.UnhandledPromptBehavior = UnhandledPromptBehavior.Accept
                options.AddArguments("allow-file-access-from-files")
                options.AddArguments("use-fake-device-for-media-stream")
                options.AddArguments("use-fake-ui-for-media-stream")
                options.AddArguments("--window-size=800,775")
                options.AddArguments("--window-position=1110,2")

                Try
                    driver3 = New ChromeDriver(options)
                Catch ex As Exception
                    RichTextBox1.AppendText(vbNewLine + "Došlo k chybě při inicializaci automatického překladače1. " + ex.Message + vbNewLine)
                    RichTextBox1.ScrollToCaret()
                End Try
                Dim Chromedrivers As Process() = Process.GetProcessesByName("chromedriver")
                For Each Proces In Chromedrivers
                    Form1.ShowWindow(Proces.MainWindowHandle.ToInt32, 0)
                Next
                For c = 1 To 1000
                    System.Windows.Forms.Application.DoEvents()
                Next
                Me.Activate()
                TextBox1.Focus()
                Try
                    driver3.Navigate.GoToUrl("https://translate.google.cz/?hl=cs#view=home&op=translate&sl=en&tl=cs")
                Catch ex As Exception
                    RichTextBox1.AppendText(vbNewLine + "Došlo k chybě při načítání automatického překladače1. " + ex.Message + vbNewLine)
                    RichTextBox1.ScrollToCaret()
                End Try

                For c = 1 To 1000
                    System.Windows.Forms.Application.DoEvents()
                Next

                Dim Tlacitka As ReadOnlyCollection(Of IWebElement) = driver3.FindElements(By.CssSelector("[" + kOdesliDoprostred.Replace(Chr(34), "'") + "]"))
                For d = 1 To 100
                    Tlacitka = driver3.FindElements(By.CssSelector("[" + kOdesliDoprostred.Replace(Chr(34), "'") + "]"))
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Application.DoEvents()
                    If Tlacitka.Count > 0 Then Exit For
                Next

                If Tlacitka.Count > 0 Then driver3.ExecuteJavaScript("arguments[0].click();", Tlacitka(Tlacitka.Count - 1))

                For d = 1 To 10000
                    System.Windows.Forms.Application.DoEvents()
                Next
                Dim Tlacitka2 As ReadOnlyCollection(Of IWebElement) = driver3.FindElements(By.CssSelector("[data-language-code='en']"))
                For d = 1 To 1000
                    Tlacitka2 = driver3.FindElements(By.CssSelector("[data-language-code='en']"))
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Application.DoEvents()
                    If Tlacitka2.Count > 0 Then Exit For
                Next
                ' Unlike driver4, only the first en element is clicked here.
                If Tlacitka2.Count > 0 Then driver3.ExecuteJavaScript("arguments[0].click();", Tlacitka2(0))
            End If
            ' Timer6 polls driver4 every second through PreneseniPrekladu.
            Timer6.Start()
        Catch ex As Exception
            RichTextBox1.AppendText(vbNewLine + "Došlo k chybě při otevírání překladačů. " + ex.Message + vbNewLine)
            RichTextBox1.ScrollToCaret()
        End Try
        Me.Activate()
        TextBox1.Focus()
        Button1.Enabled = True
    End Sub
    ''' <summary>
    ''' Turns dictation on or off. If a dictation session is still alive it is only restarted and
    ''' cleared; if its window handle cannot be read, the session is quit and a new one is built.
    ''' The checkbox stays disabled while this runs.
    ''' </summary>
    Private Sub MikrofonOnOff(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        CheckBox1.Enabled = False

        If CheckBox1.Checked = True Then
            Form1.CheckBox4.Checked = False
            If IsNothing(driver2) = False Then
                Try
                    If IsNothing(driver2.CurrentWindowHandle) = False Then
                        StartStop()
                        VymazDiktat()
                        Timer4.Start()
                        If CheckBox2.Checked = True Then
                            ProgressBar1.Visible = True
                        Else
                            ProgressBar1.Visible = False
                        End If
                        Label4.Visible = True
                        Label4.Text = "***"
                        Me.Activate()
                        TextBox1.Focus()
                        CheckBox1.Enabled = True
                        Exit Sub
                    End If
                Catch ex As Exception
                    Try
                        driver2.Quit()
                    Catch ex2 As Exception
                    End Try
                End Try
            End If

            ' Form1 stays on top while the new dictation browser starts and is set back to False
            ' once setup is done.
            Form1.TopMost = True
            Dim options As ChromeOptions = New ChromeOptions()
            options.AddArguments("--disable-web-security")
            options.AddArguments("--disable-gpu")
            options.UnhandledPromptBehavior = UnhandledPromptBehavior.Accept
            options.AddArguments("allow-file-access-from-files")
            options.AddArguments("use-fake-device-for-media-stream")
            options.AddArguments("use-fake-ui-for-media-stream")
            options.AddArguments("--window-size=1024,768")

            Try
                driver2 = New ChromeDriver(options)
            Catch ex As Exception
                RichTextBox1.AppendText(vbNewLine + "Došlo k chybě při inicializaci Speech to Text. " + ex.Message + vbNewLine)
                RichTextBox1.ScrollToCaret()
            End Try
            Dim Chromedrivers As Process() = Process.GetProcessesByName("chromedriver")
            For Each Proces In Chromedrivers
                Form1.ShowWindow(Proces.MainWindowHandle.ToInt32, 0)
            Next
            For c = 1 To 1000
                System.Windows.Forms.Application.DoEvents()
            Next
            Me.Activate()
            TextBox1.Focus()
            Try
                driver2.Navigate.GoToUrl("https://www.speechtexter.com/")
            Catch ex As Exception
                RichTextBox1.AppendText(vbNewLine + "Došlo k chybě při načítání Speech to Text. " + ex.Message + vbNewLine)
                RichTextBox1.ScrollToCaret()
            End Try
            For c = 1 To 1000
                System.Windows.Forms.Application.DoEvents()
            Next

            ' Same window search as for the chat page: SpeechProcID is non-zero only if the loop
            ' broke right after a matching title.
            For d = 1 To 10000
                Dim processlist As Process() = Process.GetProcessesByName("chrome")
                For Each Browser In processlist
                    If Browser.MainWindowTitle.Contains("SpeechTexter") Then
                        SpeechProcID = Browser.Id
                    Else
                        SpeechProcID = 0
                    End If
                    If SpeechProcID > 0 Then Exit For
                    System.Windows.Forms.Application.DoEvents()
                Next
                If SpeechProcID > 0 Then Exit For
            Next
            Me.Activate()
            TextBox1.Focus()


            If SpeechProcID = 0 Then
                RichTextBox1.AppendText("Nepodařilo se navázat spojení se Speech to Text modulem. Mikrofon teď nelze aktivovat. ")
                ' Unchecking raises this handler again, which runs the Else branch and re-enables
                ' the checkbox before this Exit Sub.
                CheckBox1.Checked = False
                Exit Sub
            End If

            For c = 1 To 4000
                System.Windows.Forms.Application.DoEvents()
            Next

            Form1.ShowWindow(Process.GetProcessById(SpeechProcID).MainWindowHandle.ToInt32, 0)
            ' Opens the language list and selects the en-us entry if it appears.
            Dim Jazyk As ReadOnlyCollection(Of IWebElement) = driver2.FindElements(By.Id("b-lang"))
            For d = 1 To 10000
                Jazyk = driver2.FindElements(By.Id("b-lang"))
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                If Jazyk.Count > 0 Then Exit For
            Next
            If Jazyk.Count > 0 Then
                driver2.ExecuteJavaScript("arguments[0].click();", Jazyk(0))
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                Dim OriginalJazyk As ReadOnlyCollection(Of IWebElement) = driver2.FindElements(By.CssSelector("[data-code='en-us']"))
                If OriginalJazyk.Count > 0 Then driver2.ExecuteJavaScript("arguments[0].click();", OriginalJazyk(0))

            End If

            Form1.TopMost = False
            ' Baselines PosledniAkce, so MainMikrofon does not treat input made before this moment
            ' as manual editing.
            lastInputInf.cbSize = Marshal.SizeOf(lastInputInf)
            If GetLastInputInfo(lastInputInf) Then
                PosledniAkce = lastInputInf.dwTime
            End If
            StartStop()
            PosledniNacteno = ""
            Timer4.Start()
            If CheckBox2.Checked = True Then
                ProgressBar1.Visible = True
            Else
                ProgressBar1.Visible = False
            End If
            Label4.Visible = True
            Label4.Text = "***"

            Me.Activate()
            TextBox1.Focus()
        Else
            ' Clicking the mic again switches it off; Timer4 stops, so the dictated text is no
            ' longer copied in.
            StartStop()
            Timer4.Stop()
            ProgressBar1.Visible = False
            Label4.Visible = False
            Label4.Text = ""

            Me.Activate()
            TextBox1.Focus()
        End If
        CheckBox1.Enabled = True
    End Sub

    ''' <summary>
    ''' Timer4 handler, every 500 ms while dictation is on. New dictated text replaces the box;
    ''' unchanged text with delayed send enabled counts ticks toward sending. Example: TrackBar1 at
    ''' 4 needs 8 unchanged ticks, about 4 s of silence, and ProgressBar1 counts down from 8 to 0.
    ''' </summary>
    Private Sub MainMikrofon(sender As Object, e As EventArgs) Handles Timer4.Tick

        If BeziMikrofon = True Then Exit Sub
        BeziMikrofon = True
        Try

            If CheckBox1.Checked = True Then
                ' The last paragraph with this class holds the current dictation; with none found,
                ' the tick exits.
                Dim MluvimNa As ReadOnlyCollection(Of IWebElement) = driver2.FindElements(By.CssSelector("[class='p_edit dir_LTR']"))
                For d = 1 To 5000
                    MluvimNa = driver2.FindElements(By.CssSelector("[class='p_edit dir_LTR']"))
                    System.Windows.Forms.Application.DoEvents()
                    If MluvimNa.Count > 0 Then Exit For
                Next
                If MluvimNa.Count = 0 Then
                    BeziMikrofon = False
                    Exit Sub
                End If

                lastInputInf.cbSize = Marshal.SizeOf(lastInputInf)
                If GetLastInputInfo(lastInputInf) Then
                    ' Any keyboard or mouse input since the last reading counts as manual editing:
                    ' the counter is reset and stops growing until new dictation arrives.
                    If PosledniAkce <> lastInputInf.dwTime Then

                        PosledniAkce = lastInputInf.dwTime
                        RucniEditace = True
                        CitacBezezmeny = 0
                        ProgressBar1.Value = TrackBar1.Value * 2 - CitacBezezmeny

                    End If
                End If
                If PosledniNacteno <> MluvimNa(MluvimNa.Count - 1).Text Then
                    PosledniNacteno = MluvimNa(MluvimNa.Count - 1).Text
                    ' Writing the box raises TextChanged, which also resets CitacBezezmeny to 0.
                    TextBox1.Text = PosledniNacteno
                    TextBox1.SelectionStart = TextBox1.Text.Length
                    RucniEditace = False
                Else
                    ' The counter only grows when the box is non-empty, not being edited by hand,
                    ' and delayed send is checked; otherwise the line waits for Enter.
                    If RucniEditace = False And TextBox1.Text <> "" And CheckBox2.Checked = True Then CitacBezezmeny += 1
                    ProgressBar1.Value = TrackBar1.Value * 2 - CitacBezezmeny
                End If
                ' Same send sequence as Enter in TextBox1_KeyDown, after which the counter starts
                ' over.
                If CitacBezezmeny >= TrackBar1.Value * 2 Then
                    PosledniHistory += 1
                    If PosledniHistory > History.GetUpperBound(0) Then ReDim Preserve History(PosledniHistory * 2)
                    History(PosledniHistory) = TextBox1.Text
                    Ukazatel = PosledniHistory + 1
                    Odesli()
                    VymazDiktat()
                    CitacBezezmeny = 0
                End If
                ' Copies the dictation page's status text into Label4.
                Dim Status As ReadOnlyCollection(Of IWebElement) = driver2.FindElements(By.Id("speech-display"))
                For d = 1 To 10000
                    Status = driver2.FindElements(By.Id("speech-display"))
                    System.Windows.Forms.Application.DoEvents()
                    If Status.Count > 0 Then Exit For
                Next
                If Status.Count > 0 Then
                    Label4.Text = Status(0).Text
                End If
            End If


        Catch ex As Exception
            Try
                RichTextBox1.AppendText(vbNewLine + "Došlo k chybě při komunikaci se Speech To Text. Vypínám mikrofon. " + ex.Message + vbNewLine)
                CheckBox1.Checked = False
                Timer4.Stop()
                RichTextBox1.ScrollToCaret()
            Catch ex2 As Exception
            End Try
        End Try
        BeziMikrofon = False
    End Sub
    ' Sends TextBox1's line to the chat page (the input in the chat container) and clears the box;
    ' Odentrovano keeps the cleared box from being sent to the translator.
    Public Sub Odesli()
        Try
            Dim Vstup As ReadOnlyCollection(Of IWebElement) = Chat(0).FindElements(By.CssSelector("input[type='text'], textarea"))
            If Vstup.Count > 0 Then Vstup(0).SendKeys(TextBox1.Text.Trim() + OpenQA.Selenium.Keys.Enter)
        Catch ex As Exception
            RichTextBox1.AppendText(vbNewLine + "Došlo k chybě při odesílání zprávy umělé inteligenci. " + ex.Message + vbNewLine)
            RichTextBox1.ScrollToCaret()
        End Try
        Odentrovano = True
        TextBox1.Text = ""
    End Sub
    ''' <summary>
    ''' Clicks the dictation page's mic button, which toggles recording; callers pair calls to
    ''' switch it off and on again.
    ''' </summary>
    Public Sub StartStop()
        Try
            Dim Mikrofon As ReadOnlyCollection(Of IWebElement) = driver2.FindElements(By.Id("mic"))
            For d = 1 To 5000
                Mikrofon = driver2.FindElements(By.Id("mic"))
                System.Windows.Forms.Application.DoEvents()
                If Mikrofon.Count > 0 Then Exit For
            Next
            If Mikrofon.Count > 0 Then
                driver2.ExecuteJavaScript("arguments[0].click();", Mikrofon(0))
            End If
        Catch ex As Exception
            RichTextBox1.AppendText("*")
        End Try
    End Sub
    ''' <summary>
    ''' Clears the dictation page and then restarts recording through Timer7, Timer8 and Timer9.
    ''' Timer4 is stopped around the delete click, so a poll cannot read the old text in between,
    ''' and PosledniNacteno is reset to match the emptied page.
    ''' </summary>
    Public Sub VymazDiktat()
        Try
            If CheckBox1.Checked = True Then

                Dim Vymazat As ReadOnlyCollection(Of IWebElement) = driver2.FindElements(By.Id("b-delete"))
                For d = 1 To 10000
                    Vymazat = driver2.FindElements(By.Id("b-delete"))
                    System.Windows.Forms.Application.DoEvents()
                    If Vymazat.Count > 0 Then Exit For
                Next
                Timer4.Stop()
                If Vymazat.Count > 0 Then
                    driver2.ExecuteJavaScript("arguments[0].click();", Vymazat(0))
                    PosledniNacteno = ""
                End If
                Timer4.Start()
                Timer7.Start()

            End If
        Catch ex As Exception
            RichTextBox1.AppendText("*")
        End Try
    End Sub
    ''' <summary>
    ''' First step of the restart chain: toggles the mic, then Timer8 toggles it again 200 ms later.
    ''' </summary>
    Private Sub RestartMic1(sender As Object, e As EventArgs) Handles Timer7.Tick
        Timer7.Stop()
        StartStop()
        Timer8.Start()
    End Sub
    Private Sub RestartMic2(sender As Object, e As EventArgs) Handles Timer8.Tick

        Timer8.Stop()
        StartStop()
        Timer9.Start()
    End Sub
    ''' <summary>
    ''' Checks for the pulsing recording element. If it is missing while the mic is checked and no
    ''' reply is being spoken, Timer8 is started again, so the mic is toggled and rechecked every
    ''' 200 ms until recording shows as active.
    ''' </summary>
    Private Sub RestartMic3(sender As Object, e As EventArgs) Handles Timer9.Tick
        Timer9.Stop()
        Try
            Dim Mikrofon As ReadOnlyCollection(Of IWebElement) = driver2.FindElements(By.Id("mic"))
            For d = 1 To 10000
                Mikrofon = driver2.FindElements(By.Id("mic"))
                System.Windows.Forms.Application.DoEvents()
                If Mikrofon.Count > 0 Then Exit For
            Next
            If Mikrofon.Count > 0 Then
                Dim JeStopka As ReadOnlyCollection(Of IWebElement) = driver2.FindElements(By.CssSelector("[class='wave effect-pulse']"))

                If JeStopka.Count = 0 And CheckBox1.Checked And Not Form1.Mluvi Then
                    Timer8.Start()
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            RichTextBox1.AppendText("*RM3*" + vbNewLine)
            RichTextBox1.ScrollToCaret()
        End Try
    End Sub
    ''' <summary>
    ''' Writes the box text into the current dictation paragraph so that further dictation continues
    ''' from the edited text. Spaces become non-breaking (Chr(160)) because HTML collapses ordinary
    ''' repeated and trailing spaces. End moves the caret after the text, and PosledniNacteno is
    ''' updated so MainMikrofon does not read the text back as new dictation.
    ''' </summary>
    Public Sub NastavDiktat()
        Try
            If CheckBox1.Checked = True Then
                Dim MluvimNa As ReadOnlyCollection(Of IWebElement) = driver2.FindElements(By.CssSelector("[class='p_edit dir_LTR']"))
                For d = 1 To 10000
                    MluvimNa = driver2.FindElements(By.CssSelector("[class='p_edit dir_LTR']"))
                    System.Windows.Forms.Application.DoEvents()
                    If MluvimNa.Count > 0 Then Exit For
                Next
                Timer4.Stop()
                If MluvimNa.Count > 0 Then
                    driver2.ExecuteJavaScript("arguments[0].textContent = arguments[1];", MluvimNa(MluvimNa.Count - 1), TextBox1.Text.Replace(" ", Chr(160)))
                    If TextBox1.Text.Length > 0 Then MluvimNa(MluvimNa.Count - 1).SendKeys(OpenQA.Selenium.Keys.End)
                    PosledniNacteno = TextBox1.Text
                End If
                Timer4.Start()
            End If
        Catch ex As Exception
            RichTextBox1.AppendText("*")
        End Try
    End Sub
    ''' <summary>
    ''' Puts the given text into driver3's input box. Assigning value from script raises no input
    ''' event, so typing a space and a backspace makes the page see the change. A lost browser
    ''' closes both translators.
    ''' </summary>
    Public Sub NastavPrekladBot(Text As String)
        Try
            If IsNothing(driver3) = False Then
                Dim mistoprekladu As ReadOnlyCollection(Of IWebElement) = Nothing
                For d = 1 To 1000000
                    mistoprekladu = driver3.FindElements(By.CssSelector("[class='er8xn']"))
                    System.Windows.Forms.Application.DoEvents()
                    If mistoprekladu.Count > 0 Then Exit For
                Next

                If mistoprekladu.Count > 0 Then
                    driver3.ExecuteJavaScript("arguments[0].value = arguments[1];", mistoprekladu(0), Text)
                    mistoprekladu(0).SendKeys(" " + OpenQA.Selenium.Keys.Backspace)
                End If
            End If
        Catch ex As Exception
            If ex.Message.ToLower.Contains("chrome not reachable") Then ZavriPrekladace()
        End Try
    End Sub
    ''' <summary>
    ''' Same as NastavPrekladBot but sends the current box text; called after each edit from
    ''' PoZmeneTextu.
    ''' </summary>
    Public Sub NastavPrekladEdit()
        Try
            If IsNothing(driver3) = False Then
                Dim mistoprekladu As ReadOnlyCollection(Of IWebElement) = Nothing
                For d = 1 To 1000000
                    mistoprekladu = driver3.FindElements(By.CssSelector("[class='er8xn']"))
                    System.Windows.Forms.Application.DoEvents()
                    If mistoprekladu.Count > 0 Then Exit For
                Next

                If mistoprekladu.Count > 0 Then
                    driver3.ExecuteJavaScript("arguments[0].value = arguments[1];", mistoprekladu(0), TextBox1.Text)
                    mistoprekladu(0).SendKeys(" " + OpenQA.Selenium.Keys.Backspace)
                End If
            End If
        Catch ex As Exception
            If ex.Message.ToLower.Contains("chrome not reachable") Then ZavriPrekladace()
        End Try
    End Sub

    ''' <summary>
    ''' Timer6 handler: joins the inner text of every result segment on driver4 with spaces and
    ''' writes it into TextBox1 only when it differs from the last copy, so an unchanged translation
    ''' does not keep raising TextChanged.
    ''' </summary>
    Private Sub PreneseniPrekladu(sender As Object, e As EventArgs) Handles Timer6.Tick

        Try
            Dim celkovyPreklad As String = ""
            If IsNothing(driver4) = False Then
                Dim textyprekladu As ReadOnlyCollection(Of IWebElement) = Nothing
                textyprekladu = driver4.FindElements(By.CssSelector("[jsname='W297wb']"))
                If textyprekladu.Count > 0 Then
                    For Each pism In textyprekladu
                        celkovyPreklad += pism.GetAttribute("innerText") + " "
                    Next
                    If celkovyPreklad <> MinulyPreklad Then
                        TextBox1.Text = celkovyPreklad.Trim()
                        MinulyPreklad = celkovyPreklad
                    End If
                End If
            End If
        Catch ex As Exception
            If ex.Message.ToLower.Contains("chrome not reachable") Then ZavriPrekladace()
        End Try


    End Sub

    ''' <summary>
    ''' The countdown bar is shown only while dictation and delayed send are both on.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
        If CheckBox1.Checked = True And CheckBox2.Checked = True Then
            ProgressBar1.Visible = True
        Else
            ProgressBar1.Visible = False
        End If
        Me.Activate()
        TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' Keeps the bar's range at the number of silent ticks needed, e.g. 7 gives 14 ticks, about 7
    ''' s.
    ''' </summary>
    Private Sub TrackBar1_Scroll(sender As Object, e As EventArgs) Handles TrackBar1.Scroll
        ProgressBar1.Maximum = TrackBar1.Value * 2
        Me.Activate()
        TextBox1.Focus()
    End Sub

    Private Sub Link_Clicked(sender As Object, e As LinkClickedEventArgs) Handles RichTextBox1.LinkClicked
        Dim adresa As Uri = Nothing
        If Not Uri.TryCreate(e.LinkText, UriKind.Absolute, adresa) Then
            Uri.TryCreate("http://" + e.LinkText, UriKind.Absolute, adresa)
        End If
        If adresa IsNot Nothing AndAlso (adresa.Scheme = Uri.UriSchemeHttp OrElse adresa.Scheme = Uri.UriSchemeHttps OrElse adresa.Scheme = Uri.UriSchemeMailto) Then
            Process.Start(adresa.AbsoluteUri)
        End If
        Me.Activate()
        TextBox1.Focus()
    End Sub
    ''' <summary>
    ''' Closes and quits both translator sessions, ignoring errors, and sets them to Nothing, so the
    ''' translation calls skip them and the next button click builds new ones.
    ''' </summary>
    Public Sub ZavriPrekladace()
        Timer6.Stop()
        Try
            driver3.Close()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
        End Try
        Try
            driver3.Quit()
        Catch ex As Exception
        End Try
        driver3 = Nothing
        Try
            driver4.Close()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
        End Try
        Try
            driver4.Quit()
        Catch ex As Exception
        End Try
        driver4 = Nothing
    End Sub

    ''' <summary>
    ''' Stops the polling timers and shuts down every browser session; each call sits in its own
    ''' Try, so a session that was never created or is already gone does not stop the others from
    ''' closing.
    ''' </summary>
    Private Sub Form2_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Timer1.Stop()
        Timer2.Stop()
        Timer3.Stop()
        Timer4.Stop()
        Timer5.Stop()
        Timer6.Stop()
        Try
            driver1.Close()
            driver1.Close()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
        End Try
        Try
            driver1.Quit()
        Catch ex As Exception
        End Try

        Try
            driver2.Close()
            driver2.Close()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
        End Try
        Try
            driver2.Quit()
        Catch ex As Exception
        End Try

        Try
            driver3.Close()
            driver3.Close()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
        End Try
        Try
            driver3.Quit()
        Catch ex As Exception
        End Try

        Try
            driver4.Close()
            driver4.Close()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
        End Try
        Try
            driver4.Quit()
        Catch ex As Exception
        End Try


        Try
            ' Returns focus to Form1 and its browser process once this window closes.
            Form1.TopMost = True
            AppActivate(Form1.BrowserProcID)
        Catch ex As Exception
        End Try


    End Sub
End Class
