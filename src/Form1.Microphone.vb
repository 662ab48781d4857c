Imports System.IO
Imports System.Threading
Imports System.Collections.ObjectModel
Imports OpenQA.Selenium
Imports OpenQA.Selenium.Chrome
Imports OpenQA.Selenium.Firefox
Imports OpenQA.Selenium.Edge
Imports OpenQA.Selenium.Safari
Imports OpenQA.Selenium.IE
Imports OpenQA.Selenium.Support.UI
Imports OpenQA.Selenium.Chromium
Imports OpenQA.Selenium.Support.Extensions


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Second, separate Chrome session that holds the speech-to-text page; MikrofonOnOff creates
    ''' it, and reuses it while its window can still be reached.
    ''' </summary>
    Private driver2 As IWebDriver
    ''' <summary>
    ''' Id of the chrome process whose main window title contains "SpeechTexter"; 0 means no such
    ''' process was found during the last search.
    ''' </summary>
    Private SpeechProcID As Integer
    ''' <summary>
    ''' When True, the ShowWindow call on the speech window is skipped, so that window keeps its
    ''' current state.
    ''' </summary>
    Private Ladeni As Boolean
    ''' <summary>
    ''' Cleared together with PosledniSlovickaCounter by MikrofonReset so counting starts again from
    ''' an empty state.
    ''' </summary>
    Private PosledniPreneseno As String
    Private PosledniSlovickaCounter As Integer
    ''' <summary>
    ''' CSS selector used with driver.FindElements to locate the answer field on the lesson page.
    ''' </summary>
    Private TextovePoleSOdpovedi As String

    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Timer5 As System.Windows.Forms.Timer
    Friend WithEvents Timer6 As System.Windows.Forms.Timer
    Friend WithEvents TrackBar2 As TrackBar

    ''' <summary>
    ''' CheckBox4 stays disabled for the whole run, because the many DoEvents loops below process
    ''' clicks and could otherwise re-enter this method; each Exit Sub path re-enables it itself,
    ''' since those paths skip the last line.
    ''' </summary>
    Private Sub MikrofonOnOff(sender As Object, e As EventArgs) Handles CheckBox4.CheckedChanged
        CheckBox4.Enabled = False
        RichTextBox1.Focus()
        Try
            AppActivate(BrowserProcID)
        Catch ex As Exception

        End Try
        ' Checked means turn voice input on: reuse or start the speech browser, select US English,
        ' then show the dictation controls; unchecked turns it off.
        If CheckBox4.Checked Then
            Form2.CheckBox1.Checked = False

            If Not IsNothing(driver2) Then
                Try
                    ' CurrentWindowHandle throws once the session's browser is gone, which sends
                    ' control to the cleanup below and then on to creating a new driver.
                    If Not IsNothing(driver2.CurrentWindowHandle) Then
                        TextBox1.Text = ""
                        TextBox2.Text = ""
                        TextBox3.Text = ""
                        TextBox4.Text = ""
                        TextBox1.Visible = True
                        TextBox2.Visible = True
                        TextBox3.Visible = True
                        PictureBox1.Visible = True
                        TextBox4.Visible = True
                        TrackBar2.Visible = True
                        Button2.Visible = True
                        CheckBox4.Enabled = True
                        Timer7.Start()
                        Timer2.Start()
                        Exit Sub
                    End If
                Catch ex As Exception
                    ' Close and Quit each sit in their own Try, so if one fails the other still
                    ' runs; the DoEvents calls between them keep the form responsive.
                    Try
                        driver2.Close()
                    Catch ex2 As Exception
                    End Try
                    Application.DoEvents()
                    Application.DoEvents()
                    Application.DoEvents()
                    Application.DoEvents()
                    Application.DoEvents()
                    Try
                        driver2.Quit()
                    Catch ex3 As Exception
                    End Try
                End Try
            End If


            ' The options include a fixed 1024x768 window and auto-dismissal of any unexpected
            ' JavaScript dialog, so a prompt cannot block later driver commands.
            Dim options As New ChromeOptions()
            options.AddArguments("--disable-web-security")
            options.AddArguments("--disable-gpu")
            options.UnhandledPromptBehavior = UnhandledPromptBehavior.Dismiss
            options.AddArguments("allow-file-access-from-files")
            options.AddArguments("use-fake-device-for-media-stream")
            options.AddArguments("use-fake-ui-for-media-stream")
            options.AddArguments("--window-size=1024,768")
            Try
                driver2 = New ChromeDriver(options)

            Catch ex2 As Exception
                ' If startup fails, the error is logged, the checkbox is reset to off and any
                ' driver object left in driver2 is released before leaving.
                RichTextBox1.AppendText(Chr(13) & Chr(10) & "Došlo k chybě při inicializaci Speech to Text. " & ex2.Message & Chr(13) & Chr(10))
                RichTextBox1.ScrollToCaret()
                CheckBox4.Enabled = True
                CheckBox4.Checked = False
                Try
                    driver2.Close()
                Catch ex3 As Exception
                End Try
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                Try
                    driver2.Quit()
                Catch ex4 As Exception
                End Try
                Exit Sub
            End Try
            ' This loop covers every process named chromedriver on the machine, not only the one
            ' just started, and passes each main window handle to ShowWindow with 0.
            For Each p As Process In Process.GetProcessesByName("chromedriver")
                ShowWindow(p.MainWindowHandle.ToInt32, 0)
            Next
            ' A delay that keeps the UI pumping messages; its real length depends on the message
            ' queue, not on a fixed time.
            For i As Integer = 1 To 1000
                Application.DoEvents()
            Next
            Try
                AppActivate(BrowserProcID)
            Catch ex As Exception
            End Try


            Try
                driver2.Navigate().GoToUrl("https://www.speechtexter.com/")
            Catch ex2 As Exception
                RichTextBox1.AppendText(Chr(13) & Chr(10) & "Došlo k chybě při načítání Speech to Text." & " Pro práci s hlasovým vstupem je třeba mít ve Chrome zvolený výchozí profil. " & "Nemáte-li, zavřete DuoBooster, pusťte Chrome, na úvodní obrazovce odškrtněte """ & "Zobrazit při spuštění"" (vpravo dole), vyberte váš profil, zavřete Chrome, znovu pusťte DuoBooster. " & ex2.Message & Chr(13) & Chr(10))
                RichTextBox1.ScrollToCaret()
                CheckBox4.Enabled = True
                CheckBox4.Checked = False
                Try
                    driver2.Close()
                Catch ex3 As Exception
                End Try
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                Try
                    driver2.Quit()
                Catch ex4 As Exception
                End Try
                Exit Sub
            End Try
            For i As Integer = 1 To 1000
                Application.DoEvents()
            Next


            ' SpeechProcID is set again for each process: a non-matching title writes 0, and a
            ' match stores that process's id and leaves both loops. Example: titles "New Tab" then
            ' "SpeechTexter - ..." give 0 and then that second process's id. The outer loop
            ' retries the whole scan up to 10000 times while the window title is still loading.
            For i As Integer = 1 To 10000
                For Each p As Process In Process.GetProcessesByName("chrome")
                    If p.MainWindowTitle.Contains("SpeechTexter") Then SpeechProcID = p.Id Else SpeechProcID = 0
                    If SpeechProcID > 0 Then Exit For
                    Application.DoEvents()
                Next
                If SpeechProcID > 0 Then Exit For
            Next
            If SpeechProcID = 0 Then
                RichTextBox1.AppendText("Nepodařilo se navázat spojení se Speech to Text modulem. Mikrofon teď nelze aktivovat. ")
                RichTextBox1.ScrollToCaret()
                CheckBox4.Enabled = True
                CheckBox4.Checked = False
                Try
                    driver2.Close()
                Catch ex As Exception
                End Try
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                Try
                    driver2.Quit()
                Catch ex As Exception
                End Try
                Exit Sub
            End If


            ' Another message-pumping delay before the speech window is passed to ShowWindow.
            For i As Integer = 1 To 6000
                Application.DoEvents()
            Next
            If Not Ladeni Then ShowWindow(Process.GetProcessById(SpeechProcID).MainWindowHandle.ToInt32, 0)

            ' FindElements returns an empty collection instead of throwing when nothing matches,
            ' so Count can be polled up to 10000 times until the language button appears.
            Dim PotvrzeniPageVysloNahoru As ReadOnlyCollection(Of IWebElement) = driver2.FindElements(By.Id("b-language"))
            For i As Integer = 1 To 10000
                PotvrzeniPageVysloNahoru = driver2.FindElements(By.Id("b-language"))
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                If PotvrzeniPageVysloNahoru.Count > 0 Then Exit For
            Next
            If PotvrzeniPageVysloNahoru.Count > 0 Then
                ' The click is made through JavaScript, which does not depend on the element being
                ' visible or uncovered in the browser window.
                driver2.ExecuteJavaScript("arguments[0].click();", PotvrzeniPageVysloNahoru(0))
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()

                ' The entry with data-code en-us is looked for only after the language button is
                ' clicked. The success message is logged only when both elements are found; if
                ' either is missing, the controls below are still shown with no message.
                Dim PotvrzeniPageVysloNahoru2 As ReadOnlyCollection(Of IWebElement) = driver2.FindElements(By.CssSelector("[data-code='en-us']"))
                If PotvrzeniPageVysloNahoru2.Count > 0 Then
                    driver2.ExecuteJavaScript("arguments[0].click();", PotvrzeniPageVysloNahoru2(0))
                    RichTextBox1.AppendText(Chr(13) & Chr(10) & "Hlasový vstup byl úspěšně iniciován." & Chr(13) & Chr(10) & Chr(13) & Chr(10))
                    RichTextBox1.ScrollToCaret()
                End If
            End If

            TextBox1.Text = ""
            TextBox2.Text = ""
            TextBox3.Text = ""
            TextBox4.Text = ""
            TextBox1.Visible = True
            TextBox2.Visible = True
            TextBox3.Visible = True
            PictureBox1.Visible = True
            ' PictureBox2 is shown only when CheckBox6 is checked; the branch that reuses an
            ' existing session above never sets it.
            If CheckBox6.Checked Then PictureBox2.Visible = True
            TextBox4.Visible = True
            TrackBar2.Visible = True
            Button2.Visible = True
            Timer7.Start()
            Timer2.Start()
        Else
            ' Turning off calls StartStop and stops Timer5, then clears and hides the dictation
            ' controls; driver2 is left open, so a later switch-on can reuse it.
            StartStop()
            Timer5.Stop()
            TextBox1.Text = ""
            TextBox2.Text = ""
            TextBox3.Text = ""
            TextBox4.Text = ""
            TextBox1.Visible = False
            TextBox2.Visible = False
            TextBox3.Visible = False
            PictureBox1.Visible = False
            TextBox4.Visible = False
            TrackBar2.Visible = False
            Button2.Visible = False
        End If
        CheckBox4.Enabled = True
    End Sub


    ''' <summary>
    ''' Handles Button2.Click: it resets the transfer state and empties the lesson's answer field so
    ''' dictation can start again.
    ''' </summary>
    Private Sub MikrofonReset(sender As Object, e As EventArgs) Handles Button2.Click
        Try
            AppActivate(BrowserProcID)
        Catch ex As Exception
        End Try
        PosledniSlovickaCounter = 0
        PosledniPreneseno = ""
        TextBox3.Text = ""
        Try
            Dim odpovedniPole As ReadOnlyCollection(Of IWebElement) = driver.FindElements(By.CssSelector(TextovePoleSOdpovedi))
            If odpovedniPole.Count > 0 Then
                ' Each pass presses End, then Shift+Home to select back to the start of the
                ' caret's line, and then deletes the selection. In a multi-line field one pass
                ' removes only the current line, so three passes clear up to three lines; in a
                ' one-line input the later passes find it already empty.
                odpovedniPole(0).SendKeys(OpenQA.Selenium.Keys.End + OpenQA.Selenium.Keys.Shift + OpenQA.Selenium.Keys.Home)
                odpovedniPole(0).SendKeys(OpenQA.Selenium.Keys.Delete)
                odpovedniPole(0).SendKeys(OpenQA.Selenium.Keys.End + OpenQA.Selenium.Keys.Shift + OpenQA.Selenium.Keys.Home)
                odpovedniPole(0).SendKeys(OpenQA.Selenium.Keys.Delete)
                odpovedniPole(0).SendKeys(OpenQA.Selenium.Keys.End + OpenQA.Selenium.Keys.Shift + OpenQA.Selenium.Keys.Home)
                odpovedniPole(0).SendKeys(OpenQA.Selenium.Keys.Delete)
            End If
        Catch ex As Exception
        End Try

        ' These timer changes run after the clearing attempt, whether or not the field was found.
        Timer5.Stop()
        Timer6.Start()
        Timer2.Start()
    End Sub

End Class
