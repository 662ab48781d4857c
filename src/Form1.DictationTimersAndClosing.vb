Imports System.Runtime.InteropServices
Imports OpenQA.Selenium
Imports OpenQA.Selenium.Support.Extensions

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' konec gates FormClosing. While it is False, a close request runs the full shutdown and save.
    ''' The handler's last loop waits for it to become True again.
    ''' </summary>
    Public konec As Boolean

    ''' <summary>
    ''' SkoreUlozeno is set once the Score row has been added. Any later close request then skips
    ''' the whole save path.
    ''' </summary>
    Private SkoreUlozeno As Boolean

    ''' <summary>
    ''' PridanoVet is the count written into the Cesky column of the Score row. A value of zero
    ''' means no Score row is added at all.
    ''' </summary>
    Public PridanoVet As Integer
    Dim BankaSlov As Boolean
    Dim PosledniNacteno As String
    Dim PreviewMikrofon As String
    Dim PreviewMikrofonAll As String

    ''' <summary>
    ''' Timer9 compares the entry of NalezenoRep at index Vybrano with the answer field's text.
    ''' </summary>
    Dim NalezenoRep As String()
    Dim Vybrano As Integer
    Dim Zpracovano As Boolean
    Dim pomocny As String
    Dim AdresaMinule As String
    Dim PosledniDovednost As Integer

    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents Timer8 As System.Windows.Forms.Timer
    Friend WithEvents Timer9 As System.Windows.Forms.Timer
    Friend WithEvents Timer10 As System.Windows.Forms.Timer
    Friend WithEvents Timer12 As System.Windows.Forms.Timer
    Friend WithEvents Timer13 As System.Windows.Forms.Timer
    Friend WithEvents Timer14 As System.Windows.Forms.Timer

    ''' <summary>
    ''' Timer9 is one-shot. It checks that the dictated text matches the chosen alternative and then
    ''' clicks the check button. On success it hands over to Timer10 to press continue.
    ''' </summary>
    Private Sub Timer9_Tick(sender As Object, e As EventArgs) Handles Timer9.Tick
        'kontrola jestli nalezene alternativy odpovidaji textu
        Timer9.Stop()
        Try

            ' read system inactivity time

            lastInputInf.cbSize = Marshal.SizeOf(lastInputInf)

            ' If the user has typed or moved the mouse since PosledniAkce was recorded, the
            ' handler exits. Because Exit Sub leaves from inside the Try, Timer10 is not started
            ' either.
            If GetLastInputInfo(lastInputInf) Then

                If PosledniAkce <> lastInputInf.dwTime Then Exit Sub

            End If

            Dim elements As System.Collections.ObjectModel.ReadOnlyCollection(Of IWebElement) = driver.FindElements(By.CssSelector(TextovePoleSOdpovedi))

            ' In word-bank mode the text comparison is skipped. Otherwise a mismatch logs "*" and
            ' a missing answer field logs "**", and both stop the sequence. The comparison ignores
            ' case, so "Hello" matches "hello".
            If BankaSlov = False Then
                If elements.Count > 0 Then
                    If NalezenoRep(Vybrano).ToLower <> elements.Item(0).Text.ToLower Then
                        RichTextBox1.AppendText("*" & vbNewLine)
                        Exit Sub
                    End If
                Else
                    RichTextBox1.AppendText("**" & vbNewLine)

                    Exit Sub
                End If
            End If


            elements = driver.FindElements(By.CssSelector(TlacitkoZkontrolujZelene))

            If elements.Count > 0 Then
                ' The click is issued through JavaScript rather than a native Selenium click, so
                ' it fires even if the button is covered or not scrolled into view.
                driver.ExecuteJavaScript("arguments[0].click();", elements(0))
            End If
        Catch ex As Exception

        End Try

        ' Any exception caught above also falls through to here. The continue step is therefore
        ' still armed even when the check click failed.
        Zpracovano = False
        Timer10.Start()
    End Sub
    ''' <summary>
    ''' Timer10 keeps polling without stopping itself until Mluvi is False and Zpracovano is True.
    ''' In word-bank mode it passes straight through. It then stops, repeats the idle test, and
    ''' clicks the continue button once.
    ''' </summary>
    Private Sub Timer10_Tick(sender As Object, e As EventArgs) Handles Timer10.Tick
        'kontrola zelenyho tlacitka
        If (Mluvi = True Or Zpracovano = False) And BankaSlov = False Then Exit Sub

        Timer10.Stop()

        Try

            ' read system inactivity time

            lastInputInf.cbSize = Marshal.SizeOf(lastInputInf)

            If GetLastInputInfo(lastInputInf) Then

                If PosledniAkce <> lastInputInf.dwTime Then Exit Sub

            End If
            Dim elements As System.Collections.ObjectModel.ReadOnlyCollection(Of IWebElement) = driver.FindElements(By.CssSelector(TlacitkoPokracovatZelene))
            If elements.Count > 0 Then
                driver.ExecuteJavaScript("arguments[0].click();", elements(0))
            End If
        Catch ex As Exception


        End Try
    End Sub
    Private Sub Timer13_Tick(sender As Object, e As EventArgs) Handles Timer13.Tick
        'kontrola prenesenych textu
        Timer13.Stop()

        Try

            Dim elements As System.Collections.ObjectModel.ReadOnlyCollection(Of IWebElement) = driver.FindElements(By.CssSelector(TextovePoleSOdpovedi))
            If elements.Count > 0 Then
                If PosledniPreneseno <> "" AndAlso elements(0).Text <> "" AndAlso elements(0).Text.Length < PosledniPreneseno.Length Then
                    PosledniPreneseno = elements(0).Text
                End If
            End If
        Catch ex As Exception


        End Try
    End Sub

    ''' <summary>
    ''' VymazDiktat clears the cached microphone previews, then clicks the new-note element on the
    ''' dictation page.
    ''' </summary>
    Public Sub VymazDiktat()

        Try
            PreviewMikrofon = ""
            PreviewMikrofonAll = ""

            PosledniNacteno = ""

            Dim element As System.Collections.ObjectModel.ReadOnlyCollection(Of IWebElement) = driver2.FindElements(By.Id("b-note-new"))
            ' This polls up to 10000 times for the element. DoEvents keeps the form responsive
            ' while the page loads. If the element never appears, no click is made.
            For i As Integer = 1 To 10000
                element = driver2.FindElements(By.Id("b-note-new"))
                System.Windows.Forms.Application.DoEvents()

                If element.Count > 0 Then Exit For
            Next

            ' Stopping and restarting Timer5 around the click makes its next tick count from the
            ' moment the note was cleared.
            Timer5.Stop()
            If element.Count > 0 Then driver2.ExecuteJavaScript("arguments[0].click();", element(0))
            Timer5.Start()

        Catch ex As Exception
            RichTextBox1.AppendText("*v*" & vbNewLine)
            RichTextBox1.ScrollToCaret()
        End Try
    End Sub
    ''' <summary>
    ''' Timer6, Timer7 and Timer8 form a chain. Timer6 toggles the microphone once, and Timer7
    ''' toggles it again, which turns the microphone off and back on.
    ''' </summary>
    Private Sub RestartMic1(sender As Object, e As EventArgs) Handles Timer6.Tick
        Timer6.Stop()
        StartStop()
        Timer7.Start()
    End Sub
    Private Sub RestartMic2(sender As Object, e As EventArgs) Handles Timer7.Tick
        Timer7.Stop()
        StartStop()
        Timer8.Start()
    End Sub
    ''' <summary>
    ''' Timer8 checks whether the microphone is actually running, which the page shows with an
    ''' element whose class is exactly "button effect-pulse". If the mic exists but nothing pulses,
    ''' Timer7 is started again for another toggle and recheck. Otherwise Timer5 resumes.
    ''' </summary>
    Private Sub RestartMic3(sender As Object, e As EventArgs) Handles Timer8.Tick
        Timer8.Stop()
        Try

            Dim element As System.Collections.ObjectModel.ReadOnlyCollection(Of IWebElement) = driver2.FindElements(By.Id("mic"))
            For i As Integer = 1 To 10000
                element = driver2.FindElements(By.Id("mic"))
                System.Windows.Forms.Application.DoEvents()

                If element.Count > 0 Then Exit For
            Next

            If element.Count > 0 Then
                ' The attribute selector matches the exact class string. The same classes in a
                ' different order or with an extra class would count as not pulsing.
                If driver2.FindElements(By.CssSelector("[class='button effect-pulse']")).Count = 0 Then
                    Timer7.Start()
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            RichTextBox1.AppendText("*RM3*" & vbNewLine)
            RichTextBox1.ScrollToCaret()
        End Try


        Timer5.Start()
    End Sub
    ''' <summary>
    ''' StartStop toggles the dictation microphone with a JavaScript click. It waits up to 5000
    ''' polls for the mic element, and each call flips the current state.
    ''' </summary>
    Public Sub StartStop()
        Try
            Dim element As System.Collections.ObjectModel.ReadOnlyCollection(Of IWebElement) = driver2.FindElements(By.Id("mic"))
            For i As Integer = 1 To 5000
                element = driver2.FindElements(By.Id("mic"))
                Application.DoEvents()

                If element.Count > 0 Then Exit For
            Next

            If element.Count > 0 Then
                driver2.ExecuteJavaScript("arguments[0].click();", element(0))
            End If
        Catch ex As Exception
            RichTextBox1.AppendText("*s*" & vbNewLine)
            RichTextBox1.ScrollToCaret()
        End Try

    End Sub

    Private Sub TrackBar2_Click(sender As Object, e As EventArgs) Handles TrackBar2.Click
        Try
            ' AppActivate brings the window of process BrowserProcID to the foreground. Failures,
            ' such as the process having exited, are ignored.
            AppActivate(BrowserProcID)
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Link_Clicked navigates the main browser to the clicked link and records it in AdresaMinule.
    ''' It then reports the matching skill from Dovednosti, if one exists.
    ''' </summary>
    Private Sub Link_Clicked(sender As Object, e As LinkClickedEventArgs) Handles RichTextBox1.LinkClicked
        Try

            driver.Navigate().GoToUrl(e.LinkText)

            AdresaMinule = e.LinkText

            If e.LinkText.Contains("/practice") Then
                RichTextBox1.AppendText(vbNewLine & vbNewLine & e.LinkText & vbNewLine)
                RichTextBox1.ScrollToCaret()

            End If

            ' The lookup compares the URL (element 2) of each skill entry with OdkazDovednosti.NaAdresu of the link.
            ' Find returns Nothing when no row matches, so no message is printed and
            ' PosledniDovednost stays unchanged.
            Dim radka As Object() = Dovednosti.Find(Function(r) r(2).ToString() = OdkazDovednosti.NaAdresu(e.LinkText))

            If Not IsNothing(radka) Then
                ' Padding lines the log up in columns. For example, skill 7 prints as " 7", and
                ' the name is padded to 33 characters.
                RichTextBox1.AppendText(vbNewLine & vbNewLine & "Dovednost " & radka(0).ToString.PadLeft(2) & " - " & radka(1).ToString.PadRight(33) & " " & radka(2) & vbNewLine)
                RichTextBox1.ScrollToCaret()
                PosledniDovednost = CInt(radka(0))
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' FormClosing runs in two phases. The first request stops every timer, closes the helper
    ''' windows and dictation browser, and asks for a nickname if needed. It then adds the Score
    ''' row, saves, quits both drivers and waits. A later request only sets konec, which releases
    ''' the wait and ends the process.
    ''' </summary>
    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' The early exit lets the form close normally. It covers a close requested while konec is
        ' False, and any close after the score has already been saved.
        If konec = False Or SkoreUlozeno Then
            konec = True
            Me.TopMost = False
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor

        Me.TopMost = False
        Button2.Enabled = False

        CheckBox1.Enabled = False
        CheckBox2.Enabled = False
        CheckBox3.Enabled = False
        CheckBox4.Enabled = False
        ComboBox1.Enabled = False
        ComboBox2.Enabled = False
        TrackBar1.Enabled = False
        TrackBar2.Enabled = False

        Timer1.Stop()
        Timer2.Stop()
        Timer3.Stop()

        Timer4.Stop()
        Timer5.Stop()
        Timer12.Stop()

        Timer6.Stop()
        Timer7.Stop()
        Timer8.Stop()
        Timer9.Stop()
        Timer10.Stop()
        Timer11.Stop()
        Timer13.Stop()
        Timer14.Stop()

        Form2.Close()

        ' Each Close shuts the dictation driver's current window. Any error, such as no window
        ' being left, is caught so that shutdown continues.
        Try
            driver2.Close()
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
            If PridanoVet > 0 Then
                Dim puvair As String = uzivatel
                ' The Czech plural form depends on PridanoVet. A value of 1 takes the singular, 2
                ' to 4 take the "nové" form, and 5 or more take the genitive form with praise. For
                ' example, 3 gives " nové alternativy. " and 7 gives the praised form.
                pomocny = " nových alternativ. "

                If PridanoVet = 1 Then
                    pomocny = " novou alternativu. "
                End If
                If PridanoVet > 1 Then
                    pomocny = " nové alternativy. "
                End If
                If PridanoVet >= 5 Then
                    pomocny = " nových alternativ. Skvělá práce! "
                End If

                ' PadRight(7) stops Substring from throwing on names shorter than seven
                ' characters. For example, "Bob" becomes "Bob    " and does not match, while "No
                ' Name 12" matches.
                If uzivatel.PadRight(7).Substring(0, 7) = "No Name" Then
                    pomocny = InputBox("Blahopřeji, objevili jste " & PridanoVet & pomocny & "Můžete zadat svůj nick nebo jakoukoliv jinou přezdívku, podle které se poznáte. Bude zobrazena i ostatním uživatelům v tabulce skóre. Program si jí bude pamatovat do té doby, než odstraníte nebo přepíšete svůj soubor Vety.csv . V historické tabulce skóre ale zůstane navždy. *********************************** " & vbNewLine, Me.Text, uzivatel)
                    ' If the new entry differs only in case from the old name, the old spelling is
                    ' kept. The case-sensitive uzivatel <> puvair test then treats it as
                    ' unchanged. An empty entry, as returned on Cancel, keeps the previous name.
                    If pomocny.ToLower = puvair.ToLower Then pomocny = puvair
                    If pomocny <> "" Then uzivatel = pomocny.Replace(";", " ").Trim()
                    ' Case-insensitive matching makes "Alice" collide with an existing "alice".
                    ' Apostrophes are doubled because a DataTable filter ends a string literal at
                    ' a single quote.
                    table.CaseSensitive = False
                    Dim KontrolaDuplicity As DataRow()
                    KontrolaDuplicity = table.Select("Kurz = 'Score' and Anglicky ='" & uzivatel.Replace("'", "''") & "'")
                    ' The name is rejected when it is still the placeholder or when a new name
                    ' already appears on a Score row. Keeping one's own previous name is always
                    ' accepted.
                    If uzivatel.ToLower = "no name" Or (uzivatel <> puvair And KontrolaDuplicity.Count > 0) Then
10:
                        ' Answering Yes adopts the existing row's stored spelling. Answering No,
                        ' or Yes when no Score row has the name, asks for another name and jumps
                        ' back here until the new one no longer conflicts.
                        If MessageBox.Show("Jméno " & uzivatel & " již existuje. Jedná se o vaší přezdívku z minulé instalace nebo z jiného počítače? " & vbNewLine, Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes AndAlso KontrolaDuplicity.Count > 0 Then
                            uzivatel = KontrolaDuplicity(0)("Anglicky")
                        Else
                            pomocny = InputBox("Zvolte tedy prosím jiné jméno. " & vbNewLine, Me.Text, uzivatel)
                            If pomocny.ToLower = puvair.ToLower Then pomocny = puvair
                            If pomocny <> "" Then uzivatel = pomocny.Replace(";", " ").Trim()
                            KontrolaDuplicity = table.Select("Kurz = 'Score' and Anglicky ='" & uzivatel.Replace("'", "''") & "'")

                            If uzivatel.ToLower = "no name" Or (uzivatel <> puvair And KontrolaDuplicity.Count > 0) Then
                                GoTo 10
                            End If
                        End If
                    End If

                End If

                ' The timestamp uses a 24-hour clock with milliseconds, followed by the current
                ' culture's AM/PM designator.
                row = table.NewRow()
                row("Cas") = String.Format("{0:dd.MM.yyyy HH:mm:ss.fff tt}", Now())
                row("Overeno") = 0
                row("Kurz") = "Score"
                row("Dovednost") = "Message"
                row("Typ") = "Message"
                row("Anglicky") = uzivatel
                ' Cesky carries the number of alternatives added in this session, stored as text.
                row("Cesky") = (PridanoVet).ToString

                table.Rows.Add(row)
                SkoreUlozeno = True
            End If

            konec = False
            Me.TopMost = False

            Form3.Show()
        Catch ex As Exception

        End Try

        ' Case-sensitive matching is restored before saving, because it was relaxed only for the
        ' duplicate lookup.
        table.CaseSensitive = True

        UlozData(True)

        Timer1.Stop()
        Timer2.Stop()
        Timer3.Stop()

        Timer4.Stop()
        Timer5.Stop()
        Timer6.Stop()
        Timer7.Stop()
        Timer8.Stop()
        Timer9.Stop()
        Timer10.Stop()
        Timer11.Stop()
        Timer12.Stop()
        Timer13.Stop()
        Timer14.Stop()

        UlozSpolecnaData()

        Timer1.Stop()
        Timer2.Stop()
        Timer3.Stop()

        Timer4.Stop()
        Timer5.Stop()
        Timer6.Stop()
        Timer7.Stop()
        Timer8.Stop()
        Timer9.Stop()
        Timer10.Stop()
        Timer11.Stop()
        Timer12.Stop()
        Timer13.Stop()
        Timer14.Stop()
        ' Each driver quits in its own Try, so a failure on the main browser still lets the
        ' dictation browser shut down.
        Try
            driver.Quit()
        Catch ex As Exception

        End Try
        Try
            driver2.Quit()
        Catch ex As Exception

        End Try
        Me.Cursor = Cursors.Default
        ' This loop pumps messages until konec becomes True, which the first branch of this
        ' handler does on the next close request. End then terminates the whole process.
        Do
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
        Loop While konec = False

        End

    End Sub
    ''' <summary>
    ''' Button1_Click empties Alternativy before showing Form2.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Alternativy.Clear()
        Form2.Show()

    End Sub
End Class
