' Keeps a timestamped progress log in the wynikSql table shown in grid_terminator: each database
' step adds a message row and later gets "......OK" or an error row. It also edits per-computer
' default templates stored in dbo.wy_WzDomyslny for the entity picked in cmb_pdm7.
' refresh_wzorce_domyslne fills wzdm for the grid and wzr with every template, and the add, edit,
' delete and inline-edit handlers write to the database and then reload. They share bZalogowano as
' the login gate, the podmioty row at cmb_pdm7.SelectedIndex (its pd_licEmail goes to NewSqlConn)
' and kmpnazwa, the computer name captured on row entry. Rows with a blank computer name are the
' entity's default and are protected from deletion and editing.
Imports System.Data.SqlClient
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends a message prefixed with TermDt() and makes the last row current so the grid scrolls
    ''' to it. It then refreshes, waits 100 ms and pumps the message loop so the log repaints during
    ''' long synchronous work on the UI thread. The returned row lets a caller append a result to
    ''' the same message later, as the shrink step does.
    ''' </summary>
    Private Function wyniksql_DodajInfo(ByVal sWiadomosc As String) As Data.DataRow
        Dim ro As Data.DataRow

        ro = wynikSql.NewRow
        ro.Item("Wiadomość") = TermDt() & sWiadomosc
        wynikSql.Rows.Add(ro)
        ' Setting CurrentCell needs an existing row; on an empty grid Rows(-1) would throw.
        If grid_terminator.Rows.Count > 0 Then
            grid_terminator.CurrentCell = grid_terminator.Rows(grid_terminator.Rows.Count - 1).Cells("Wiadomość")
        End If
        grid_terminator.Refresh()
        Threading.Thread.Sleep(100)
        MainStatusStrip.Refresh()
        Application.DoEvents()
        wyniksql_DodajInfo = ro
    End Function

    ''' <summary>
    ''' Unbinds the grid before clearing so the DataGridView does not react to the table being
    ''' emptied, then drops both data and schema of wynikSql. The "Wiadomość" column must be defined
    ''' again before wyniksql_DodajInfo is next called, because that method writes to it by name.
    ''' </summary>
    Private Sub wyniksql_Clear()
        grid_terminator.DataSource = Nothing
        grid_terminator.Rows.Clear()
        grid_terminator.Columns.Clear()
        wynikSql.Clear()
        wynikSql.Columns.Clear()
        wynikSql.Rows.Clear()
    End Sub

    ''' <summary>
    ''' Path controls are enabled when at least one of ch_term_rem and ch_term_nal is checked. The
    ''' Handles clause lists only ch_term_nal, so this re-evaluates only when that box changes,
    ''' though it reads both.
    ''' </summary>
    Private Sub ch_nal_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ch_term_nal.CheckedChanged
        If ch_term_rem.CheckState = CheckState.Unchecked And ch_term_nal.CheckState = CheckState.Unchecked Then
            lb_term_path.Enabled = False
            tx_terminator_przegladaj.Enabled = False
            tx_term_Folder.Enabled = False
        Else
            lb_term_path.Enabled = True
            tx_terminator_przegladaj.Enabled = True
            tx_term_Folder.Enabled = True
        End If
    End Sub

    Private Sub tx_terminator_folder_TextChanged(sender As System.Object, e As System.EventArgs) Handles tx_term_Folder.TextChanged
        ' Trimmed text is tested, so surrounding spaces do not turn the box pink; empty text is
        ' not an existing directory and shows pink.
        If Directory.Exists(tx_term_Folder.Text.Trim) Then
            tx_term_Folder.BackColor = Color.LightGreen
        Else
            tx_term_Folder.BackColor = Color.LightPink
        End If

    End Sub

    ''' <summary>
    ''' Drops the pooled connections from this process, opens a fresh connection to master and
    ''' shrinks the named database twice, the second time with target percent 0. The log row gets
    ''' "......OK" only if both commands finish; otherwise the error goes into a separate row. The
    ''' result is True in every case, so callers cannot detect a failure from it.
    ''' </summary>
    Private Function sql_term_wykonaj_kompaktowanie(ByVal myConn As SqlConnection, ByVal SqlDbName As String) As Boolean
        Dim myAdCn As SqlClient.SqlConnection = Nothing
        Dim ro As DataRow = wyniksql_DodajInfo("Kompaktowanie podmiotu.....")

        Try
            ' Clearing pools first means idle pooled connections from this process no longer keep
            ' sessions on the database being shrunk.
            SqlConnection.ClearPool(myConn)
            SqlConnection.ClearAllPools()
            myAdCn = NewSqlConn("master", 0)
            If myAdCn.State <> ConnectionState.Open Then myAdCn.Open()

            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myAdCn
            cmd.CommandText = "DBCC SHRINKDATABASE(" & str2sqlQuot(SqlDbName, False) & ")"
            ' The command timeout is in seconds, so 9000 allows a shrink of up to two and a half
            ' hours.
            cmd.CommandTimeout = 9000
            cmd.CommandType = CommandType.Text
            cmd.ExecuteNonQuery()

            ' In DBCC SHRINKDATABASE the second argument is the target percentage of free space to
            ' leave; 0 asks for the smallest file size.
            cmd.CommandText = "DBCC SHRINKDATABASE(" & str2sqlQuot(SqlDbName, False) & ", 0 )"
            cmd.CommandTimeout = 9000
            cmd.ExecuteNonQuery()
            cmd.Dispose()

            ro.Item("Wiadomość") = ro.Item("Wiadomość") & "......OK"
        Catch ex As Exception
            wyniksql_DodajInfo("......Bład: " & ex.Message.ToString)
        End Try

        ' Each cleanup step has its own Try, so a failure in one does not skip the rest. They run
        ' whether or not the shrink succeeded, and myAdCn is Nothing only if NewSqlConn itself
        ' threw.
        Try
            If myAdCn IsNot Nothing Then SqlClient.SqlConnection.ClearPool(myAdCn)
        Catch ex As Exception
        End Try

        Try
            If myAdCn IsNot Nothing Then myAdCn.Close()
        Catch ex As Exception
        End Try

        Try
            If myAdCn IsNot Nothing Then myAdCn.Dispose()
        Catch ex As Exception
        End Try
        Try
            SqlClient.SqlConnection.ClearAllPools()
        Catch ex As Exception
        End Try
        If grid_terminator.Rows.Count > 0 Then
            grid_terminator.CurrentCell = grid_terminator.Rows(grid_terminator.Rows.Count - 1).Cells("Wiadomość")
        End If

        sql_term_wykonaj_kompaktowanie = True
        grid_terminator.Refresh()
        Application.DoEvents()

    End Function

    ''' <summary>
    ''' Runs one SQL text on the caller's open connection and logs it, returning True on success.
    ''' When tbl is given, the statement is prefixed with an existence test for the user table
    ''' (xtype 'U') in Schema. A missing table therefore skips the statement silently and still logs
    ''' OK. With PokazBlad False, failures only return False and add no log row.
    ''' </summary>
    Private Function sql_wykonaj_opcja(ByVal myConn As SqlConnection, ByVal sOpis As String, ByVal sSqlOpcja As String, Optional ByVal tbl As String = "", Optional ByVal PokazBlad As Boolean = True, Optional ByVal Schema As String = "dbo") As Boolean
        ' Replace removes every "dbo." in the name, not only a leading one, so "dbo.Faktury"
        ' becomes "Faktury". Schema then supplies the owner again.
        If tbl.Contains("dbo.") Then tbl = tbl.Replace("dbo.", "")
        Dim sSq As String
        If tbl = "" Then
            sSq = sSqlOpcja
        Else
            ' Example: tbl "Faktury" with the default Schema gives "if exists (...
            ' object_id('[dbo].[Faktury]') and xtype = 'U')" followed by the statement. T-SQL IF
            ' governs only the next statement, so a multi-statement sSqlOpcja is guarded only in
            ' its first statement unless wrapped in BEGIN...END.
            sSq = "if exists (select * from sysobjects where id = object_id('[" & Schema & "].[" & tbl & "]') and xtype = 'U')" & NewLine(1) & "   "
            sSq &= sSqlOpcja
        End If
        ' The row is built here rather than through wyniksql_DodajInfo, which skips the 100 ms
        ' pause, and st is kept so the OK suffix can be added without re-reading the cell.
        Dim ro As Data.DataRow = wynikSql.NewRow
        Dim st As String = TermDt() & sOpis & If(tbl.Length > 0, " (" & tbl & ")", "")
        ro.Item("Wiadomość") = st
        wynikSql.Rows.Add(ro)
        If grid_terminator.Rows.Count > 0 Then
            grid_terminator.CurrentCell = grid_terminator.Rows(grid_terminator.Rows.Count - 1).Cells("Wiadomość")
        End If
        grid_terminator.Refresh()
        Application.DoEvents()
        Dim r As Boolean
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myConn
            cmd.CommandText = sSq
            ' 18000 seconds allows up to five hours for a single statement.
            cmd.CommandTimeout = 18000
            cmd.CommandType = CommandType.Text
            cmd.ExecuteNonQuery()
            cmd.Dispose()
            r = True
            ro.Item("Wiadomość") = st & "......OK"
            If grid_terminator.Rows.Count > 0 Then
                grid_terminator.CurrentCell = grid_terminator.Rows(grid_terminator.Rows.Count - 1).Cells("Wiadomość")
            End If
        Catch ex As Exception
            If PokazBlad Then
                ' A new row is added for the error, so the original message stays without a
                ' suffix. The error row begins with the table name and then the timestamp.
                ro = wynikSql.NewRow
                ro.Item("Wiadomość") = If(tbl.Length > 0, " (" & tbl & ")", "") & " " & TermDt() & "  Błąd: " & ex.Message
                wynikSql.Rows.Add(ro)
                If grid_terminator.Rows.Count > 0 Then
                    grid_terminator.CurrentCell = grid_terminator.Rows(grid_terminator.Rows.Count - 1).Cells("Wiadomość")
                End If
                blad("~Błąd wykonania operacji", ex, Nothing, Nothing)
            End If
            r = False
        End Try
        sql_wykonaj_opcja = r

        grid_terminator.Refresh()
        Application.DoEvents()
    End Function

    Private Sub cb_wzdomyslne_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles cb_wzdomyslne.CheckedChanged
        refresh_wzorce_domyslne()
    End Sub

    Private Sub cmb_pdm7_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmb_pdm7.SelectedIndexChanged
        refresh_wzorce_domyslne()
    End Sub

    ''' <summary>
    ''' Quietly does nothing without a login or a selected entity. When cb_wzdomyslne is checked,
    ''' the entity default rows (blank computer name) are filtered out. The grid is bound only if
    ''' both reads succeed; otherwise it stays empty, with its columns cleared.
    ''' </summary>
    Private Sub refresh_wzorce_domyslne()
        If bZalogowano = False Then Exit Sub
        If cmb_pdm7.SelectedIndex = -1 Then Exit Sub
        Dim dp As DataRow
        Dim myAdCn As SqlConnection
        ' A blank computer name is shown as the default-for-entity caption and flagged by
        ' wzd_Domyslny = 1. Other handlers rely on that flag, because the displayed name cell is
        ' never blank for such rows.
        Dim sql As String = "SELECT wzd_id, wzd_WzorzecId, wtp_Nazwa, wzw_Nazwa, CASE WHEN LTRIM (RTRIM (wzd_NazwaKomputera))='' THEN 'Wzorzec domyślny dla podmiotu' ELSE LTRIM (RTRIM (wzd_NazwaKomputera)) END as wzd_NazwaKomputera, " & NewLine(1)
        sql &= "CAST (CASE WHEN LTRIM (RTRIM (wzd_NazwaKomputera))='' THEN 1 ELSE 0 END as bit) as wzd_Domyslny " & NewLine(1)
        sql &= "FROM dbo.wy_WzDomyslny INNER JOIN wy_wzorzec ON wzd_WzorzecId=wzw_id INNER JOIN wy_Typ ON wtp_Id=wzw_Typ "

        grid_WzorceDomyslne.DataSource = Nothing
        grid_WzorceDomyslne.Columns.Clear()
        dp = podmioty.Rows(cmb_pdm7.SelectedIndex)
        myAdCn = NewSqlConn(dp.Item("pd_licEmail").ToString.Trim, 0)
        Try
            If myAdCn.State <> ConnectionState.Open Then myAdCn.Open()
            If cb_wzdomyslne.CheckState = CheckState.Checked Then
                ' SQL Server ignores trailing spaces when comparing strings, so a name of only
                ' spaces equals '' and is excluded here as a default.
                sql = sql & " WHERE wzd_NazwaKomputera<>'' ORDER BY wtp_Nazwa, wzw_Nazwa"
            Else
                sql = sql & " ORDER BY wtp_Nazwa, wzw_Nazwa"
            End If
            wzdm.Clear()
            wzdm.Rows.Clear()
            wzdm.Columns.Clear()
            grid_WzorceDomyslne.Columns.Clear()
            ' AndAlso skips reloading wzr when the first read fails. wzr is read on each refresh
            ' because the add and edit dialogs map their list indexes back to its rows.
            If sql_Select(myAdCn, True, wzdm, sql, "Błąd odczytu wzorców domyślnych", Nothing, 1500, Nothing) AndAlso
                sql_Select(myAdCn, True, wzr, "SELECT wzw_id, wzw_Typ, wzw_Nazwa, wtp_Nazwa FROM dbo.wy_Wzorzec INNER JOIN dbo.wy_Typ ON wtp_Id=wzw_Typ ORDER by wtp_Nazwa, wzw_Nazwa", "Błąd odczytu wzorców wydruków", Nothing, 1500, Nothing) Then
                ' Columns are generated in query order, so wzd_NazwaKomputera is column 4. The
                ' validation and value-change handlers test that index.
                grid_WzorceDomyslne.DataSource = wzdm
                grid_WzorceDomyslne.Columns("wzd_id").Visible = False
                grid_WzorceDomyslne.Columns("wzd_Domyslny").Visible = False
                grid_WzorceDomyslne.Columns("wzd_WzorzecId").Visible = False

                grid_WzorceDomyslne.Columns("wtp_Nazwa").ReadOnly = True
                grid_WzorceDomyslne.Columns("wtp_Nazwa").Visible = True
                grid_WzorceDomyslne.Columns("wtp_Nazwa").FillWeight = 110
                grid_WzorceDomyslne.Columns("wtp_Nazwa").HeaderText = "Typ wzorca"

                grid_WzorceDomyslne.Columns("wzw_Nazwa").ReadOnly = True
                grid_WzorceDomyslne.Columns("wzw_Nazwa").Visible = True
                grid_WzorceDomyslne.Columns("wzw_Nazwa").FillWeight = 120
                grid_WzorceDomyslne.Columns("wzw_Nazwa").HeaderText = "Nazwa wzorca"

                grid_WzorceDomyslne.Columns("wzd_NazwaKomputera").ReadOnly = False
                grid_WzorceDomyslne.Columns("wzd_NazwaKomputera").Visible = True
                grid_WzorceDomyslne.Columns("wzd_NazwaKomputera").FillWeight = 70
                grid_WzorceDomyslne.Columns("wzd_NazwaKomputera").HeaderText = "Nazwa komputera"

            End If
        Finally
            ' Finally closes the connection even if sql_Select throws.
            If myAdCn IsNot Nothing Then
                myAdCn.Close()
                myAdCn.Dispose()
            End If
        End Try
    End Sub

    Private Sub grid_wzorce_CellValidate(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles grid_WzorceDomyslne.CellValidating
        ' Column 4 is wzd_NazwaKomputera. Cancelling keeps the editor in the cell until a
        ' non-blank name is entered. Default rows show their caption, so they always pass.
        If e.RowIndex >= 0 And e.ColumnIndex = 4 Then
            If e.FormattedValue.ToString.Trim = "" Then
                e.Cancel = True
                blad("Nazwa komputera nie może być pusta", Nothing, Nothing, Nothing)
            Else
                e.Cancel = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' For a default row, deletion is disabled and the name cell is locked. The name on entry goes
    ''' into kmpnazwa, the baseline for grid_wzorce_value_change.
    ''' </summary>
    Private Sub grid_wzorce_RowEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grid_WzorceDomyslne.RowEnter
        If e.RowIndex >= 0 Then
            Dim dg As DataGridViewRow = grid_WzorceDomyslne.Rows(e.RowIndex)
            If CBool(dg.Cells("wzd_Domyslny").Value) Then
                bt_wzusun.Enabled = False
                dg.Cells("wzd_NazwaKomputera").ReadOnly = True
            Else
                bt_wzusun.Enabled = True
                dg.Cells("wzd_NazwaKomputera").ReadOnly = False
            End If
            kmpnazwa = dg.Cells("wzd_NazwaKomputera").Value.ToString.Trim
        End If
    End Sub
    ''' <summary>
    ''' Writes an inline edit of the computer name only when the trimmed text differs from kmpnazwa.
    ''' kmpnazwa is updated after a successful UPDATE, so a repeated event for the same value sends
    ''' nothing. The row key comes from the hidden wzd_id cell.
    ''' </summary>
    Private Sub grid_wzorce_value_change(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grid_WzorceDomyslne.CellValueChanged
        If e.RowIndex >= 0 And e.ColumnIndex = 4 Then
            Dim dg As DataGridViewRow = grid_WzorceDomyslne.Rows(e.RowIndex)
            If kmpnazwa <> dg.Cells("wzd_NazwaKomputera").EditedFormattedValue.ToString.Trim Then
                Dim r As DataRow
                Dim myAdCn As SqlConnection
                Dim myCmd As SqlClient.SqlCommand = Nothing

                r = podmioty.Rows(cmb_pdm7.SelectedIndex)
                myAdCn = NewSqlConn(r.Item("pd_licEmail").ToString.Trim, -1)
                Try
                    If myAdCn.State <> ConnectionState.Open Then myAdCn.Open()
                    myCmd = New SqlClient.SqlCommand
                    myCmd.Connection = myAdCn
                    myCmd.CommandText = "UPDATE dbo.wy_WzDomyslny SET wzd_NazwaKomputera=@nazwa WHERE wzd_id=" & dg.Cells("wzd_id").Value.ToString.Trim
                    myCmd.Parameters.AddWithValue("@nazwa", dg.Cells("wzd_NazwaKomputera").EditedFormattedValue.ToString.Trim)
                    myCmd.CommandTimeout = 60
                    myCmd.CommandType = CommandType.Text
                    myCmd.ExecuteNonQuery()
                    kmpnazwa = dg.Cells("wzd_NazwaKomputera").EditedFormattedValue.ToString.Trim
                    myCmd.Dispose()
                Catch ex As Exception
                    tipshowtbc(grid_WzorceDomyslne, "Błąd podmiany danych", True)
                    If myCmd IsNot Nothing Then myCmd.Dispose()
                End Try
                ' These run after the Try/Catch whether or not the update succeeded. The pools are
                ' cleared so the next handler gets a fresh physical connection.
                myAdCn.Close()
                SqlClient.SqlConnection.ClearAllPools()
                myAdCn.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected non-default rows after confirmation. No is the default button, and only
    ''' Yes proceeds. The loop stops at the first default row it meets: rows processed before it are
    ''' already deleted, and the rest are left.
    ''' </summary>
    Private Sub bt_wzusun_Click(sender As System.Object, e As System.EventArgs) Handles bt_wzusun.Click
        Dim r As DataRow
        Dim myAdCn As SqlConnection = Nothing
        Dim myCmd As SqlClient.SqlCommand = Nothing

        If Not bZalogowano Then
            tipshowtbc2(bt_wzusun, "Nie zalogowano" & NewLine(1) & "do SQLa", True)
            Exit Sub
        End If
        If cmb_pdm7.SelectedIndex = -1 Then
            tipshowtbc2(bt_wzusun, "Nie są wybrane" & NewLine(1) & "podmioty", True)
            Exit Sub
        End If
        If grid_WzorceDomyslne.SelectedRows.Count = 0 Then
            tipshowtbc2(bt_wzusun, "Nie wybrano" & NewLine(1) & "wzorca", True)
            Exit Sub
        End If
        If vbNo <> MsgBox("Czy na pewno chcesz usunąć przypisane dla stanowiska ?", vbYesNo + vbDefaultButton2, "Pytanie") Then
            Try
                r = podmioty.Rows(cmb_pdm7.SelectedIndex)
                myAdCn = NewSqlConn(r.Item("pd_licEmail").ToString.Trim, 0)
                ' With several rows selected, a default row is reported by a dialog naming the
                ' template; with one row, by a tooltip on the cell.
                Dim sh As Boolean = grid_WzorceDomyslne.SelectedRows.Count > 1
                For Each dg As DataGridViewRow In grid_WzorceDomyslne.SelectedRows
                    If CBool(dg.Cells("wzd_Domyslny").Value) Then
                        If sh Then
                            blad("Nie wolno usuwać wzorców domyślnych dla podmiotu." & NewLine(1) & "Wzorzec: " & dg.Cells("wzw_Nazwa").Value.ToString, Nothing, Nothing, Nothing)
                            Exit For
                        Else
                            TipShowUniGridCell(grid_WzorceDomyslne, ToolTip1, "Nie wolno usuwać wzorców domyślnych dla podmiotu.", dg.Cells("wzd_Domyslny"), True)
                            Exit For
                        End If
                    Else
                        ' Opened only on the first real deletion, so a selection of only default
                        ' rows never opens a connection.
                        If myAdCn.State <> ConnectionState.Open Then myAdCn.Open()
                        myCmd = New SqlClient.SqlCommand
                        myCmd.Connection = myAdCn
                        myCmd.CommandText = "DELETE FROM dbo.wy_WzDomyslny WHERE wzd_id=" & dg.Cells("wzd_id").Value.ToString.Trim
                        myCmd.CommandTimeout = 60
                        myCmd.CommandType = CommandType.Text
                        myCmd.ExecuteNonQuery()
                        myCmd.Dispose()
                    End If
                Next
            Catch ex As Exception
                tipshowtbc(grid_WzorceDomyslne, "Błąd kasowania danych", True)
                If myCmd IsNot Nothing Then myCmd.Dispose()
            End Try
            Try
                If myAdCn IsNot Nothing Then myAdCn.Close()
            Catch ex As Exception
            End Try
            SqlClient.SqlConnection.ClearAllPools()
            myAdCn.Dispose()
            ' The grid is reloaded from the database so it shows what the deletes really removed.
            ' Focus then goes to the first row.
            refresh_wzorce_domyslne()
            If grid_WzorceDomyslne.Rows.Count > 0 Then
                grid_WzorceDomyslne.CurrentCell = grid_WzorceDomyslne.Rows(0).Cells("wzw_Nazwa")
                grid_WzorceDomyslne.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Edits only the first selected row, and default rows are refused. The dialog list is built in
    ''' wzr row order, so a list index is also a wzr row index. The current template is preselected;
    ''' i2 stays -1, leaving nothing selected, if its id is not in wzr.
    ''' </summary>
    Private Sub bt_wzpopraw_Click(sender As System.Object, e As System.EventArgs) Handles bt_wzpopraw.Click
        Dim r As DataRow
        Dim dg As DataGridViewRow
        Dim myAdCn As SqlConnection
        Dim myCmd As SqlClient.SqlCommand = Nothing

        If Not bZalogowano Then
            tipshowtbc2(bt_wzpopraw, "Nie zalogowano" & NewLine(1) & "do SQLa", True)
            Exit Sub
        End If
        If cmb_pdm7.SelectedIndex = -1 Then
            tipshowtbc2(bt_wzpopraw, "Nie są wybrane" & NewLine(1) & "podmioty", True)
            Exit Sub
        End If
        If grid_WzorceDomyslne.SelectedRows.Count = 0 Then
            TipShowUni(grid_WzorceDomyslne, ToolTip1, "Wybierz wzorzec", True, 1.5D)
            Exit Sub
        End If
        r = podmioty.Rows(cmb_pdm7.SelectedIndex)
        dg = grid_WzorceDomyslne.SelectedRows(0)
        If CBool(dg.Cells("wzd_Domyslny").Value) Then
            TipShowUniGridCell(grid_WzorceDomyslne, ToolTip1, "Nie wolno poprawiać wzorców domyślnych dla podmiotu", dg.Cells("wzd_NazwaKomputera"), True)
            Exit Sub
        End If
        Dim t As New fm_wzdomyslny
        Dim i As Integer
        Dim i2 As Integer = -1
        t.cmb_NazwaWzorca.Items.Clear()
        For i = 0 To wzr.Rows.Count - 1
            t.cmb_NazwaWzorca.Items.Add(wzr.Rows(i).Item("wtp_Nazwa") + ":  " + wzr.Rows(i).Item("wzw_Nazwa"))
            ' Both sides are Object, so the test is late bound. An id stored as Int32 in one
            ' column and Int64 in the other still compares by value.
            If wzr.Rows(i).Item("wzw_Id") = dg.Cells("wzd_WzorzecId").Value Then i2 = i
        Next
        t.cmb_NazwaWzorca.SelectedIndex = i2
        t.tx_nz.Text = CStr(dg.Cells("wzd_NazwaKomputera").Value)
        If t.ShowDialog = DialogResult.Cancel Then
            t.Close()
            Exit Sub
        End If
        Dim tx As String = t.tx_nz.Text.Trim
        ' i2 and i are reused here for the chosen template id and its type. wzd_Typ is taken from
        ' the template, so it stays consistent with wzd_WzorzecId.
        i2 = CInt(wzr.Rows(t.cmb_NazwaWzorca.SelectedIndex).Item("wzw_Id"))
        i = CInt(wzr.Rows(t.cmb_NazwaWzorca.SelectedIndex).Item("wzw_Typ"))
        t.Close()
        myAdCn = NewSqlConn(r.Item("pd_licEmail").ToString.Trim, -1)
        Try
            If myAdCn.State <> ConnectionState.Open Then myAdCn.Open()
            myCmd = New SqlClient.SqlCommand
            myCmd.Connection = myAdCn
            myCmd.CommandText = "UPDATE dbo.wy_WzDomyslny SET wzd_WzorzecId=" & i2.ToString() & ", wzd_Typ=" & i.ToString() & ",wzd_NazwaKomputera=@nazwa WHERE wzd_id=" & dg.Cells("wzd_id").Value.ToString.Trim
            myCmd.Parameters.AddWithValue("@nazwa", tx)
            myCmd.CommandTimeout = 60
            myCmd.CommandType = CommandType.Text
            myCmd.ExecuteNonQuery()
            myCmd.Dispose()
        Catch ex As Exception
            tipshowtbc(bt_wzpopraw, "Błąd podmiany danych", True)
            If myCmd IsNot Nothing Then myCmd.Dispose()
        End Try

        myAdCn.Close()
        SqlClient.SqlConnection.ClearAllPools()
        myAdCn.Dispose()
        refresh_wzorce_domyslne()

    End Sub

    ''' <summary>
    ''' Adds a row for the chosen template and computer name, using the same dialog as editing with
    ''' an empty name. The new key comes from tbl_insIdent_max_id. When that returns a negative
    ''' value, nothing is inserted and no message is shown, but the grid is still reloaded.
    ''' </summary>
    Private Sub bt_wzdodaj_Click(sender As System.Object, e As System.EventArgs) Handles bt_wzdodaj.Click
        Dim r As DataRow
        Dim myAdCn As SqlConnection
        Dim myCmd As SqlClient.SqlCommand = Nothing


        If Not bZalogowano Then
            tipshowtbc2(bt_wzdodaj, "Nie zalogowano" & NewLine(1) & "do SQLa", True)
            Exit Sub
        End If
        If cmb_pdm7.SelectedIndex = -1 Then
            tipshowtbc2(bt_wzdodaj, "Nie są wybrane" & NewLine(1) & "podmioty", True)
            Exit Sub
        End If

        r = podmioty.Rows(cmb_pdm7.SelectedIndex)

        Dim t As New fm_wzdomyslny

        Dim i As Integer
        t.cmb_NazwaWzorca.Items.Clear()
        For i = 0 To wzr.Rows.Count - 1
            t.cmb_NazwaWzorca.Items.Add(wzr.Rows(i).Item("wtp_Nazwa") + ":  " + wzr.Rows(i).Item("wzw_Nazwa"))
        Next
        t.tx_nz.Text = ""
        If t.ShowDialog = DialogResult.Cancel Then
            t.Close()
            Exit Sub
        End If

        Dim tx As String = t.tx_nz.Text.Trim
        Dim w As Integer = CInt(wzr.Rows(t.cmb_NazwaWzorca.SelectedIndex).Item("wzw_Id"))
        i = CInt(wzr.Rows(t.cmb_NazwaWzorca.SelectedIndex).Item("wzw_Typ"))
        t.Close()

        myAdCn = NewSqlConn(r.Item("pd_licEmail").ToString.Trim, -1)
        Try
            If myAdCn.State <> ConnectionState.Open Then myAdCn.Open()
            Dim Autoid As Integer
            Autoid = tbl_insIdent_max_id(myAdCn, "wy_WzDomyslny", 1, Nothing)
            If Autoid >= 0 Then
                myCmd = New SqlClient.SqlCommand
                myCmd.Connection = myAdCn
                ' Only the computer name is passed as a parameter; the id, template and type are
                ' integers put straight into the text.
                myCmd.CommandText = "INSERT INTO dbo.wy_WzDomyslny (wzd_id, wzd_WzorzecId, wzd_NazwaKomputera, wzd_Typ) VALUES (" & Autoid.ToString & ", " & w.ToString & ", @nazwa ," & i.ToString & ")"
                myCmd.Parameters.AddWithValue("@nazwa", tx)
                myCmd.CommandTimeout = 60
                myCmd.CommandType = CommandType.Text
                myCmd.ExecuteNonQuery()
                myCmd.Dispose()
            End If
        Catch ex As Exception
            tipshowtbc2(bt_wzdodaj, "Błąd dodania danych", True)
            If myCmd IsNot Nothing Then myCmd.Dispose()
        End Try
        myAdCn.Close()
        SqlClient.SqlConnection.ClearAllPools()
        myAdCn.Dispose()
        refresh_wzorce_domyslne()
        grid_WzorceDomyslne.Focus()
    End Sub


    ''' <summary>
    ''' Both script buttons run the same checks and call skrypt_do_gt, with False here and True for
    ''' restore. The second argument is True for any script except the last list item, which uses
    ''' SkryptSQLTrans. For example, with five scripts, index 2 passes True and index 4 passes
    ''' SkryptSQLTrans.
    ''' </summary>
    Private Sub bt_dodaj_skrypt_Click(sender As System.Object, e As System.EventArgs) Handles bt_dodaj_skrypt.Click
        If Not bZalogowano Then
            tipshowtbc2(bt_dodaj_skrypt, "Nie zalogowano" & NewLine(1) & "do SQLa", True)
            Exit Sub
        End If
        ' Or evaluates both conditions; either no entities or no selected script stops the action.
        If podmioty.Rows.Count = 0 Or cmb_skrypt.SelectedIndex = -1 Then
            tipshowtbc2(bt_dodaj_skrypt, "Nie ma co robić", True)
            Exit Sub
        End If
        skrypt_do_gt(False, cmb_skrypt.SelectedIndex <> cmb_skrypt.Items.Count - 1 OrElse SkryptSQLTrans)
    End Sub

    Private Sub bt_przyworc_skrypt_Click(sender As System.Object, e As System.EventArgs) Handles bt_przyworc_skrypt.Click
        If Not bZalogowano Then
            tipshowtbc2(bt_przyworc_skrypt, "Nie zalogowano" & NewLine(1) & "do SQLa", True)
            Exit Sub
        End If
        If podmioty.Rows.Count = 0 Or cmb_skrypt.SelectedIndex = -1 Then
            tipshowtbc2(bt_przyworc_skrypt, "Nie ma co robić", True)
            Exit Sub
        End If
        ' Same rule as bt_dodaj_skrypt_Click for the second argument; only the first argument
        ' differs.
        skrypt_do_gt(True, cmb_skrypt.SelectedIndex <> cmb_skrypt.Items.Count - 1 OrElse SkryptSQLTrans)
    End Sub
End Class
