#Disable Warning BC42016 ' Implicitní konverze typu BIGINT na REAL.
Imports OpenQA.Selenium
Imports OpenQA.Selenium.Firefox
Imports OpenQA.Selenium.Support.UI
Imports System.Speech.Synthesis
Imports System.Xml.XPath
Imports System.Threading
Imports System.Drawing.Bitmap
Imports System.Data.SqlClient

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lists the active course's skills from the shared table in the rich text box, sorted by skill
    ''' number, and records the highest number; both timers stop on tick, and Timer15 then runs one
    ''' progress check.
    ''' </summary>
    Public table As Data.DataTable
    Private PosledniAuto As Date
    Private AktivniKurz As String
    Private MaxDovednost As Integer

    Private Dovednosti As List(Of Object())

    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents Timer15 As System.Windows.Forms.Timer
    Friend WithEvents Timer16 As System.Windows.Forms.Timer

    Private Sub Timer15_Tick(sender As Object, e As EventArgs) Handles Timer15.Tick
        ' Stopping first means each start of the timer gives a single check.
        Timer15.Stop()
        ZkontrolujAPokracuj(True)
        ' The time is stamped only after the check returns.
        PosledniAuto = Now()
    End Sub

    Private Sub Timer16_Tick(sender As Object, e As EventArgs) Handles Timer16.Tick
        Timer16.Stop()

    End Sub

    Sub NactiDovednosti()
        ' Clearing first keeps repeated calls from duplicating entries.
        Dovednosti.Clear()

        RichTextBox1.AppendText(vbNewLine & vbNewLine & "Dovednosti kurzu " & AktivniKurz & ". Vybírejte hlasem (Navigate to skill XX / Navigate to the next skill) nebo klikem na URL." & vbNewLine & vbNewLine)
        RichTextBox1.AppendText(" Skill  Popis                             URL" & vbNewLine)
        ' Apostrophes are doubled for the filter expression, and a Nothing course matches an empty
        ' name.
        For Each radek As Data.DataRow In table.Select("Typ = 'Units' and Kurz = '" & If(AktivniKurz, "").Replace("'", "''") & "'")
            Dovednosti.Add(New Object() {Val(radek.Item(3)), radek.Item(5), radek.Item(6)})
        Next
        For Each dov As Object() In Dovednosti.OrderBy(Function(f) f(0))
            RichTextBox1.AppendText(dov(0).ToString.PadLeft(4) & "    " & dov(1).ToString.PadRight(33) & " " & dov(2) & vbNewLine)
            ' Values come in ascending order, so the last one kept is the largest: 3, 12, 7 leaves
            ' 12. With no rows the value stays unchanged.
            MaxDovednost = dov(0)
        Next
        RichTextBox1.AppendText(vbNewLine)
        RichTextBox1.ScrollToCaret()
    End Sub


End Class
