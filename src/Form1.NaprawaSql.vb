' Event handlers on the main form for database maintenance: reopening a closed fiscal year for a
' selected entity, forcing a database into EMERGENCY mode and checking it, switching AUTO_CLOSE
' for one or several databases, listing per-table space usage, opening the trigger dialog and
' switching mail inserts on or off. Each handler first checks the shared login flags (bZalogowano
' for entity data, bZalogowanoSQL for server work) and most check the shared busy flag
' WTrakcieOperacji, then exit early with a tooltip when a precondition fails. Server-level
' handlers write their results into SqlResultTable, which is bound to DVgrid_log, and then call
' OdswiezDaneBazySQL to reload the state of the affected database. Database names are put into
' T-SQL by doubling "]" inside bracketed identifiers and "'" inside string literals.
Imports System.Data.SqlClient

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Diagnostyka"

    ''' <summary>
    ''' Reopens the fiscal year chosen in cmb_RokObrotowy by setting robr_Zamkniety to 0 in the
    ''' database of the entity chosen in cmb_pdm_odksiegowanie, then reloads lataobr and reselects
    ''' the year so the form shows the new state.
    ''' </summary>
    Private Sub bt_rok_odtwierdz_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles bt_rok_odtwierdz.Click

        Dim tSql As String
        Dim conSql As SqlConnection
        Dim StatusProc As Boolean = True
        Dim NrRoku As Integer
        Dim transakcjaSQL As SqlClient.SqlTransaction = Nothing

        If Not bZalogowano Then
            tipshowtbc2(bt_rok_odtwierdz, "Nie zalogowano" & NewLine(1) & "do SQLa", True)
            Exit Sub
        End If

        If cmb_pdm_odksiegowanie.SelectedIndex = -1 Then
            tipshowtbc2(bt_rok_odtwierdz, "Nie jest" & NewLine(1) & "wybrany" & NewLine(1) & "podmiot", True)
            Exit Sub
        End If

        If cmb_RokObrotowy.SelectedIndex = -1 Then
            tipshowtbc2(bt_rok_odtwierdz, "Nie wybrano" & NewLine(1) & "roku obrotowego", True)
            Exit Sub
        End If

        ' Uses the cached lataobr row at the combo's index, so lataobr rows and combo items must
        ' stay in the same order; a year that is not closed has nothing to reopen.
        If Not lataobr.Rows(cmb_RokObrotowy.SelectedIndex).Item("robr_Zamkniety") Then
            tipshowtbc2(bt_rok_odtwierdz, "Rok obrotowy" & NewLine(1) & "niezamknięty", True)
            Exit Sub
        End If

        ' Two confirmations in a row, each with the second button (No) as the default, so pressing
        ' Enter cancels.
        If MsgBox("Czy NA PEWNO anulować zamknięcie roku obrotowego: " & NewLine(1) & cmb_RokObrotowy.Text & " ?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Pytanie") = MsgBoxResult.No Then
            Exit Sub
        End If

        If MsgBox("Czy wykonano archiwizację ?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Pytanie") = MsgBoxResult.No Then
            Exit Sub
        End If

        ' -1 marks a missing id; the database work below runs only for a positive id, so a DBNull
        ' id skips it.
        NrRoku = -1
        If Not IsDBNull(lataobr.Rows(cmb_RokObrotowy.SelectedIndex)("robr_Id")) Then
            NrRoku = CInt(lataobr.Rows(cmb_RokObrotowy.SelectedIndex)("robr_Id"))
        End If

        If NrRoku > 0 Then

            'ustawienie połączenia
            conSql = NewSqlConn(podmioty.Rows(cmb_pdm_odksiegowanie.SelectedIndex)("pd_licEmail").ToString.Trim, -1)

            ' The connection is built from the selected entity's pd_licEmail value, so the UPDATE
            ' runs against that entity's database, not the server-level selection.
            Try

                If conSql.State <> ConnectionState.Open Then conSql.Open()

                ' The UPDATE runs inside a transaction and is committed only when sql_Exec reports
                ' success; otherwise it is rolled back, so the year is never left half-updated.
                transakcjaSQL = conSql.BeginTransaction()

                tSql = "UPDATE dbo.pd_RokObrotowy SET robr_Zamkniety=0 WHERE robr_Id=" & NrRoku.ToString
                If Not sql_Exec(conSql, True, tSql, "Błąd anulowania zamknięcia roku obrotowego", transakcjaSQL, Nothing, 1500) Then StatusProc = False

                If StatusProc Then
                    transakcjaSQL.Commit()
                Else
                    transakcjaSQL.Rollback()
                End If

            Catch ex As Exception
                ' The transaction is Nothing when the failure happened while opening the
                ' connection or starting the transaction, so there is nothing to roll back then.
                If transakcjaSQL IsNot Nothing Then transakcjaSQL.Rollback()
                blad("Błąd anulowania zamknięcia roku obrotowego.", ex, Nothing, Nothing)
                StatusProc = False
            End Try

            ' Reloads lataobr with ISNULL defaults (robr_Zamkniety 0, bo_id -1, flags 0), so later
            ' checks such as the one on robr_Zamkniety never see DBNull; the LEFT JOIN keeps years
            ' that have no opening balance.
            If Not sql_Select(conSql, StatusProc, lataobr, "SELECT robr_Id, robr_Symbol, robr_DataOd, robr_DataDo, ISNULL (robr_Zamkniety,0) as robr_Zamkniety, ISNULL (bo_id,-1) as bo_id, ISNULL (bo_Zatwierdzony,0) as bo_Zatwierdzony, ISNULL (bo_Korygowany,0) as bo_Korygowany, bo_Data FROM dbo.pd_RokObrotowy LEFT JOIN dbo.dkr_BilansOtwarcia ON bo_idRoku=robr_Id", "Błąd odczytu danych lat obrotowych", Nothing, 1500, Nothing) Then
                StatusProc = False
            End If

            ' Cleanup errors are swallowed on purpose so a failed close does not hide the result
            ' of the update; ClearAllPools also drops pooled connections.
            Try
                conSql.Close()
                conSql.Dispose()
                SqlConnection.ClearAllPools()
            Catch ex As Exception
            End Try

            ' NrRoku is reused to hold the combo index. Setting the index to -1 and back makes it
            ' change twice, so SelectedIndexChanged handlers run again against the reloaded
            ' lataobr.
            NrRoku = cmb_RokObrotowy.SelectedIndex
            cmb_RokObrotowy.SelectedIndex = -1
            Me.Refresh()
            cmb_RokObrotowy.SelectedIndex = NrRoku
            Me.Refresh()

        End If


        If StatusProc Then
            tipshowtbc2(bt_rok_odtwierdz, "Anulowano" & NewLine(1) & "zamknięcie....", True)
        End If

    End Sub

#End Region

#Region "Naprawa SQLa"

    ''' <summary>
    ''' Runs sp_resetstatus, switches the chosen database to EMERGENCY and runs DBCC CHECKDB through
    ''' sql_wykonaj_baza on the master connection, then refreshes the grid and the database info.
    ''' </summary>
    Private Sub bt_db_suspect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bt_db_suspect.Click

        Dim BazaName As String = cmb_db_SqlBaza.Text

        If WTrakcieOperacji Then Exit Sub

        If Not bZalogowanoSQL Then
            tipshowtbc(bt_db_suspect, "Nie zalogowano" & NewLine(1) & "do SQLa", True)
            Exit Sub
        End If

        'ustwaienie kontextmenustr.
        DVgrid_log.ContextMenuStrip = CMnuBazySQL

        If String.IsNullOrEmpty(BazaName) Then
            tipshowtbc(bt_db_suspect, "Nie wybrano" & NewLine(1) & "bazy danych", True)
            Exit Sub
        End If

        ' The status comes from the bazy row at the combo's index; a database not in SUSPECT state
        ' needs an extra confirmation, again with No as the default.
        If bazy.Rows(cmb_db_SqlBaza.SelectedIndex)("status").ToString.ToUpper <> "SUSPECT" Then
            If JR.Utils.GUI.Forms.FlexibleMessageBox.Show("Uwaga !<cr>Baza danych: " & BazaName & "<cr><b>NIE JEST w stanie SUSPECT</b><cr><cr><c>Czy <b>NA PEWNO</b> wykonać zmianę stanu bazy ?", "Zmiana bazy SUSPECT", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                Exit Sub
            End If
        End If

        ' Each statement escapes the name for its own context. sp_resetstatus takes a string, so
        ' "'" is doubled; ALTER DATABASE uses a bracketed identifier, so "]" is doubled; CHECKDB
        ' sits in a bracketed identifier inside an EXEC('...') string, so both are doubled. A name
        ' a]b'c becomes [a]]b''c] in the last statement.
        Dim StatusProc As Boolean = sql_wykonaj_baza(RodzajRaportowaniaZakonczenia.TipShow, RodzajBlokadyBazy.BrakBlokadyBazy, True, bt_db_suspect, "master", BazaName, "EXEC sp_resetstatus '" & BazaName.Replace("'", "''") & "'", "ALTER DATABASE [" & BazaName.Replace("]", "]]") & "] SET EMERGENCY", "EXEC ('DBCC CHECKDB ([" & BazaName.Replace("]", "]]").Replace("'", "''") & "]) WITH TABLERESULTS, DATA_PURITY')", False, False, False, True)

        ' Column layout errors are ignored so that the data refresh and the final message still
        ' happen.
        Try
            SetDBGridLogCol()
        Catch ex As Exception
        End Try

        ' The refresh runs whether or not the statements succeeded, so the grid shows the
        ' database's current status either way.
        OdswiezDaneBazySQL(BazaName, True)

        If StatusProc Then
            MsgBox("UWAGA ! Wykonano zresetowanie statusu bazy danych" & NewLine(1) & "do trybu EMERGENCY." & NewLine(1) & "Wykonano sprawdzenie bazy danych." & NewLine(1) & vbCrLf & "Przywrócenie statusu ONLINE jest możliwe poprzez wykonanie:" & NewLine(1) & "               Napraw bazę (możliwa utrata danych)", MsgBoxStyle.Information, "Informacja")
        End If

    End Sub

    ''' <summary>
    ''' Sets AUTO_CLOSE ON or OFF, either for every database ticked in opc_db_wybor (batch mode) or
    ''' for the one chosen in cmb_db_SqlBaza.
    ''' </summary>
    Private Sub bt_db_autoclose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bt_db_AutoClose.Click

        If WTrakcieOperacji Then Exit Sub

        If Not bZalogowanoSQL Then
            tipshowtbc(bt_db_AutoClose, "Nie zalogowano" & NewLine(1) & "do SQLa", True)
            Exit Sub
        End If

        'ustwaienie kontextmenustr.
        DVgrid_log.ContextMenuStrip = CMnuBazySQL

        Dim x As Integer
        Dim BazaName As String
        Dim Wlacz As Boolean
        Dim nBaz As Integer
        Dim aId() As Integer

        ' WybraneId 1 means OFF and 2 means ON; any other value, including no choice, ends the
        ' handler without doing anything.
        Select Case cmbM_AutoClose.WybraneId
            Case 1
                Wlacz = False
            Case 2
                Wlacz = True
            Case Else
                Exit Sub
        End Select

        If BatchModeCheckBox.Checked Then
            aId = opc_db_wybor.ZaznaczoneID
            nBaz = aId.Length

            If nBaz = 0 Then
                tipshowtbc(bt_db_AutoClose, "Wybierz bazy" & NewLine(1) & "SQL", True)
                Exit Sub
            End If

            ProgressBar.Visible = True
            ProgressBar.Value = 0
            Me.Refresh()
            Application.DoEvents()

            DVgrid_log.DataSource = Nothing
            DVgrid_log.Columns.Clear()
            DtWynikSQLClear(True)
            DVgrid_log.DataSource = SqlResultTable
            DVUkryjiBladCol()

            Me.Cursor = Cursors.WaitCursor

            DVgrid_log.DataSource = SqlResultTable
            DVUkryjiBladCol()

            ' Each selected id is matched against the dbid column of bazy to find the name. When
            ' several rows match, the last one wins; when none matches, the name stays empty and
            ' the id is skipped without a message.
            For x = 0 To nBaz - 1

                BazaName = ""

                For i As Integer = 0 To bazy.Rows.Count - 1
                    If bazy.Rows(i)("dbid") = aId(x) Then
                        BazaName = bazy.Rows(i)("name")
                    End If
                Next

                If BazaName.Trim.Length > 0 Then

                    ' master, model, msdb and tempdb are never changed; the match ignores case
                    ' because the name is upper-cased first. A row is added to SqlResultTable for
                    ' each skipped database instead.
                    If Not (String.Compare(BazaName.ToUpper, "MASTER") = 0 Or String.Compare(BazaName.ToUpper, "MODEL") = 0 Or String.Compare(BazaName.ToUpper, "MSDB") = 0 Or String.Compare(BazaName.ToUpper, "TEMPDB") = 0) Then

                        ' Unlike the single-database path, no completion tooltip is shown per
                        ' database here, and the info refresh is told not to do its extra work, so
                        ' a long batch ends with one "Gotowe" message.
                        sql_wykonaj_baza(RodzajRaportowaniaZakonczenia.Brak, RodzajBlokadyBazy.BrakBlokadyBazy, False, bt_db_AutoClose, "master", BazaName, "ALTER DATABASE [" & BazaName.Replace("]", "]]") & "] SET AUTO_CLOSE " & If(Wlacz, "ON", "OFF") & " WITH NO_WAIT", "", "", True, True, True, True)
                        OdswiezDaneBazySQL(BazaName, False)

                    Else

                        Dim nWiersz As DataRow
                        nWiersz = SqlResultTable.NewRow()
                        nWiersz("Wiadomość") = "Baza SQL: " & BazaName.Trim & " BAZA SYSTEMOWA. POMINIĘTO"
                        SqlResultTable.Rows.Add(nWiersz)

                    End If

                End If

                ' Progress shows the share of ids done. With 4 ids it reads 25, 50, 75, 100, and
                ' Int truncates, so with 3 ids it reads 33, 66, 100.
                ProgressBar.Value = Int((x + 1) / nBaz * 100)
            Next

            Me.Cursor = Cursors.Default
            ProgressBar.Value = 100
            Application.DoEvents()
            ProgressBar.Visible = False
            Application.DoEvents()

            MsgBox("Gotowe", MsgBoxStyle.Information, "Wiadomość")

        Else

            BazaName = cmb_db_SqlBaza.Text
            If String.IsNullOrEmpty(BazaName) Then
                tipshowtbc(bt_db_AutoClose, "Nie wybrano" & NewLine(1) & "bazy danych", True)
                Exit Sub
            End If

            sql_wykonaj_baza(RodzajRaportowaniaZakonczenia.TipShow, RodzajBlokadyBazy.BrakBlokadyBazy, True, bt_db_AutoClose, "master", BazaName, "ALTER DATABASE [" & BazaName.Replace("]", "]]") & "] SET AUTO_CLOSE " & If(Wlacz, "ON", "OFF") & " WITH NO_WAIT", "", "", False, False, False, True)
            OdswiezDaneBazySQL(BazaName, True)

        End If

    End Sub

    ''' <summary>
    ''' Lists every user table of the chosen database with its row count and the reserved, data,
    ''' index and unused sizes from sp_spaceused, filling the grid one table at a time as each is
    ''' measured.
    ''' </summary>
    Private Sub bt_db_zajetosc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_db_zajetosc.Click

        Dim nazwabazy As String
        Dim tSql As String
        Dim tabele_bazysql As New DataTable
        Dim tabele_bazysql_potrzebneinfo As New DataTable
        Dim conBazaSQL As SqlClient.SqlConnection
        Dim nWiersz As DataRow
        Dim nWierszWy As DataRow
        Dim UpdateUsage As Boolean
        Dim rozmiarKB As String

        If WTrakcieOperacji Then Exit Sub

        If Not bZalogowanoSQL Then
            tipshowtbc(bt_db_zajetosc, "Nie zalogowano" & NewLine(1) & "do SQLa", True)
            Exit Sub
        End If

        'ustwaienie kontextmenustr.
        DVgrid_log.ContextMenuStrip = CMnuBazySQL

        If cmb_db_SqlBaza.SelectedIndex = -1 Then
            tipshowtbc(bt_db_zajetosc, "Nie jest" & NewLine(1) & "wybrana" & NewLine(1) & "baza SQL", True)
            Exit Sub
        End If

        nazwabazy = cmb_db_SqlBaza.Text
        DVgrid_log.DataSource = Nothing
        DtSQLResClear()
        DtWynikSQLClear(False)
        DVgrid_log.Columns.Clear()

        ' get list of tables in the database
        conBazaSQL = NewSqlConn(nazwabazy, -1)
        ' Pools are cleared before the scan starts, and again at the end, so no pooled connection
        ' to this database is left behind.
        System.Data.SqlClient.SqlConnection.ClearAllPools()

        UpdateUsage = False

        Me.Cursor = Cursors.WaitCursor
        ' wyciagnij liste tabel
        If Not sql_Select(conBazaSQL, True, tabele_bazysql, "SELECT user_name(o.uid) as owner, o.name, o.crdate, i.rows, s.name as schem, o.id FROM sysobjects o LEFT JOIN sys.tables T ON O.id=T.object_id LEFT JOIN sys.schemas s ON t.schema_id=s.schema_id LEFT OUTER JOIN sysindexes i ON o.id = i.id WHERE (i.indid < 2) AND (o.xtype = 'U') AND (o.name <> 'dtproperties') ORDER BY o.name", "Błąd odczytu parametrów tabel", Nothing, 1500, Nothing) Then
            conBazaSQL.Close()
            conBazaSQL.Dispose()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        Dim licznikTabel As Integer
        Dim maxTabel As Integer

        licznikTabel = 0
        maxTabel = tabele_bazysql.Rows.Count

        SqlResultTable.Columns.Add("Tabela", Type.GetType("System.String"))
        SqlResultTable.Columns.Add("Ilość wierszy", Type.GetType("System.Int32"))
        SqlResultTable.Columns.Add("Wielkość tabeli", Type.GetType("System.Double"))
        SqlResultTable.Columns.Add("Wielkość dane", Type.GetType("System.Double"))
        SqlResultTable.Columns.Add("Wielkość index", Type.GetType("System.Double"))
        SqlResultTable.Columns.Add("Wielkość nieużywane", Type.GetType("System.Double"))
        ProgressBar.Visible = True
        ProgressBar.Value = 100
        ProgressBar.Value = 0
        Me.Update()

        rozmiarKB = ""

        Me.Cursor = Cursors.WaitCursor

        ' sp_spaceused returns sizes as text with a unit, such as "72 KB". The first table's data
        ' value alone picks the unit suffix for every size header. The checks run KB, MB, GB, so
        ' the last one that matches wins.
        If tabele_bazysql.Rows.Count > 0 Then

            ' cholerna funkcja pobiera wielkosc bajtowa, ale w naglowku pojawi sie ostatni prawidłowy rozmiar (KB lub MB)

            tSql = "sp_spaceused @objname = '[" & tabele_bazysql.Rows(0).Item("schem").ToString.Replace("]", "]]").Replace("'", "''") & "].[" & tabele_bazysql.Rows(0).Item("name").ToString.Replace("]", "]]").Replace("'", "''") & "]'"
            If sql_Select(conBazaSQL, True, tabele_bazysql_potrzebneinfo, tSql, "Błąd odczytu parametrów tabeli", Nothing, 1500, Nothing) Then

                If tabele_bazysql_potrzebneinfo.Rows(0).Item("data").ToString.ToUpper.Contains("KB") Then
                    rozmiarKB = " (KB)"
                End If

                If tabele_bazysql_potrzebneinfo.Rows(0).Item("data").ToString.ToUpper.Contains("MB") Then
                    rozmiarKB = " (MB)"
                End If

                If tabele_bazysql_potrzebneinfo.Rows(0).Item("data").ToString.ToUpper.Contains("GB") Then
                    rozmiarKB = " (GB)"
                End If

            Else
                conBazaSQL.Close()
                conBazaSQL.Dispose()
                Me.Cursor = Cursors.Default
                Exit Sub
            End If

        End If

        Try

            ' Column formats must be set after binding, because DVgrid_log creates its columns
            ' from SqlResultTable's columns at that moment.
            If conBazaSQL.State <> ConnectionState.Open Then conBazaSQL.Open()

            DVgrid_log.DataSource = SqlResultTable
            DVgrid_log.Columns("Tabela").FillWeight = 200
            DVgrid_log.Columns("Ilość wierszy").HeaderText = "Ilość wierszy"
            DVgrid_log.Columns("Ilość wierszy").DefaultCellStyle.Format = "###,###,###,##0"
            DVgrid_log.Columns("Ilość wierszy").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DVgrid_log.Columns("Ilość wierszy").FillWeight = 90
            DVgrid_log.Columns("Wielkość tabeli").HeaderText = "Wielkość tabeli" & rozmiarKB
            DVgrid_log.Columns("Wielkość tabeli").DefaultCellStyle.Format = "###,###,###,##0.00"
            DVgrid_log.Columns("Wielkość tabeli").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DVgrid_log.Columns("Wielkość tabeli").FillWeight = 100
            DVgrid_log.Columns("Wielkość dane").HeaderText = "Rozmiar danych" & rozmiarKB
            DVgrid_log.Columns("Wielkość dane").DefaultCellStyle.Format = "###,###,###,##0.00"
            DVgrid_log.Columns("Wielkość dane").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DVgrid_log.Columns("Wielkość dane").FillWeight = 100
            DVgrid_log.Columns("Wielkość index").HeaderText = "Rozmiar index" & rozmiarKB
            DVgrid_log.Columns("Wielkość index").DefaultCellStyle.Format = "###,###,###,##0.00"
            DVgrid_log.Columns("Wielkość index").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DVgrid_log.Columns("Wielkość index").FillWeight = 100
            DVgrid_log.Columns("Wielkość nieużywane").HeaderText = "Nieużywane" & rozmiarKB
            DVgrid_log.Columns("Wielkość nieużywane").DefaultCellStyle.Format = "###,###,###,##0.00"
            DVgrid_log.Columns("Wielkość nieużywane").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DVgrid_log.Columns("Wielkość nieużywane").FillWeight = 100

            ' The busy flag makes the other handlers in this form exit at once, and the combo is
            ' locked, while DoEvents below lets the UI run. Both are cleared on every exit path:
            ' the early return in the loop and the common cleanup after the Try.
            WTrakcieOperacji = True
            cmb_db_SqlBaza.Enabled = False

            ' dla kazdej tabeli w bazie
            For Each row As DataRow In tabele_bazysql.Rows

                ' Progress is computed before the counter is raised, so with 4 tables it shows 0,
                ' 25, 50, 75; maxTabel is at least 1 inside the loop, so there is no division by
                ' zero.
                ProgressBar.Value = Int(licznikTabel / maxTabel * 100)

                ' In this loop the name is passed as [schema].[name], with "]" doubled inside each
                ' identifier and "'" doubled for the string literal.
                tSql = "sp_spaceused @objname = '[" & row.Item("schem").ToString.Replace("]", "]]").Replace("'", "''") & "].[" & row.Item("name").ToString.Replace("]", "]]").Replace("'", "''") & "]'"

                ' @updateusage asks sp_spaceused to correct the stored usage counts first; it is
                ' added only when UpdateUsage is True, and UpdateUsage is set to False above.
                If UpdateUsage = True Then tSql &= ", @updateusage = 'true'"

                nWiersz = SqlResultTable.NewRow()

                ' The row is added with only the table name before the query runs, so the user
                ' sees which table is being measured; the size cells are filled in after the query
                ' returns.
                nWiersz("Tabela") = row.Item("schem") & "." & row.Item("name")
                SqlResultTable.Rows.Add(nWiersz)
                If DVgrid_log.Rows.Count > 0 Then DVgrid_log.CurrentCell = DVgrid_log.Rows(DVgrid_log.Rows.Count - 1).Cells("Tabela")

                ' On failure the handler exits at once: the rows already added stay in the grid,
                ' and the final refresh and "Zrobione" tooltip do not happen.
                If Not sql_Select(conBazaSQL, True, tabele_bazysql_potrzebneinfo, tSql, "Błąd odczytu parametrów tabeli", Nothing, 1500, Nothing) Then
                    conBazaSQL.Close()
                    conBazaSQL.Dispose()
                    Me.Cursor = Cursors.Default
                    WTrakcieOperacji = False
                    cmb_db_SqlBaza.Enabled = True
                    Exit Sub
                End If


                ' When sp_spaceused returns no row, the size cells of this table stay empty.
                If tabele_bazysql_potrzebneinfo.Rows.Count > 0 Then
                    nWierszWy = tabele_bazysql_potrzebneinfo.Rows(0)
                    nWiersz("Ilość wierszy") = nWierszWy.Item("rows")
                    ' The unit text is removed and Val reads the leading number, so "1024 KB"
                    ' gives 1024. Values keep the unit sp_spaceused used for this table, even if
                    ' it differs from the header suffix.
                    nWiersz("Wielkość tabeli") = Val(nWierszWy.Item("reserved").ToString.ToUpper.Replace("KB", "").Replace("MB", "").Replace("GB", ""))
                    nWiersz("Wielkość dane") = Val(nWierszWy.Item("data").ToString.ToUpper.Replace("KB", "").Replace("MB", "").Replace("GB", ""))
                    nWiersz("Wielkość index") = Val(nWierszWy.Item("index_size").ToString.ToUpper.Replace("KB", "").Replace("MB", "").Replace("GB", ""))
                    nWiersz("Wielkość nieużywane") = Val(nWierszWy.Item("unused").ToString.ToUpper.Replace("KB", "").Replace("MB", "").Replace("GB", ""))

                End If

                licznikTabel += 1
                If DVgrid_log.Rows.Count > 0 Then DVgrid_log.CurrentCell = DVgrid_log.Rows(DVgrid_log.Rows.Count - 1).Cells("Tabela")
                DVgrid_log.Refresh()
                Application.DoEvents()
            Next

        Catch ex As Exception

            ' An exception stops the loop; its message goes into the grid as an extra row, and
            ' cleanup then goes on as on success.
            nWiersz = SqlResultTable.NewRow()
            nWiersz("Tabela") = "Błąd wykonania. " & ex.Message
            SqlResultTable.Rows.Add(nWiersz)

        End Try

        conBazaSQL.Close()
        conBazaSQL.Dispose()

        tabele_bazysql.Dispose()

        SqlConnection.ClearAllPools()

        Me.Cursor = Cursors.Default

        OdswiezDaneBazySQL(nazwabazy, True)

        WTrakcieOperacji = False
        cmb_db_SqlBaza.Enabled = True

        tipshowtbc(bt_db_zajetosc, "Zrobione...", True)
        ProgressBar.Value = 0
        ProgressBar.Visible = False
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Opens the modal trigger dialog with a copy of the database list and the same selection; an
    ''' index of -1 leaves the dialog's combo with no selection.
    ''' </summary>
    Private Sub bt_db_trigger_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_db_trigger.Click


        Dim x As Integer
        Dim retr As New trigger

        If WTrakcieOperacji Then Exit Sub

        retr.cmb_sqlbaza.Items.Clear()
        For x = 0 To cmb_db_SqlBaza.Items.Count - 1
            retr.cmb_sqlbaza.Items.Add(cmb_db_SqlBaza.Items(x))
        Next

        retr.cmb_sqlbaza.SelectedIndex = cmb_db_SqlBaza.SelectedIndex

        retr.ShowDialog()

        retr.Close()
        retr.Dispose()

    End Sub

#End Region

#Region "Insmail - ustawienia"
    ' insert do bazy MAIL
    Private Sub lk_insmail_zaznacz_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lk_insmail_zaznacz.LinkClicked
        ' Drops the selection menu just below the clicked link, aligned with its left edge.
        Dim x As LinkLabel = DirectCast(sender, LinkLabel)
        CMnu_InsMail_Zaznacz.Show(x, 0, x.Height)
    End Sub

    ''' <summary>
    ''' Switches mail inserts on through insmail_on_off, but only when logged in and at least one
    ''' entity row is loaded.
    ''' </summary>
    Private Sub bt_insmail_on_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles bt_insmail_on.Click
        If Not bZalogowano Then
            tipshowtbc2(bt_insmail_on, "Nie zalogowano" & NewLine(1) & "do SQLa", True)
            Exit Sub
        End If
        If podmioty.Rows.Count = 0 Then tipshowtbc2(bt_insmail_on, "Nie ma co robić", True) : Exit Sub
        insmail_on_off(True)
    End Sub

    ''' <summary>
    ''' Mirror of the handler above with the same guards; it passes False to switch mail inserts
    ''' off.
    ''' </summary>
    Private Sub bt_insmail_off_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles bt_insmail_off.Click
        If Not bZalogowano Then
            tipshowtbc2(bt_insmail_off, "Nie zalogowano" & NewLine(1) & "do SQLa", True)
            Exit Sub
        End If
        If podmioty.Rows.Count = 0 Then tipshowtbc2(bt_insmail_off, "Nie ma co robić", True) : Exit Sub
        insmail_on_off(False)
    End Sub

#End Region


End Class
