' Runs SQL Server maintenance actions from the form: it reads a backup file's header, deletes or
' detaches a database, and shrinks or consistency-checks databases one at a time or in a batch. It
' also lays out the grid columns for check results. Handlers take the database name from
' cmb_db_SqlBaza. In batch mode they instead map the IDs checked in opc_db_wybor to names through
' the bazy table, then pass SQL text to sql_wykonaj_baza or call dbcc_check. The shared
' WTrakcieOperacji flag makes each handler return at once while a batch runs. Batch progress is
' written row by row into a two-column DataTable bound to DVgrid_log, and Application.DoEvents
' repaints the form between databases.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region "Systemy tej samej licencji - tutaj powinny być wszystkie finkcje uniwersalne"
#Region "BACKUP"

#End Region
#End Region

#Region "General"
#Region "SQL"

    ''' <summary>
    ''' Summarizes a backup file in lb_db_bak_info as server release, database name and finish date.
    ''' It gets these from RESTORE HEADERONLY run on a master connection. Any exception is
    ''' swallowed, so a bad path or unreadable file leaves the label as it was.
    ''' </summary>
    Private Sub InfoBakFile(ByVal BakFile As String)
        Dim dt As New DataTable
        Dim dbCon As SqlClient.SqlConnection = Nothing
        Dim sMsgbPom As String = ""
        Try
            dbCon = NewSqlConn("master", -1)
            ' If the query fails or returns no rows, Exit Try jumps past the parsing straight to
            ' the cleanup block below, so nothing on the form changes. The path is quoted through
            ' str2sqlQuot before being placed in the statement.
            If Not (sql_Select(dbCon, True, dt, "RESTORE HEADERONLY FROM DISK = " & str2sqlQuot(BakFile, False) & " ;", Nothing, Nothing, 1500, Nothing)) OrElse dt.Rows.Count <= 0 Then Exit Try
            ' RESTORE HEADERONLY returns one row per backup set, so taking the last row summarizes
            ' the last set stored in the file.
            With dt.Rows(dt.Rows.Count - 1)
                If Not IsDBNull(.Item("DatabaseVersion")) Then
                    ' The ranges are half-open and contiguous, so exactly one release label is
                    ' appended. For example, DatabaseVersion 661 fails every test except 660 <= v
                    ' < 684 and yields " SQL 2008 R2". A value of 900 falls only into the
                    ' open-ended last range.
                    Dim iVers As Integer = CInt(.Item("DatabaseVersion"))
                    sMsgbPom &= " SQL "
                    If iVers < 408 Then sMsgbPom &= "6.0"
                    If iVers >= 408 And iVers < 515 Then sMsgbPom &= "6.5"
                    If iVers >= 515 And iVers < 539 Then sMsgbPom &= "7.0"
                    If iVers >= 539 And iVers < 611 Then sMsgbPom &= "2000"
                    If iVers >= 611 And iVers < 612 Then sMsgbPom &= "2005"
                    If iVers >= 612 And iVers < 655 Then sMsgbPom &= "2005 SP2+"
                    If iVers >= 655 And iVers < 660 Then sMsgbPom &= "2008"
                    If iVers >= 660 And iVers < 684 Then sMsgbPom &= "2008 R2"
                    If iVers >= 684 And iVers < 782 Then sMsgbPom &= "2012"
                    If iVers >= 782 And iVers < 852 Then sMsgbPom &= "2014"
                    If iVers >= 852 And iVers < 869 Then sMsgbPom &= "2016"
                    If iVers >= 869 Then sMsgbPom &= "2017 lub nowszy"
                End If
                If Not IsDBNull(.Item("DataBaseName")) Then
                    ' Besides the summary, the database name found in the backup is copied into
                    ' tx_db_nazwa_bazy.
                    tx_db_nazwa_bazy.Text = CStr(.Item("DataBaseName"))
                    sMsgbPom += "  Baza: " & .Item("DataBaseName")
                End If
                If Not IsDBNull(.Item("BackupFinishDate")) Then
                    sMsgbPom &= " z " & dt2str(.Item("BackupFinishDate"), Daty2StrEnum.Dt2StrPolska)
                End If
            End With
            ' The label is shown only when at least one header field was non-null; otherwise its
            ' visibility and text stay unchanged.
            If Not String.IsNullOrEmpty(sMsgbPom) Then
                lb_db_bak_info.Visible = True
                lb_db_bak_info.Text = sMsgbPom
            End If
        Catch ex As Exception
        End Try
        ' Cleanup runs in its own Try so it happens after success, after the early Exit Try, and
        ' after an exception. dbCon is Nothing when NewSqlConn failed.
        Try
            If Not dbCon Is Nothing Then
                dbCon.Close()
                dbCon.Dispose()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Drops the database named in the combo from a master connection. Its backup history in msdb
    ''' is deleted first, then DROP DATABASE runs. A closing bracket in the name is doubled for the
    ''' bracketed identifier, so a]b becomes [a]]b].
    ''' </summary>
    Private Sub bt_usun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_usun.Click
        If WTrakcieOperacji Then Exit Sub
        DVgrid_log.ContextMenuStrip = CMnuBazySQL
        Dim BazaSQL As String
        BazaSQL = cmb_db_SqlBaza.Text
        sql_wykonaj_baza(RodzajRaportowaniaZakonczenia.TipShow, RodzajBlokadyBazy.BlokujGdyUzyta, False, bt_usun, "master", BazaSQL, "EXEC msdb.dbo.sp_delete_database_backuphistory @database_name = " & str2sqlQuot(BazaSQL, False), "DROP DATABASE [" & BazaSQL.Replace("]", "]]") & "]", "", False, False, False, True)
        ' This runs whenever the combo held a name; the Boolean from sql_wykonaj_baza is not
        ' consulted. Button_login reloads the server view and the file, backup and name fields are
        ' cleared either way.
        If Not String.IsNullOrEmpty(BazaSQL) Then
            Button_login()
            grid_sql.Focus()
            DataFilePathBox.Text = ""
            tx_db_backup.Text = ""
            tx_db_nazwa_bazy.Text = ""
            LogFilePathBox.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Detaches the database named in the combo through sp_detach_db on master. Only one statement
    ''' is passed; the other SQL arguments are empty strings.
    ''' </summary>
    Private Sub bt_odlacz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_odlacz.Click
        If WTrakcieOperacji Then Exit Sub
        DVgrid_log.ContextMenuStrip = CMnuBazySQL
        Dim BazaSQL As String
        BazaSQL = cmb_db_SqlBaza.Text
        sql_wykonaj_baza(RodzajRaportowaniaZakonczenia.TipShow, RodzajBlokadyBazy.BlokujGdyUzyta, False, bt_odlacz, "master", BazaSQL, "EXEC master.dbo.sp_detach_db @dbname = " & str2sqlQuot(BazaSQL, False), "", "", False, False, False, True)
        ' As with deletion, the view is reloaded and the path fields cleared whenever a name was
        ' present, whatever the detach outcome.
        If Not String.IsNullOrEmpty(BazaSQL) Then
            Button_login()
            grid_sql.Focus()
            DataFilePathBox.Text = ""
            tx_db_backup.Text = ""
            tx_db_nazwa_bazy.Text = ""
            LogFilePathBox.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Opens a connection to the server typed in tx_SqlSrv. When ch_sqlauth is checked it uses
    ''' Windows integrated security; otherwise it uses the login and password boxes, each passed
    ''' through NameConnStr. A timeout of -1 leaves the driver default. Every failure is reported
    ''' through blad and returns Nothing, so callers must test the result.
    ''' </summary>
    Private Function NewSqlConn(ByVal BazaSQL As String, Optional ByVal ConnectionTimeOut As Integer = -1) As System.Data.SqlClient.SqlConnection
        Try
            ' The connection string always names master. Application Name tags the session on the
            ' server.
            Dim dbCon As New System.Data.SqlClient.SqlConnection("server=" & NameConnStr(tx_SqlSrv.Text.Trim) & ";" & If(ch_sqlauth.Checked, "Integrated Security=SSPI", "uid=" & NameConnStr(tx_SqlLogin.Text.Trim) & ";pwd=" & NameConnStr(tx_SqlPasswd.Text.Trim)) & If(ConnectionTimeOut <> -1, ";Connection Timeout=" & ConnectionTimeOut.ToString, "") & ";database=master;Application Name=CynoZa2;")
            If dbCon.State <> ConnectionState.Open Then dbCon.Open()
            ' The switch happens only for a non-empty name, so passing "master" or "" leaves the
            ' session on master. A missing or inaccessible database makes ChangeDatabase throw,
            ' which lands in the Catch.
            If Not String.IsNullOrEmpty(BazaSQL) Then dbCon.ChangeDatabase(BazaSQL)
            Return dbCon
        Catch ex As Exception
            blad("Błąd otwarcia bazy danych: " & BazaSQL, ex, Nothing, Nothing)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Shrinks databases after checking that a SQL login exists. With BatchModeCheckBox checked it
    ''' shrinks every database checked in opc_db_wybor and logs each result. Otherwise it shrinks
    ''' the one in the combo, warning first if pracuje_subiekt reports it as in use.
    ''' </summary>
    Private Sub bt_shrink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_shrink.Click
        If WTrakcieOperacji Then Exit Sub
        If Not bZalogowanoSQL Then
            tipshowtbc(bt_shrink, "Nie zalogowano" & NewLine(1) & "do SQLa", True)
            Exit Sub
        End If
        DVgrid_log.ContextMenuStrip = CMnuBazySQL
        If BatchModeCheckBox.Checked Then
            Dim selID As Integer() = opc_db_wybor.ZaznaczoneID
            If selID.Length = 0 Then
                tipshowtbc(bt_shrink, "Wybierz bazy" & NewLine(1) & "SQL", True)
                Exit Sub
            End If
            ' DefaultButton2 makes No the default answer, so pressing Enter cancels the batch.
            If MsgBox("Nie jest zalecane przeprowadzanie kompaktowania podczas, gdy ktoś pracuje na bazie danych, z powodu dużego obciążenia serwera SQL." & NewLine(1) & vbNewLine & "Czy wykonać operację ?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "CynoZa") = MsgBoxResult.No Then Exit Sub
            ' The flag is raised before the loop because the DoEvents calls inside it let further
            ' clicks through; every handler here returns early while the flag is set.
            WTrakcieOperacji = True
            cmb_db_SqlBaza.Enabled = False
            BatchModeLink.Enabled = False
            ProgressBar.Visible = True
            ProgressBar.Value = 0
            Me.Refresh()
            Application.DoEvents()
            DVgrid_log.DataSource = Nothing
            DVgrid_log.Columns.Clear()
            DtWynikSQLClear(True)
            Dim bazaSQL As String
            Dim dt As New DataTable
            dt.Rows.Clear()
            dt.Columns.Clear()
            ' In the dbcc handler, iBlad is set to 1 on failure rows; DVUkryjiBladCol is called
            ' right after binding.
            dt.Columns.Add("Wiadomość", Type.GetType("System.String"))
            dt.Columns.Add("iBlad", Type.GetType("System.Int32"))
            Me.Cursor = Cursors.WaitCursor
            DVgrid_log.DataSource = dt
            DVUkryjiBladCol()
            For i As Integer = 0 To selID.Length - 1
                bazaSQL = ""
                ' The scan covers all of bazy, so if several rows share a dbid the last one wins.
                ' With no match the name stays empty, the database is skipped, and progress still
                ' advances.
                For j As Integer = 0 To bazy.Rows.Count - 1
                    If bazy.Rows(j)("dbid") = selID(i) Then
                        bazaSQL = bazy.Rows(j)("name")
                    End If
                Next
                If bazaSQL.Trim.Length > 0 Then
                    Dim dr As DataRow = dt.NewRow
                    dr.Item("Wiadomość") = "Baza SQL: " & bazaSQL
                    dt.Rows.Add(dr)
                    DVgrid_log.Refresh()
                    Application.DoEvents()
                    ' Two statements are passed: SHRINKDATABASE without a target, and
                    ' SHRINKDATABASE with a target free-space percentage of 0. A True result marks
                    ' the log row OK.
                    If sql_wykonaj_baza(RodzajRaportowaniaZakonczenia.Brak, RodzajBlokadyBazy.BrakBlokadyBazy, False, bt_shrink, "master", bazaSQL, "DBCC SHRINKDATABASE(" & str2sqlQuot(bazaSQL, False) & ")", "DBCC SHRINKDATABASE(" & str2sqlQuot(bazaSQL, False) & ", 0 )", "", False, True, False, True) = True Then
                        dr.Item("Wiadomość") = "Baza SQL: " & bazaSQL & ".....OK"
                    Else
                        dr.Item("Wiadomość") = "Baza SQL: " & bazaSQL & ".....BŁĄD"
                        'Wpisz pod spodem komunikaty błędów
                        For Each dr2 As Object In SqlResultTable.Rows
                            dr = dt.NewRow
                            dr.Item("Wiadomość") = "   " + dr2.Item("Wiadomość")
                            dt.Rows.Add(dr)
                        Next
                    End If
                    OdswiezDaneBazySQL(bazaSQL, False)
                End If
                ' Progress counts processed entries, including skipped ones. With 3 selected,
                ' after the second one Int(2 / 3 * 100) gives 66.
                ProgressBar.Value = Int((i + 1) / selID.Length * 100)
                ' Selecting the last cell scrolls the grid so the newest message stays visible.
                If DVgrid_log.Rows.Count > 0 Then DVgrid_log.CurrentCell = DVgrid_log.Rows(DVgrid_log.Rows.Count - 1).Cells("Wiadomość")
                DVgrid_log.Refresh()
                MainStatusStrip.Refresh()
                System.Windows.Forms.Application.DoEvents()
                System.Threading.Thread.Sleep(50)
            Next
            Me.Cursor = Cursors.Default
            ProgressBar.Value = 100
            System.Windows.Forms.Application.DoEvents()
            ProgressBar.Visible = False
            System.Windows.Forms.Application.DoEvents()
            WTrakcieOperacji = False
            cmb_db_SqlBaza.Enabled = True
            BatchModeLink.Enabled = True
            DVGridLogKoloruj()
            MsgBox("Gotowe", MsgBoxStyle.Information, "Wiadomość")
        Else
            ' Single mode requires a real selection in the combo, not just typed text.
            If cmb_db_SqlBaza.SelectedIndex = -1 Then
                Wspolne_RALSAZA.TipShowUni(bt_shrink, ToolTip1, "Nie jest wybrana baza SQL", True, 1.5D)
                Exit Sub
            End If
            Dim BazaSQL As String
            BazaSQL = cmb_db_SqlBaza.Text
            DtSQLResClear()
            DVgrid_log.Columns.Clear()
            DtWynikSQLClear(False)
            DVgrid_log.DataSource = Nothing
            Dim dbCon As SqlClient.SqlConnection
            dbCon = NewSqlConn(BazaSQL, -1)
            If dbCon Is Nothing Then Exit Sub
            ' Clearing the pools closes this process's idle pooled connections before the usage
            ' check.
            SqlClient.SqlConnection.ClearAllPools()
            If pracuje_subiekt(dbCon, BazaSQL, False) Then
                If MsgBox("Baza danych jest używana. Nie jest zalecane przeprowadzanie kompaktowania kiedy ktoś pracuje z powodu dużego obciążenia serwera SQL." & NewLine(1) & vbNewLine & "Czy wykonać operację ?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "CynoZa") = MsgBoxResult.No Then
                    tipshowtbc(bt_shrink, "Baza jest" & NewLine(1) & "w użyciu", True)
                    dbCon.Close()
                    dbCon.Dispose()
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
            End If
            ' The check connection is closed and the pools are cleared again, so no connection
            ' from this application stays open on the target database during the shrink.
            dbCon.Close()
            dbCon.Dispose()
            SqlClient.SqlConnection.ClearAllPools()
            ' Completion is reported in a message box in this mode; in batch mode the log grid
            ' reports it instead.
            sql_wykonaj_baza(RodzajRaportowaniaZakonczenia.MsgBox, RodzajBlokadyBazy.BrakBlokadyBazy, False, bt_shrink, "master", BazaSQL, "DBCC SHRINKDATABASE(" & str2sqlQuot(BazaSQL, False) & ")", "DBCC SHRINKDATABASE(" & str2sqlQuot(BazaSQL, False) & ", 0 )", "", False, False, False, True)
            OdswiezDaneBazySQL(BazaSQL, True)
        End If
    End Sub

    ''' <summary>
    ''' Runs consistency checks through dbcc_check, either on every database checked in opc_db_wybor
    ''' with per-database result rows, or on the combo's database after a confirmation. Both paths
    ''' end by resetting the busy state and colouring the log.
    ''' </summary>
    Private Sub bt_dbcc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_dbcc.Click
        Dim BazaSQL As String
        Dim i As Integer
        Dim dt As New DataTable
        Dim selID As Integer()
        ' The name is read before the guards because single mode uses it directly; batch mode
        ' overwrites it per entry.
        BazaSQL = cmb_db_SqlBaza.Text
        If WTrakcieOperacji Then Exit Sub
        If Not bZalogowanoSQL Then
            tipshowtbc(bt_dbcc, "Nie zalogowano" & NewLine(1) & "do SQLa", True)
            Exit Sub
        End If
        DVgrid_log.ContextMenuStrip = CMnuBazySQL
        If BatchModeCheckBox.Checked Then
            selID = opc_db_wybor.ZaznaczoneID
            Dim kop As Integer = selID.Length
            If kop = 0 Then
                tipshowtbc(bt_dbcc, "Wybierz bazy" & NewLine(1) & "SQL", True)
                Exit Sub
            End If
            If MsgBox("Nie jest zalecane przeprowadzanie kontroli baz danych podczas, gdy ktoś pracuje na bazie danych, z powodu dużego obciążenia serwera SQL." & NewLine(1) & NewLine(1) & "Czy wykonać operację ?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "CynoZa") = MsgBoxResult.No Then Exit Sub
            WTrakcieOperacji = True
            ' The abort button becomes visible and DBPrzerwijProces is reset. A result of 5 from
            ' dbcc_check ends the loop.
            AbortButton.Visible = True
            DBPrzerwijProces = False
            BatchModeLink.Enabled = False
            WTrakcieOperacji = True
            cmb_db_SqlBaza.Enabled = False
            ProgressBar.Visible = True
            ProgressBar.Value = 0
            Me.Refresh()
            Application.DoEvents()
            DVgrid_log.DataSource = Nothing
            DVgrid_log.Columns.Clear()
            DtWynikSQLClear(True)
            dt.Rows.Clear()
            dt.Columns.Clear()
            dt.Columns.Add("Wiadomość", Type.GetType("System.String"))
            dt.Columns.Add("iBlad", Type.GetType("System.Int32"))
            Me.Cursor = Cursors.WaitCursor
            DVgrid_log.DataSource = dt
            DVUkryjiBladCol()

            For i = 0 To kop - 1
                BazaSQL = ""
                For j As Integer = 0 To bazy.Rows.Count - 1
                    If bazy.Rows(j)("dbid") = selID(i) Then
                        BazaSQL = bazy.Rows(j)("name")
                    End If
                Next
                If BazaSQL.Trim.Length > 0 Then
                    Dim dr As System.Data.DataRow = dt.NewRow
                    dr.Item("Wiadomość") = "Baza SQL: " & BazaSQL
                    dt.Rows.Add(dr)
                    DVgrid_log.Refresh()
                    If DVgrid_log.Rows.Count > 0 Then DVgrid_log.CurrentCell = DVgrid_log.Rows(DVgrid_log.Rows.Count - 1).Cells("Wiadomość")
                    System.Windows.Forms.Application.DoEvents()
                    Dim retv As Integer = dbcc_check(BazaSQL, True)
                    ' Result codes from dbcc_check map as follows: 0 OK, 1 DBCC errors, 2
                    ' constraint-check errors, 5 interrupted, and any other value is a generic
                    ' error. Every error case sets iBlad to 1.
                    Select Case retv
                        Case 0
                            dr.Item("Wiadomość") = "Baza SQL: " & BazaSQL & "........OK. Brak błędów"
                        Case 1
                            dr.Item("Wiadomość") = "Baza SQL: " & BazaSQL & ".......BŁĘDY DBCC. Sprawdź bazę w trybie pojedynczym"
                            dr.Item("iBlad") = 1
                        Case 2
                            dr.Item("Wiadomość") = "Baza SQL: " & BazaSQL & ".......BŁĘDY W SPRAWDZANIU CONSTRAIT. Sprawdź bazę w trybie pojedynczym"
                            dr.Item("iBlad") = 1
                        Case 5
                            dr.Item("Wiadomość") = "Baza SQL: " & BazaSQL & ".......PRZERWANO PROCES"
                            ' Leaving the loop here skips the progress update and refresh for this
                            ' entry, and every remaining selected database stays unchecked.
                            Exit For
                        Case Else
                            dr.Item("Wiadomość") = "Baza SQL: " & BazaSQL & ".......BŁĘDY INNE. Sprawdź bazę w trybie pojedynczym"
                            dr.Item("iBlad") = 1
                    End Select
                End If
                ProgressBar.Value = Int((i + 1) / kop * 100)
                DVgrid_log.Refresh()
                MainStatusStrip.Refresh()
                System.Windows.Forms.Application.DoEvents()
                ' Unlike the shrink loop, the refresh runs for every entry, including skipped
                ' ones, with whatever name was resolved.
                OdswiezDaneBazySQL(BazaSQL, False)
            Next
            Me.Cursor = Cursors.Default
            ProgressBar.Value = 100
            MainStatusStrip.Refresh()
            System.Windows.Forms.Application.DoEvents()
            ProgressBar.Visible = False
            System.Windows.Forms.Application.DoEvents()
            BatchModeLink.Enabled = True
        Else
            ' With And, this proceeds when either a combo item is selected or a name has been
            ' typed; only when both are missing does it stop.
            If cmb_db_SqlBaza.SelectedIndex = -1 And String.IsNullOrEmpty(BazaSQL) Then
                tipshowtbc(bt_dbcc, "Nie jest" & NewLine(1) & "wybrana" & NewLine(1) & "baza SQL", True)
                Exit Sub
            End If
            If MsgBox("Czy na pewno wykonać operację: " & bt_dbcc.Text & NewLine(1) & "Nazwa bazy: " & BazaSQL, MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "CynoZa") = MsgBoxResult.No Then Exit Sub
            WTrakcieOperacji = True
            cmb_db_SqlBaza.Enabled = False
            ' The return code is not used in single mode. The call is made with False, unlike the
            ' batch call, which passes True.
            dbcc_check(BazaSQL, False)
            OdswiezDaneBazySQL(BazaSQL, True)
        End If
        ' Shared ending for both modes: the abort button is hidden, the busy flag cleared and the
        ' combo re-enabled before colouring and the final message.
        AbortButton.Visible = False
        WTrakcieOperacji = False
        cmb_db_SqlBaza.Enabled = True
        DVGridLogKoloruj()
        MsgBox("Zrobione...", MsgBoxStyle.Information, "CynoZa")
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Hides every column of DVgrid_log and then shows only eight named ones. Error, Level, State,
    ''' DbId and IndexId get a fixed width of 50. MessageText, RepairLevel and ObjectId keep
    ''' automatic sizing with fill weights in the ratio 300:50:50. Each name must exist in the bound
    ''' source, or Columns.Item throws.
    ''' </summary>
    Private Sub SetDBGridLogCol()
        If DVgrid_log.Columns.Count > 0 Then
            For Each dc As DataGridViewColumn In DVgrid_log.Columns
                dc.Visible = False
            Next
            DVgrid_log.Columns.Item("Error").Visible = True
            DVgrid_log.Columns.Item("Level").Visible = True
            DVgrid_log.Columns.Item("State").Visible = True
            DVgrid_log.Columns.Item("MessageText").Visible = True
            DVgrid_log.Columns.Item("RepairLevel").Visible = True
            DVgrid_log.Columns.Item("DbId").Visible = True
            DVgrid_log.Columns.Item("ObjectId").Visible = True
            DVgrid_log.Columns.Item("IndexId").Visible = True
            DVgrid_log.Columns.Item("Error").Resizable = DataGridViewTriState.NotSet
            ' AutoSizeMode None is set before Width; otherwise an automatic sizing mode would
            ' override the fixed width.
            DVgrid_log.Columns.Item("Error").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            DVgrid_log.Columns.Item("Error").Width = 50
            DVgrid_log.Columns.Item("Level").Resizable = DataGridViewTriState.NotSet
            DVgrid_log.Columns.Item("Level").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            DVgrid_log.Columns.Item("Level").Width = 50
            DVgrid_log.Columns.Item("State").Resizable = DataGridViewTriState.NotSet
            DVgrid_log.Columns.Item("State").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            DVgrid_log.Columns.Item("State").Width = 50
            ' Fill weights only matter for columns in Fill sizing mode; here MessageText gets six
            ' times the share of RepairLevel or ObjectId.
            DVgrid_log.Columns.Item("MessageText").FillWeight = 300
            DVgrid_log.Columns.Item("RepairLevel").FillWeight = 50
            DVgrid_log.Columns.Item("DbId").Resizable = DataGridViewTriState.NotSet
            DVgrid_log.Columns.Item("DbId").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            DVgrid_log.Columns.Item("DbId").Width = 50
            DVgrid_log.Columns.Item("ObjectId").FillWeight = 50
            DVgrid_log.Columns.Item("IndexId").Resizable = DataGridViewTriState.NotSet
            DVgrid_log.Columns.Item("IndexId").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            DVgrid_log.Columns.Item("IndexId").Width = 50
        End If
    End Sub

#End Region
#End Region

End Class
