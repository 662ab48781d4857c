''' <summary>
''' Builds two leaderboards from the score rows in Form1.table each time the window is shown. Each
''' row's points are first summed per user and day, then reduced to each user's best day
''' (DataGridView1) and each user's overall total (DataGridView2), with an extra Celkem total row.
''' The current user, Form1.uzivatel, is then highlighted in both grids. Label1 gets a message
''' comparing today's sum with earlier days and with the top grid rows, and the warning labels
''' appear when Form1.CheckBox1 is off. Closing the window sets Form1.konec, and the paint handlers
''' number the rows in both grids.
''' </summary>
Public Class Form3

    Public Sub Start() Handles Me.Shown

        Try
            ' rekord is the user's best sum on an earlier day, rekordden is today's sum, and the
            ' last four hold the Score values of the first two rows of each grid.
            Dim rekordden, rekord, rekordcelkem, rekordcelkem1, score_, score As Integer
            Dim dt, dt3, dt4, dt5 As DataTable
            Dim zprava As String
            Dim max, maxden As Object
            Dim dv As DataView
            Dim drow As DataRow
            Dim dtc As DataColumn

            rekordden = 0
            rekord = 0

            'Sestavení score table
            dt = New DataTable
            ' dt holds one row per source entry, dt3 one row per user and day, dt4 each user's
            ' best day, and dt5 each user's overall total.
            dt3 = New DataTable
            dt4 = New DataTable
            dt5 = New DataTable

            dtc = New DataColumn
            dtc.DataType = System.Type.GetType("System.String")
            dtc.ColumnName = "Borec"
            dtc.AutoIncrement = False
            dtc.Caption = "Borec"
            dtc.ReadOnly = False
            dtc.Unique = False
            ' Add column.
            dt.Columns.Add(dtc)

            'Sestavení  score
            dtc = New DataColumn
            dtc.DataType = System.Type.GetType("System.Int32")
            dtc.ColumnName = "Score"
            dtc.AutoIncrement = False
            dtc.Caption = "Score"
            dtc.ReadOnly = False
            dtc.Unique = False
            ' Add column.
            dt.Columns.Add(dtc)

            'sestavení  datum
            dtc = New DataColumn
            dtc.DataType = System.Type.GetType("System.String")
            dtc.ColumnName = "Datum"
            dtc.AutoIncrement = False
            dtc.Caption = "Datum"
            dtc.ReadOnly = False
            dtc.Unique = False
            ' Add column.
            dt.Columns.Add(dtc)

            dtc = New DataColumn
            dtc.DataType = System.Type.GetType("System.String")
            dtc.ColumnName = "Borec"
            dtc.AutoIncrement = False
            dtc.Caption = "Borec"
            dtc.ReadOnly = False
            dtc.Unique = False
            ' Add column.
            dt3.Columns.Add(dtc)

            'Sestavení Score
            dtc = New DataColumn
            dtc.DataType = System.Type.GetType("System.Int32")
            dtc.ColumnName = "Score"
            dtc.AutoIncrement = False
            dtc.Caption = "Score"
            dtc.ReadOnly = False
            dtc.Unique = False
            ' Add column.
            dt3.Columns.Add(dtc)

            'sestavení datum
            dtc = New DataColumn
            dtc.DataType = System.Type.GetType("System.String")
            dtc.ColumnName = "Datum"
            dtc.AutoIncrement = False
            dtc.Caption = "Datum"
            dtc.ReadOnly = False
            dtc.Unique = False
            ' Add column.
            dt3.Columns.Add(dtc)

            ' Borec is unique in dt4 and dt5 because each is filled from a distinct list of users,
            ' so every user appears only once.
            dtc = New DataColumn
            dtc.DataType = System.Type.GetType("System.String")
            dtc.ColumnName = "Borec"
            dtc.AutoIncrement = False
            dtc.Caption = "Borec"
            dtc.ReadOnly = False
            dtc.Unique = True
            ' Add column.
            dt4.Columns.Add(dtc)

            'sestavení score
            dtc = New DataColumn
            dtc.DataType = System.Type.GetType("System.Int32")
            dtc.ColumnName = "Score"
            dtc.AutoIncrement = False
            dtc.Caption = "Score"
            dtc.ReadOnly = False
            dtc.Unique = False
            ' Add column.
            dt4.Columns.Add(dtc)

            'sestavení borec
            dtc = New DataColumn
            dtc.DataType = System.Type.GetType("System.String")
            dtc.ColumnName = "Borec"
            dtc.AutoIncrement = False
            dtc.Caption = "Borec"
            dtc.ReadOnly = False
            dtc.Unique = True
            ' Add column.
            dt5.Columns.Add(dtc)

            'sestavení score
            dtc = New DataColumn
            dtc.DataType = System.Type.GetType("System.Int32")
            dtc.ColumnName = "Score"
            dtc.AutoIncrement = False
            dtc.Caption = "Score"
            dtc.ReadOnly = False
            dtc.Unique = False
            ' Add column.
            dt5.Columns.Add(dtc)

            ' DataGridView1 binds to dt4's DefaultView, and dt5 is copied in its sorted order below,
            ' so the two highest daily records and the two highest totals stand in rows 0 and 1,
            ' which the record checks below rely on. Compute ignores the sort on dt3.
            dt3.DefaultView.Sort = "Score DESC"
            dt4.DefaultView.Sort = "Score DESC"
            dt5.DefaultView.Sort = "Score DESC"

            'updatovat data se kterými se vůbec nepracuje.
            Form1.table.AcceptChanges()
            ' AcceptChanges first marks every row Unchanged, so the Unchanged filter here also
            ' takes rows added or edited earlier in the session. The sort on Anglicky fixes the
            ' order in which users first appear, which decides between equal totals.
            dv = New DataView(Form1.table, "Kurz = 'Score' and Cesky > '0%' and Cesky < '9A'", "Anglicky", DataViewRowState.Unchanged)
            ' With no score rows, nothing is built and the window closes at once.
            If dv.Count = 0 Then
                Me.Close()
                Exit Sub
            End If

            'hledání nejlepšího "score" za den
            For Each drowview As DataRowView In dv
                ' Source columns are read by position: 5 is the user, 6 the score and 0 the date.
                ' The date is cut to a dd.MM.yyyy string, so all entries from one day share the
                ' same Datum key.
                drow = dt.NewRow
                drow.Item(0) = drowview.Item(5)
                drow.Item(1) = drowview.Item(6)
                drow.Item(2) = String.Format("{0:dd.MM.yyyy}", drowview.Item(0))
                dt.Rows.Add(drow)
            Next

            dv = New DataView(dt)
            For Each row As DataRow In dv.ToTable(True, "Borec", "Datum").Rows
                drow = dt3.NewRow
                drow.Item(0) = row(0)
                ' ToTable(True, ...) gives each distinct user and day pair once, and Compute sums
                ' that pair's scores. Example: entries (A, 2) and (A, 3) on the same day become
                ' one dt3 row (A, 5). Apostrophes are doubled so a name containing ' does not
                ' break the filter expression.
                drow.Item(1) = dt.Compute("SUM (Score)", "Borec = '" & Replace(row(0).ToString(), "'", "''") & "' and Datum = '" & row(1) & "'")
                drow.Item(2) = row(1)
                dt3.Rows.Add(drow)
            Next


            dv = New DataView(dt)
            For Each row As DataRow In dv.ToTable(True, "Borec").Rows
                drow = dt4.NewRow
                drow.Item(0) = row(0)
                ' A user's personal record is the largest of their daily sums. Example: daily sums
                ' 5, 2 and 7 give 7.
                drow.Item(1) = dt3.Compute("MAX (Score)", "Borec = '" & Replace(row(0).ToString(), "'", "''") & "'")
                dt4.Rows.Add(drow)
            Next


            'hledání nejlepšího "score" celkem 
            dv = New DataView(dt)
            For Each row As DataRow In dv.ToTable(True, "Borec").Rows
                drow = dt5.NewRow
                drow.Item(0) = row(0)
                ' The overall total adds every entry of the user, whatever the day.
                drow.Item(1) = dt.Compute("SUM (Score)", "borec = '" & Replace(row(0).ToString(), "'", "''") & "'")
                dt5.Rows.Add(drow)
            Next

            ' The totals are copied in their sorted order and the sort is then dropped, so the
            ' Celkem row added next stays last. Its value sums every user's total.
            dt5 = dt5.DefaultView.ToTable
            dt5.DefaultView.Sort = Nothing
            If dt5.Rows.Count > 0 Then
                drow = dt5.NewRow
                drow.Item(0) = "Celkem"
                drow.Item(1) = dt5.Compute("SUM (Score)", "")
                dt5.Rows.Add(drow)
            End If


            ' Header text and sort mode are set after binding because the grid creates its columns
            ' from the table. Blocking header sorting keeps rows 0 and 1 in the order the checks
            ' below read.
            Me.DataGridView1.DataSource = dt4
            Me.DataGridView1.Columns(1).HeaderText = "Osobní rekord za den"
            Me.DataGridView1.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            Me.DataGridView1.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable

            Me.DataGridView2.DataSource = dt5
            Me.DataGridView2.Columns(1).HeaderText = "Celkem objevil alternativ"
            Me.DataGridView2.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            Me.DataGridView2.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable

            Dim bunka1 As DataGridViewCell
            For i As Integer = 0 To DataGridView1.Rows.Count - 1
                bunka1 = DataGridView1.Rows(i).Cells("Borec")
                ' Besides coloring the user's row, setting CurrentCell scrolls the grid to it. The
                ' SelectionChanged handler then clears the selection, so only the yellow color
                ' remains.
                If bunka1.Value IsNot DBNull.Value AndAlso CStr(bunka1.Value) = Form1.uzivatel Then
                    DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.FromArgb(255, 222, 0)
                    DataGridView1.CurrentCell = DataGridView1.Rows(i).Cells(0)
                End If
            Next

            For i As Integer = 0 To DataGridView2.Rows.Count - 1
                Dim bunka2 As DataGridViewCell = DataGridView2.Rows(i).Cells("Borec")
                If bunka2.Value IsNot DBNull.Value AndAlso CStr(bunka2.Value) = Form1.uzivatel Then
                    DataGridView2.Rows(i).DefaultCellStyle.BackColor = Color.FromArgb(255, 222, 0)
                    DataGridView2.CurrentCell = DataGridView2.Rows(i).Cells(0)
                End If
            Next

            'Jestli překonal rekord a jak
            max = dt3.Compute("MAX (Score)", "Borec = '" & Replace(Form1.uzivatel, "'", "''") & "' and Datum <> '" & String.Format("{0:dd.MM.yyyy}", Now) & "'")
            ' This takes the best day excluding today, and stays 0 when the user has no earlier
            ' day. Today is formatted the same way as Datum so the string comparison matches.
            If Not IsDBNull(max) Then rekord = CInt(max)

            ' dt3 has one row per user and day, so this sum is just today's row, or DBNull when
            ' the user found nothing today.
            maxden = dt3.Compute("SUM (Score)", "Borec = '" & Replace(Form1.uzivatel, "'", "''") & "' and Datum = '" & String.Format("{0:dd.MM.yyyy}", Now) & "'")
            If Not IsDBNull(maxden) Then rekordden = CInt(maxden)


            ' The suffix is picked by count: 0 keeps the first form, 1 the second, 2 to 4 the
            ' third, and 5 or more adds praise. Example: 3 gives " nové alternativy. ".
            zprava = " nových alternativ. "
            If rekordden = 1 Then zprava = " novou alternativu. "
            If rekordden > 1 Then zprava = " nové alternativy. "
            If rekordden >= 5 Then zprava = " nových alternativ. Skvělá práce! "



            'jestli drží rekord v počtu nalezených alternativ celkem
            score_ = 0
            score = 0
            rekordcelkem = 0
            rekordcelkem1 = 0

            ' Both grids need at least two rows; otherwise all four values stay 0 and the strict
            ' comparisons below fail. Example: with a single user, DataGridView1 has one row, so
            ' no ranking message appears even though DataGridView2 has that user plus Celkem.
            If DataGridView1.Rows.Count > 1 And DataGridView2.Rows.Count > 1 Then
                score_ = CInt(DataGridView1.Rows(0).Cells("Score").Value)
                score = CInt(DataGridView1.Rows(1).Cells("Score").Value)
                rekordcelkem = CInt(DataGridView2.Rows(0).Cells("Score").Value)
                rekordcelkem1 = CInt(DataGridView2.Rows(1).Cells("Score").Value)
            End If

            ' Branches are checked in order, so beating one's own record wins over the ranking
            ' messages. rekord > 0 keeps a user's first day from counting as a record. Example: an
            ' earlier best of 4 and 6 today gives the congratulation naming 4 and 6. The ranking
            ' branches require the user in row 0 with strictly more than row 1, so a tie gives no
            ' record, and they strip the praise from the suffix.
            If rekordden > rekord And rekord > 0 Then
                Label1.Text = "GRATULUJI ! Překonali jste svůj osobní rekord! (" & rekord & "). Dnes jste objevili " & rekordden & zprava
            ElseIf DataGridView1.Rows(0).Cells("Borec").Value = Form1.uzivatel And DataGridView2.Rows(0).Cells("Borec").Value = Form1.uzivatel And score_ > score And rekordcelkem > rekordcelkem1 Then
                Label1.Text = "FANTASTICKÉ ! Držíte denní i celkový rekord! Dnes jste objevili " & rekordden & zprava
            ElseIf DataGridView1.Rows(0).Cells("Borec").Value = Form1.uzivatel And score_ > score Then
                Label1.Text = "SKVĚLÉ ! Držíte rekord v počtu nalezených alternativ za den! Dnes jste objevili " & rekordden & zprava.Replace("Skvělá práce!", "")
            ElseIf DataGridView2.Rows(0).Cells("Borec").Value = Form1.uzivatel And rekordcelkem > rekordcelkem1 Then
                Label1.Text = "SKVĚLÉ ! Držíte rekord v celkovém počtu nalezených alternativ! Dnes jste objevili " & rekordden & zprava.Replace("Skvělá práce!", "")
            Else
                ' This is reached when no record applies, including when the user found nothing
                ' today.
                Label1.Text = "Dnes jste objevili " & rekordden & zprava & "Podívejte se, jak si stojí ostatní."
            End If

            'Je vypnuto hledání vět, upozozorni to a zobraz důvod.
            If Form1.CheckBox1.Checked = False Then
                ' Both warnings appear together whenever Form1.CheckBox1 is unchecked.
                Label2.Visible = True
                Label3.Visible = True
            End If
        Catch ex As Exception
            ' Any exception stops the build part way. The form stays open with whatever was
            ' already set, and the error goes to Form1's log box, scrolled into view.
            Form1.RichTextBox1.AppendText(vbCrLf & "Došlo k chybě při sestavování Score Table nebo hodnocení. " & ex.Message & vbCrLf)
            Form1.RichTextBox1.ScrollToCaret()
        End Try
    End Sub

    Private Sub Form3_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The flag is set on every close, including the immediate close when there are no score
        ' rows.
        Form1.konec = True
    End Sub

    ''' <summary>
    ''' One handler serves both grids and clears selection in both, so no system highlight covers
    ''' the user's row color.
    ''' </summary>
    Private Sub DataGridView1_SelectionChanged(sender As Object, e As EventArgs) Handles DataGridView1.SelectionChanged, DataGridView2.SelectionChanged
        DataGridView1.ClearSelection()
        DataGridView2.ClearSelection()
    End Sub

    Private Sub DataGridView1RowPostPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs) Handles DataGridView1.RowPostPaint, DataGridView2.RowPostPaint
        ' 
        ' this event repaints the row  number area of the grid 
        ' 
        Dim grid As DataGridView = DirectCast(sender, DataGridView)
        ' 
        ' row number text pad with leading zeros so numbers 
        ' align under each other and format the row number texts 
        ' 
        Dim rowNumber As String = (e.RowIndex + 1).ToString()
        ' Numbers are zero-padded to the digit count of RowCount so they line up. Example: with 12
        ' rows the first shows as "01".
        While rowNumber.Length < grid.RowCount.ToString().Length
            rowNumber = "0" + rowNumber
        End While
        Dim size As SizeF = e.Graphics.MeasureString(rowNumber, Me.Font)
        ' if the row number area is not wide anough 
        ' for already present row numbers then widen it 
        If grid.RowHeadersWidth < CInt(size.Width + 20) Then
            ' The header column only grows, to the text width plus 20 pixels, so later wider
            ' numbers still fit.
            grid.RowHeadersWidth = CInt(size.Width + 20)
        End If
        ' 
        ' draw the row number (in the RowPostPaint event 
        ' the e.RowBounds are just about correct even if the 
        ' grid is scrolled and not all rows are visible) 
        ' 
        If grid.Rows.Item(e.RowIndex).Cells(0).Value = "Celkem" Then
            ' The Celkem row gets the header background and orange text, and no number, so the
            ' total is not ranked like a user.
            grid.Rows(e.RowIndex).DefaultCellStyle.BackColor = Color.FromArgb(213, 238, 100) 'barva z hlavičky DataGridu
            grid.Rows(e.RowIndex).DefaultCellStyle.ForeColor = Color.FromArgb(255, 80, 0)
        Else
            ' The number and a dot are drawn 15 pixels into the row header and centered
            ' vertically.
            e.Graphics.DrawString(rowNumber + ".", grid.RowHeadersDefaultCellStyle.Font, Brushes.Black, e.RowBounds.Location.X + 15, e.RowBounds.Location.Y + ((e.RowBounds.Height - size.Height) / 2))
        End If
    End Sub
End Class
