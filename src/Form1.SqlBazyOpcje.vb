' Provides the main form's handlers for SQL Server maintenance and related option panels. These
' cover reloading header/footer definitions for a selected entity, changing a database recovery
' model for one database or a batch, and switching the database tab between single and batch
' layouts. They also delete opening-balance change history in a transaction, check for program
' updates, and pick a custom SQL script. Rows of the shared tables podmioty, bazy and lataobr are
' reached through combo-box selection indices, so each table must stay row-aligned with its combo.
' Some handlers call other handlers directly with Nothing arguments, so those handlers must not
' use sender or e.
Imports System.Data.SqlClient
Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Rebuilds grid_NaglStopka from dbo.wy_Naglowek in the database of the entity selected in
    ''' cmb_pdm9. The podmioty row is taken by the combo's index, so the combo must list entities in
    ''' podmioty order. It exits before touching the grid when not logged in or nothing is selected,
    ''' so the previous contents stay visible.
    ''' </summary>
    Private Sub NaglowekStopka_Reload()
        If bZalogowano = False Or cmb_pdm9.SelectedIndex = -1 Then Exit Sub
        grid_NaglStopka.DataSource = Nothing
        grid_NaglStopka.Columns.Clear()
        Dim Podmiot As DataRow = podmioty.Rows(cmb_pdm9.SelectedIndex)

        Dim __SQlStr As String = ""
        ' The CASE turns type codes 1 to 4 into display labels in the Rodzaj column, and any other
        ' code gives NULL. The raw code is still selected so it can be hidden in the grid.
        ' Ordering by it groups report headers, page headers, page footers and report footers in
        ' that order, then by name.
        __SQlStr = "SELECT wngl_Id, wngl_Nazwa, CASE WHEN wngl_TypNaglowka=1 THEN 'Nagłówek Raportu' WHEN wngl_TypNaglowka=2 THEN 'Nagłówek Strony' WHEN wngl_TypNaglowka=3 THEN 'Stopka Strony' WHEN wngl_TypNaglowka=4 THEN 'Stopka Raportu' END as Rodzaj, " & _
            "wngl_DrukujLogo, wngl_TypNaglowka, wngl_Standardowy FROM dbo.wy_Naglowek ORDER BY wngl_TypNaglowka, wngl_Nazwa "
        ' The connection is built from the entity's trimmed pd_licEmail value. It is opened only
        ' if NewSqlConn did not already return it open.
        Dim RalsazaPod_sql_conn As SqlConnection = NewSqlConn(Podmiot("pd_licEmail").ToString.Trim, 0)

        If RalsazaPod_sql_conn.State <> ConnectionState.Open Then
            RalsazaPod_sql_conn.Open()
        End If


        ' DtNagStopka is reused on every reload. Its rows and columns are dropped so the schema
        ' comes fresh from this query rather than being merged with the previous one.
        DtNagStopka.Clear()
        DtNagStopka.Rows.Clear()
        DtNagStopka.Columns.Clear()
        grid_NaglStopka.Columns.Clear()
        ' Columns are configured only when the select reports success. On failure the grid is left
        ' with no source and no columns, since both were cleared above. Each name used below must
        ' match an alias in the SELECT, or the column indexer returns Nothing and the property
        ' access throws.
        If sql_Select(RalsazaPod_sql_conn, True, DtNagStopka, __SQlStr, "Błąd odczytu Nagłówków/Stopek", Nothing, 1500, Nothing) = True Then
            grid_NaglStopka.DataSource = DtNagStopka
            ' Only the name, the type label, the logo flag and the default flag are shown. When
            ' the grid is in Fill mode, the FillWeights 100/70/40/40 give the name 100/250, which
            ' is 40% of the width.
            grid_NaglStopka.Columns("wngl_Id").Visible = False
            grid_NaglStopka.Columns("wngl_TypNaglowka").Visible = False

            grid_NaglStopka.Columns("wngl_Nazwa").ReadOnly = True
            grid_NaglStopka.Columns("wngl_Nazwa").Visible = True
            grid_NaglStopka.Columns("wngl_Nazwa").FillWeight = 100
            grid_NaglStopka.Columns("wngl_Nazwa").HeaderText = "Nazwa"

            grid_NaglStopka.Columns("Rodzaj").ReadOnly = True
            grid_NaglStopka.Columns("Rodzaj").Visible = True
            grid_NaglStopka.Columns("Rodzaj").FillWeight = 70
            grid_NaglStopka.Columns("Rodzaj").HeaderText = "Rodzaj nagłówka/stopki"

            grid_NaglStopka.Columns("wngl_DrukujLogo").ReadOnly = True
            grid_NaglStopka.Columns("wngl_DrukujLogo").Visible = True
            grid_NaglStopka.Columns("wngl_DrukujLogo").FillWeight = 40
            grid_NaglStopka.Columns("wngl_DrukujLogo").HeaderText = "Czy jest logo"

            grid_NaglStopka.Columns("wngl_Standardowy").Visible = True
            grid_NaglStopka.Columns("wngl_Standardowy").ReadOnly = True
            grid_NaglStopka.Columns("wngl_Standardowy").FillWeight = 40
            grid_NaglStopka.Columns("wngl_Standardowy").HeaderText = "Standardowy"


        End If
        RalsazaPod_sql_conn.Close()
        RalsazaPod_sql_conn.Dispose()
    End Sub

    ''' <summary>
    ''' Changing the entity refreshes the header/footer list. Clearing the selection to -1 leaves
    ''' the old rows in place (see the early exit in the reload).
    ''' </summary>
    Private Sub cmb_pdm9_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb_pdm9.SelectedIndexChanged
        NaglowekStopka_Reload()
    End Sub
    ''' <summary>
    ''' Sets the recovery model of one database or of every checked database. Combo id 1, 2 and 3
    ''' map to SIMPLE, FULL and BULK_LOGGED. Any other id shows a tooltip and stops before anything
    ''' is run.
    ''' </summary>
    Private Sub bt_db_RecoveyModel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_db_RecoveyModel.Click
        ' Clicks are ignored while another operation is flagged as running, and nothing is
        ' attempted without an SQL login.
        If WTrakcieOperacji = True Then
            Exit Sub
        End If
        If bZalogowanoSQL = False Then
            tipshowtbc(bt_db_RecoveyModel, "Nie zalogowano" & NewLine(1) & "do SQLa", True)
            Exit Sub
        End If

        ' The log grid gets the database context menu, because the results of this operation are
        ' listed there.
        DVgrid_log.ContextMenuStrip = CMnuBazySQL
        Dim _ileelem As Integer
        Dim _BazaSQL As String

        Dim __RecoveyModelType As String
        Dim __RecModelID As Integer = cmbM_RecoveryModel.WybraneId
        Select Case __RecModelID
            Case 1
                __RecoveyModelType = "SIMPLE"
            Case 2
                __RecoveyModelType = "FULL"
            Case 3
                __RecoveyModelType = "BULK_LOGGED"
            Case Else
                tipshowtbc(lk_db_RecoveyModel, "Wybierz recoverymodel", True)
                Exit Sub
        End Select



        ' Batch mode reads the checked ids from opc_db_wybor, whose selector is built from bazy
        ' with dbid as the id column. Single mode takes the name typed or selected in
        ' cmb_db_SqlBaza.
        If BatchModeCheckBox.Checked = True Then
            Dim tb_index As Integer()
            tb_index = opc_db_wybor.ZaznaczoneID
            _ileelem = tb_index.Length
            If _ileelem = 0 Then
                tipshowtbc(bt_db_RecoveyModel, "Wybierz bazy" & NewLine(1) & "SQL", True)
                Exit Sub
            End If

            ProgressBar.Visible = True
            ProgressBar.Value = 0
            ' Refresh and DoEvents let the progress bar paint before the loop below blocks the UI
            ' thread.
            Me.Refresh()
            Application.DoEvents()
            DVgrid_log.DataSource = Nothing
            DVgrid_log.Columns.Clear()


            ' The shared result table is reset and bound so the messages added during the loop
            ' appear in the log grid, with the error column handled by DVUkryjiBladCol.
            DtWynikSQLClear(True)
            DVgrid_log.DataSource = SqlResultTable
            DVUkryjiBladCol()
            Me.Cursor = Cursors.WaitCursor


            DVgrid_log.DataSource = SqlResultTable
            DVUkryjiBladCol()
            For i As Integer = 0 To _ileelem - 1
                _BazaSQL = ""
                ' Maps the dbid to a database name by scanning all of bazy. There is no early
                ' exit, so a later duplicate dbid wins. With no match the name stays empty and the
                ' database is passed over at the next check, while the progress still advances.
                For k_index As Integer = 0 To bazy.Rows.Count - 1
                    If bazy.Rows(k_index)("dbid") = tb_index(i) Then
                        _BazaSQL = bazy.Rows(k_index).Item("name")
                    End If

                Next

                If _BazaSQL.Trim.Length > 0 Then
                    ' Names are upper-cased before comparison, so "Master" or "tempdb" also match.
                    ' The four system databases get a log row in the Wiadomość column instead of
                    ' an ALTER.
                    If String.Compare(_BazaSQL.ToUpper, "MASTER") = 0 Or String.Compare(_BazaSQL.ToUpper, "MODEL") = 0 Or String.Compare(_BazaSQL.ToUpper, "MSDB") = 0 Or String.Compare(_BazaSQL.ToUpper, "TEMPDB") = 0 Then
                        Dim dtRow As DataRow = SqlResultTable.NewRow
                        dtRow("Wiadomość") = "Baza SQL: " & _BazaSQL.Trim & " BAZA SYSTEMOWA. POMINIĘTO"
                        SqlResultTable.Rows.Add(dtRow)
                    Else
                        ' The name is bracket-quoted with any ] doubled, so a name such as a]b
                        ' becomes [a]]b] and stays one identifier. The statement runs against
                        ' master. WITH NO_WAIT makes SQL Server fail the ALTER at once instead of
                        ' waiting when it cannot complete immediately.
                        sql_wykonaj_baza(RodzajRaportowaniaZakonczenia.Brak, RodzajBlokadyBazy.BrakBlokadyBazy, False, bt_db_RecoveyModel, "master", _BazaSQL, "ALTER DATABASE [" & _BazaSQL.Replace("]", "]]") & "] SET RECOVERY " & __RecoveyModelType & " WITH NO_WAIT",
                            "", "", True, True, True, True)

                        ' Re-reads this database's details after the change so the shown recovery
                        ' model matches the server.
                        OdswiezDaneBazySQL(_BazaSQL, False)
                    End If
                End If
                ' The division is floating-point and Int truncates. For 3 databases, the bar goes
                ' to Int(1/3*100)=33, then 66, then 100.
                ProgressBar.Value = Int((i + 1) / _ileelem * 100)

            Next
            Me.Cursor = Cursors.Default
            ProgressBar.Value = 100
            Application.DoEvents()


            ProgressBar.Visible = False
            Application.DoEvents()


            ' Rows are coloured only after all messages are in the table, so each row is coloured
            ' once.
            DVGridLogKoloruj()


            MsgBox("Gotowe", vbInformation, "Wiadomość")
        Else
            ' An empty combo text stops the operation with a tooltip on the button. Otherwise the
            ' same ALTER is run for that single database.
            _BazaSQL = cmb_db_SqlBaza.Text
            If String.IsNullOrEmpty(_BazaSQL) = True Then
                tipshowtbc(bt_db_RecoveyModel, "Nie wybrano" & NewLine(1) & "bazy danych", True)
                Exit Sub
            End If

            sql_wykonaj_baza(RodzajRaportowaniaZakonczenia.TipShow, RodzajBlokadyBazy.BrakBlokadyBazy, True, bt_db_RecoveyModel, "master", _BazaSQL,
                   "ALTER DATABASE [" & _BazaSQL.Replace("]", "]]") & "] SET RECOVERY " & __RecoveyModelType & " WITH NO_WAIT",
                   "", "", False, False, False, True)

            OdswiezDaneBazySQL(_BazaSQL, True)
            DVGridLogKoloruj()
            MsgBox("Gotowe", vbInformation, "Wiadomość")
        End If


    End Sub

    ''' <summary>
    ''' Dependent terminal options are available only while ch_term_DokSGT is checked. Unchecking it
    ''' clears and disables them, and also disables the ZK date picker. Checking it re-enables them,
    ''' and the NumStart link follows its own checkbox.
    ''' </summary>
    Private Sub ch_term_DokSGT_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ch_term_DokSGT.CheckedChanged
        ch_term_NumStart.Enabled = ch_term_DokSGT.Checked
        If ch_term_DokSGT.Checked = True Then
            lk_term_NumStart.Enabled = ch_term_NumStart.Checked
            ch_term_ZK.Enabled = True
            ch_term_FZal.Enabled = True
        Else
            ch_term_NumStart.Checked = False
            ch_term_ZK.Checked = False
            ch_term_FZal.Checked = False
            ch_term_ZK.Enabled = False
            dt_term_DataZK.Enabled = False
            ch_term_FZal.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Backup method id 2 needs the Plus flag. Without it the selection is forced back to id 1 with
    ''' a tooltip. With it the path box is pre-filled from SQLBackupDir. Any other method clears the
    ''' path. The ch_db_7zip handler is then run because the path box's visibility depends on both
    ''' settings.
    ''' </summary>
    Private Sub sql_sposobbackup_zmiana()
        If cmbM_sql_backupSposob.WybraneId = 2 Then
            If bWersjaPlus = False Then
                cmbM_sql_backupSposob.WybierzOpcjeID(1)
                TipShowUni(lk_sql_sposobBackup, ToolTip1, "Opcja wymaga CynoZa PLUS", True, 1.5D)
            Else
                tx_db_nazwa_bazy.Text = SQLBackupDir()
            End If
        Else
            tx_db_nazwa_bazy.Text = ""
        End If
        ch_db_7zip_CheckedChanged(Nothing, Nothing)

    End Sub

    Private Sub ch_db_7zip_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ch_db_7zip.CheckedChanged
        ' The path box and its label are shown when ch_db_7zip is checked or method 2 is chosen.
        tx_db_nazwa_bazy.Visible = ch_db_7zip.Checked Or cmbM_sql_backupSposob.WybraneId = 2
        lb_db_restore.Visible = ch_db_7zip.Checked Or cmbM_sql_backupSposob.WybraneId = 2
        If ch_db_7zip.Checked = True Then
            If cmbM_sql_backupSposob.WybraneId = 1 Then
                If String.IsNullOrEmpty(tx_db_nazwa_bazy.Text.Trim) = True Then
                    ' Combining the temp path with a file name and taking the directory yields the
                    ' temp directory without its trailing separator. For example, C:\Temp\ becomes
                    ' C:\Temp\test.txt and then C:\Temp.
                    tx_db_nazwa_bazy.Text = System.IO.Path.GetDirectoryName(System.IO.Path.Combine(System.IO.Path.GetTempPath, "test.txt"))
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Opens the account picker restricted to leaf balance-sheet accounts from DtBoKontaDst. ko_nr
    ''' is copied only when the picker reports a result and exactly one account was chosen.
    ''' Otherwise the text box keeps its value.
    ''' </summary>
    Private Sub bt_bo_PK_konto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_bo_PK_konto.Click
        Dim WyborKont As New GT_WyborKontaRewizor

        WyborKont.DTPlanKont = DtBoKontaDst
        WyborKont.CzyTylkoLisc = True
        WyborKont.CzyBilansowe = True
        WyborKont.ShowDialog()
        If WyborKont.KontaWynik = True Then
            If WyborKont.WybraneKonta.Rows.Count = 1 Then
                tx_bo_PK_konto.Text = WyborKont.WybraneKonta.Rows(0).Item("ko_nr")
            End If
        End If

        WyborKont.Close()
        WyborKont.Dispose()
    End Sub
    ''' <summary>
    ''' Splitting needs the Plus flag. Setting Checked to False inside this handler raises
    ''' CheckedChanged again, so the Else branch also runs and resets the dependent controls.
    ''' </summary>
    Private Sub ch_epp_podziel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ch_epp_podziel.CheckedChanged
        If ch_epp_podziel.Checked = True Then
            If bWersjaPlus = False Then
                num_epp_podziel.Enabled = False
                tipshowtbc2(ch_epp_podziel, "Wersja dostępna tylko z rozszerzeniem Plus", True)
                ch_epp_podziel.Checked = False
                ch_epp_centrala.Enabled = False
                ch_epp_centrala.Checked = False
                num_epp_podziel.Value = 0
                Exit Sub
            End If

            ' A zero size is replaced by 1000, so turning the option on never leaves a split size
            ' of 0.
            If num_epp_podziel.Value = 0 Then
                num_epp_podziel.Value = 1000
            End If

            num_epp_podziel.Enabled = True
            ch_epp_centrala.Enabled = True
        Else
            num_epp_podziel.Enabled = False
            num_epp_podziel.Value = 0
            ch_epp_centrala.Enabled = False
            ch_epp_centrala.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Switches the database tab between single and batch layout. If there is no SQL login, the
    ''' checkbox is turned back off, which raises this handler again for the single-layout branch.
    ''' </summary>
    Private Sub cb_db_zbiorcza_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BatchModeCheckBox.CheckedChanged
        If WTrakcieOperacji = True Then
            Exit Sub
        End If
        If BatchModeCheckBox.Checked = True Then
            If bZalogowanoSQL = False Then
                tipshowtbc(BatchModeCheckBox, "Nie zalogowano" & NewLine(1) & "Do SQLa", True)
                BatchModeCheckBox.Checked = False
            Else

                BatchModeLink.Location = New Point(cmb_db_SqlBaza.Location.X, cmb_db_SqlBaza.Location.Y + 2)
                ' A new selector is created each time batch mode is entered, listing bazy by dbid
                ' and name. Zakoncz in the other branch finishes it when batch mode is left.
                opc_db_wybor = New Wybor_Opcji
                opc_db_wybor.Init(BatchModeLink, "Wybierz bazy danych", bazy, "dbid", "name", False, "", False, ToolTip1, False)

                ' In batch mode the labels switch from file wording to directory wording and are
                ' moved to fixed pixel positions. The single-layout branch restores the original
                ' texts and positions.
                lb_db_backup.Text = "Katalog z plikami bak: "
                lb_db_backup.Location = New Point(3, lb_db_backup.Location.Y)
                lb_db_mdf.Text = "Katalog z plikami mdf:"
                lb_db_mdf.Location = New Point(3, lb_db_mdf.Location.Y)
                lb_db_ldf.Text = "/ldf:"
                lb_db_ldf.Location = New Point(85, lb_db_mdf.Location.Y + 14)
                bt_db_attach.Text = "Podłącz bazy SQL"

                ch_db_7zip.Visible = True
                lb_db_restore.Text = "Katalog TEMP:"
                lb_db_restore.Location = New Point(lb_db_restore.Location.X, tx_db_nazwa_bazy.Location.Y + 3)

                lk_sql_overwrite.Visible = True
                lk_sql_overwrite.Location = New Point(LogFilePathBox.Location.X, LogFilePathBox.Location.Y + 3)

                lk_sql_sposobBackup.Visible = True
                lk_sql_sposobBackup.Location = New Point(LogFilePathBox.Location.X, LogFilePathBox.Location.Y + LogFilePathBox.Height + 2)

                tx_db_nazwa_bazy.Width = 363

            End If
        Else


            opc_db_wybor.Zakoncz()

            lk_sql_sposobBackup.Visible = False
            ' Leaving batch mode resets the backup method to id 1.
            cmbM_sql_backupSposob.WybierzOpcjeID(1)

            ch_db_7zip.Visible = False
            lb_db_backup.Text = "Plik backupu:"
            lb_db_backup.Location = New Point(29, lb_db_backup.Location.Y)
            lb_db_mdf.Text = "Plik bazy mdf:"
            lb_db_mdf.Location = New Point(29, lb_db_mdf.Location.Y)
            lb_db_ldf.Text = "Plik bazy ldf:"
            lb_db_ldf.Location = New Point(29, LogFilePathBox.Location.Y + 3)

            bt_db_attach.Text = "Podłącz bazę SQL"

            lb_db_restore.Text = "Nazwa bazy do restore lub podłączenia:"
            lb_db_restore.Location = New Point(lb_db_restore.Location.X, tx_db_nazwa_bazy.Location.Y - 9)
            tx_db_nazwa_bazy.Text = ""
            lk_sql_overwrite.Visible = False

            tx_db_nazwa_bazy.Width = 456
        End If
        ' The name/TEMP box is needed in single mode, or in batch mode only when ch_db_7zip is
        ' checked.
        tx_db_nazwa_bazy.Visible = ch_db_7zip.Checked Or Not BatchModeCheckBox.Checked
        lb_db_restore.Visible = ch_db_7zip.Checked Or Not BatchModeCheckBox.Checked
        ' Re-runs the backup-path handler so controls that depend on it match the new layout.
        tx_db_backup_TextChanged(Nothing, Nothing)
        ' Controls that act on one named database are hidden or disabled in batch mode. Reindex,
        ' shrink, DBCC, auto-close, attach, backup and restore stay enabled because they also run
        ' in batch.
        cmb_db_SqlBaza.Visible = Not BatchModeCheckBox.Checked
        lb_db_AutoClose.Visible = Not BatchModeCheckBox.Checked
        lb_db_Status.Visible = Not BatchModeCheckBox.Checked
        lb_db_CompLevel.Visible = Not BatchModeCheckBox.Checked
        lb_db_RozmiarBazy.Visible = Not BatchModeCheckBox.Checked
        lb_db_RecoveryModel.Visible = Not BatchModeCheckBox.Checked
        lb_napis_BazaSQL.Text = "Baza SQL"

        db_usage.Enabled = Not BatchModeCheckBox.Checked
        db_reindex.Enabled = True
        bt_dbcc_data_loss.Enabled = Not BatchModeCheckBox.Checked
        bt_dbcc_rebuild.Enabled = Not BatchModeCheckBox.Checked
        bt_shrink.Enabled = True
        bt_dbcc.Enabled = True
        bt_usun.Enabled = Not BatchModeCheckBox.Checked
        bt_db_trigger.Enabled = Not BatchModeCheckBox.Checked
        bt_db_zajetosc.Enabled = Not BatchModeCheckBox.Checked
        bt_db_suspect.Enabled = Not BatchModeCheckBox.Checked
        bt_db_backup_SQLUsers.Enabled = Not BatchModeCheckBox.Checked
        bt_db_AutoClose.Enabled = True
        bt_db_attach.Enabled = True
        bt_db_backup.Enabled = True
        bt_db_restore.Enabled = True
        bt_db_ldf.Visible = Not BatchModeCheckBox.Checked
        BatchModeLink.Visible = BatchModeCheckBox.Checked
        bt_odlacz.Enabled = Not BatchModeCheckBox.Checked
        plus_pb_sql_Backup.Visible = BatchModeCheckBox.Checked
        plus_pb_sql_restore.Visible = BatchModeCheckBox.Checked
        plus_pb_sql_attach.Visible = BatchModeCheckBox.Checked
        DataFilePathBox.Enabled = True
        LogFilePathBox.Visible = Not BatchModeCheckBox.Checked
        lb_db_ldf.Visible = True
        lb_db_bak_info.Visible = False
    End Sub

    ''' <summary>
    ''' Deletes the opening-balance change history of the selected types for the selected fiscal
    ''' year. The checks run in order: SQL login, entity, entity version, fiscal year, year not
    ''' closed, at least one type selected, then two confirmations that both default to No.
    ''' </summary>
    Private Sub bt_bo_historia_usun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_bo_historia_usun.Click
        Dim _exec As Boolean = True
        Dim _index As Integer
        Dim RalsazaPod_sql_conn As SqlConnection
        Dim _IdBO As Integer = -1
        Dim _wersjaI As Integer
        Dim trans As SqlTransaction = Nothing

        If bZalogowano = False Then
            tipshowtbc3(bt_bo_historia_usun, "Nie zalogowano Do SQLa", True)
            Exit Sub
        End If

        If cmb_pdm_odksiegowanie.SelectedIndex = -1 Then
            tipshowtbc3(bt_bo_historia_usun, "Nie jest wybrany podmiot", True)
            Exit Sub
        End If
        ' The entity version is split on dots, and its second part must be numeric and at least
        ' 2800. For example, a second part of 2810 passes and 2700 is rejected. A missing or
        ' non-numeric part leaves 0, which is rejected.
        Dim _tb As String() = podmioty.Rows(cmb_pdm_odksiegowanie.SelectedIndex).Item("pd_Wersja").ToString.Split("."c)
        _wersjaI = 0
        If _tb.Length > 1 AndAlso IsNumeric(_tb(1)) = True Then
            Try
                _wersjaI = Val(_tb(1))
            Catch ex As Exception

            End Try
        End If

        If _wersjaI < 2800 Then
            tipshowtbc3(bt_bo_historia_usun, "Historia zmian BO jest od wersji GT 1.28", True)
            Exit Sub
        End If

        If cmb_RokObrotowy.SelectedIndex = -1 Then
            tipshowtbc3(bt_bo_historia_usun, "Nie wybrano roku obrotowego", True)
            Exit Sub
        End If
        If lataobr.Rows(cmb_RokObrotowy.SelectedIndex)("robr_Zamkniety") Then
            tipshowtbc3(bt_bo_historia_usun, "Rok obrotowy jest już zamknięty. Usnuń wpierw zamknięcie roku obrotowego.", True)
            Exit Sub
        End If


        If opc_bo_hist_usun.ZaznaczoneID.Length = 0 Then
            tipshowtbc3(bt_bo_historia_usun, "Wybierz co usunąć", True)
            Exit Sub
        End If

        If MsgBox("Czy NA PEWNO usunąć historię zmian BO dla roku obrotowego " & NewLine(1) & cmb_RokObrotowy.Text & " ?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Pytanie") = MsgBoxResult.No Then
            Exit Sub
        End If

        If MsgBox("Czy wykonano archiwizację ?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Pytanie") = MsgBoxResult.No Then
            Exit Sub
        End If

        _index = -1

        ' Both ids start at -1 and remain so for DBNull. The deletion runs only when both the year
        ' id and the opening-balance id are positive.
        If IsDBNull(lataobr.Rows(cmb_RokObrotowy.SelectedIndex)("robr_Id")) = False Then
            _index = lataobr.Rows(cmb_RokObrotowy.SelectedIndex)("robr_Id")
        End If

        If IsDBNull(lataobr.Rows(cmb_RokObrotowy.SelectedIndex)("bo_id")) = False Then
            _IdBO = lataobr.Rows(cmb_RokObrotowy.SelectedIndex)("bo_id")
        End If

        If _index > 0 And _IdBO > 0 Then
            RalsazaPod_sql_conn = NewSqlConn(podmioty.Rows(Me.cmb_pdm_odksiegowanie.SelectedIndex).Item("pd_licEmail").ToString.Trim, 0)
            _exec = True
            Try

                If RalsazaPod_sql_conn.State <> ConnectionState.Open Then
                    RalsazaPod_sql_conn.Open()
                End If

                ' All deletes run in one transaction, so a failure in any of them leaves the
                ' history unchanged.
                trans = RalsazaPod_sql_conn.BeginTransaction

                ' For types 1 and 3, the detail rows are deleted first through the join on
                ' bozs_IdBOZ = boz_id. Once their header rows are removed in the next statement,
                ' those details could no longer be matched by type.
                For Each _element As Integer In opc_bo_hist_usun.ZaznaczoneID
                    If _element = 1 Or _element = 3 Then
                        If sql_Exec(RalsazaPod_sql_conn, _exec, "DELETE FROM dbo.dkr_BilansOtwarciaZmianaSzczegoly FROM dbo.dkr_BilansOtwarciaZmianaSzczegoly INNER JOIN dbo.dkr_BilansOtwarciaZmiana On boz_id=bozs_IdBOZ WHERE boz_Typ=" & _element.ToString & " And boz_IdBO=" & _IdBO.ToString, "Błąd usuwania historii zmian BO. Korekta BO", trans, Nothing, 1500) = False Then
                            _exec = False
                        End If
                    End If
                Next

                ' Header rows for all selected types go in one statement, using the selector's id
                ' list inside IN.
                If sql_Exec(RalsazaPod_sql_conn, _exec, "DELETE FROM dbo.dkr_BilansOtwarciaZmiana WHERE boz_IdBO=" & _IdBO.ToString & " And boz_Typ In (" & opc_bo_hist_usun.ZaznaczoneIdSQLStr & ")", "Błąd usuwania historii zmian BO", trans, Nothing, 1500) = False Then
                    _exec = False
                End If

                ' Any statement reporting failure clears _exec, and then the whole transaction is
                ' rolled back rather than committed.
                If _exec = True Then
                    trans.Commit()
                Else
                    trans.Rollback()
                End If
            Catch ex As Exception
                Dim opis_bl As String = ex.Message
                ' The rollback has its own Try because trans is still Nothing if Open or
                ' BeginTransaction threw, and the transaction may already be finished.
                Try
                    trans.Rollback()
                Catch

                End Try

                blad("Błąd usuwania historii zmian BO. Opis błędu " & opis_bl, Nothing, Nothing, Nothing)
                _exec = False
            End Try
            ' lataobr is re-read on the same connection. The ISNULL defaults mean robr_Zamkniety
            ' and bo_id are never DBNull in the checks above.
            If sql_Select(RalsazaPod_sql_conn, _exec, lataobr, "Select robr_Id, robr_Symbol, robr_DataOd, robr_DataDo, ISNULL(robr_Zamkniety, 0) As robr_Zamkniety, ISNULL(bo_id, -1) As bo_id, ISNULL(bo_Zatwierdzony, 0) As bo_Zatwierdzony, ISNULL(bo_Korygowany, 0) As bo_Korygowany, bo_Data FROM dbo.pd_RokObrotowy LEFT JOIN dbo.dkr_BilansOtwarcia ON bo_idRoku=robr_Id", "Błąd odczytu danych lat obrotowych", Nothing, 1500, Nothing) = False Then
                _exec = False
            End If

            Try
                RalsazaPod_sql_conn.Close()
                RalsazaPod_sql_conn.Dispose()
                ' ClearAllPools discards every pooled connection in the process, not only this
                ' entity's.
                SqlConnection.ClearAllPools()
            Catch ex As Exception

            End Try
            ' Setting the index to -1 and back makes SelectedIndexChanged fire. Re-assigning the
            ' same index would not, so dependent controls re-read the reloaded lataobr row.
            _index = cmb_RokObrotowy.SelectedIndex
            cmb_RokObrotowy.SelectedIndex = -1
            Me.Refresh()
            cmb_RokObrotowy.SelectedIndex = _index
            Me.Refresh()
        End If

        If _exec = True Then
            tipshowtbc3(bt_bo_historia_usun, "Usunięto....", True)
        End If


    End Sub


    ''' <summary>
    ''' Asks NowaWersja for update info and compares it with the installed version. If the update
    ''' needs higher rights than WersjaUprawenien, the user is only informed. Otherwise the update
    ''' icon is shown and the user is asked whether to update.
    ''' </summary>
    Private Sub SprawdzCzyNowaWersjaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SprawdzCzyNowaWersjaToolStripMenuItem.Click
        Me.Cursor = Cursors.WaitCursor
        Try


            If NowaWersja.UpdateInfoVersion() = True Then
                Me.Cursor = Cursors.Default
                If NowaWersja.NewProgramVersion > Reg_Proj_Wersja_Int Then
                    If NowaWersja.NewProgramVersionRightsRequired > WersjaUprawenien Then
                        MsgBox("Jest dostępna nowa wersja programu." & NewLine(1) & NowaWersja.NewProgramVersionDescription & NewLine(1) & vbCrLf & "NIE MASZ UPRAWNIEŃ DO TEJ WERSJI PROGRAMU." & NewLine(1) & "NALEŻY WYKUPIĆ AKTUALIZACJĘ!", vbOKOnly, "Informacja")
                    Else
                        pic_NowaWersja.Visible = True
                        Application.DoEvents()


                        If MsgBox("Jest dostępna nowa wersja programu." & NewLine(1) & NowaWersja.NewProgramVersionDescription & NewLine(1) & NewLine(1) & "Czy zaktualizować program ?", vbYesNo + vbQuestion + MsgBoxStyle.DefaultButton2, "Informacja") = vbYes Then

                            st_label.Text = "Aktualizacja programu"
                            Application.DoEvents()

                            ' Download progress is shown in the shared ProgressBar. When the
                            ' download succeeds, the updater is started and End stops the process
                            ' at once, without FormClosing handlers running.
                            If NowaWersja.DownloadUpdateFiles("updateuser", "<UPDATE_PASSWORD>", ProgressBar) Then
                                NowaWersja.UpdateMainProgram("")
                                Application.DoEvents()
                                End
                            End If
                        End If

                    End If
                Else
                    MsgBox("Posiadasz aktualną wersję programu.", vbOKOnly, "Informacja")
                End If
            Else
                Me.Cursor = Cursors.Default
                blad("Błąd sprawdzania nowej wersji programu !", Nothing, Nothing, Nothing)
            End If

        Catch ex As Exception
            blad("~Bład sprawdzania nowej wersji program", ex, Nothing, Nothing)
        End Try
        ' The cursor is reset here as well, so it is restored after the exception branch too.
        Me.Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' The rights check is repeated before the full update check, so clicking the icon reports an
    ''' unaffordable update without contacting the server. MeTopMost brings the form forward first.
    ''' </summary>
    Private Sub pic_NowaWersja_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_NowaWersja.Click
        If NowaWersja.NewProgramVersionRightsRequired > WersjaUprawenien Then
            blad("Nowa wersja programu wymaga zakupienia aktualizacji." & NewLine(1) & "Aktualizacja niemożliwa.", Nothing, Nothing, Nothing)
            Exit Sub
        End If

        MeTopMost(Me)
        SprawdzCzyNowaWersjaToolStripMenuItem_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Edits the stored custom script and its transaction flag. Both are copied back however the
    ''' dialog was closed. The source-entity combo is shown only when the script contains ?DB_SRC?,
    ''' matched case-insensitively. The button turns green while a script is stored.
    ''' </summary>
    Private Sub bt_wlasny_skrypt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_wlasny_skrypt.Click
        Dim WlasnySkrpt As New fm_WlasnySkryptSQL
        WlasnySkrpt.tx_Skrypt.Text = SkryptSQLWlasny
        WlasnySkrpt.ch_trans.Checked = SkryptSQLTrans
        WlasnySkrpt.ShowDialog()
        SkryptSQLWlasny = WlasnySkrpt.tx_Skrypt.Text
        SkryptSQLTrans = WlasnySkrpt.ch_trans.Checked
        WlasnySkrpt.Close()
        WlasnySkrpt.Dispose()
        If SkryptSQLWlasny.ToUpper.Contains("?DB_SRC?") Then
            cmb_pdm8_skrypty.Visible = True
            lb_pdm8.Visible = True
        Else
            cmb_pdm8_skrypty.Visible = False
            lb_pdm8.Visible = False
        End If

        If String.IsNullOrEmpty(SkryptSQLWlasny) Then
            bt_wlasny_skrypt.BackColor = Color.WhiteSmoke
        Else
            bt_wlasny_skrypt.BackColor = Color.LightGreen
        End If

    End Sub

    ''' <summary>
    ''' The last two combo items are special: the second-to-last disables script actions, and the
    ''' last selects the custom script. Any other index is used directly in tbl_wlasne_skrypty, so
    ''' that array must line up with the combo's first Count-2 items.
    ''' </summary>
    Private Sub cmb_skrypt_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_skrypt.SelectedIndexChanged
        If cmb_skrypt.SelectedIndex = cmb_skrypt.Items.Count - 2 Then
            bt_przyworc_skrypt.Enabled = False
            bt_wlasny_skrypt.Visible = False
            cmb_pdm8_skrypty.Visible = False
            lb_pdm8.Visible = False
            cmb_pdm8_skrypty.SelectedIndex = -1
            Exit Sub
        End If

        If cmb_skrypt.SelectedIndex = cmb_skrypt.Items.Count - 1 Then
            bt_wlasny_skrypt.Visible = True
            bt_przyworc_skrypt.Enabled = False
            cmb_pdm8_skrypty.SelectedIndex = -1
            If SkryptSQLWlasny.ToUpper.Contains("?DB_SRC?") Then
                cmb_pdm8_skrypty.Visible = True
                lb_pdm8.Visible = True
            Else
                cmb_pdm8_skrypty.Visible = False
                lb_pdm8.Visible = False
            End If
            Exit Sub
        End If


        bt_przyworc_skrypt.Enabled = True
        bt_wlasny_skrypt.Visible = False
        ' A built-in script whose name contains "||" shows the source-entity combo. Otherwise the
        ' combo is hidden and its selection cleared.
        If SQLSkryptyTabele.tbl_wlasne_skrypty(cmb_skrypt.SelectedIndex).nazwa_skryptu.Contains("||") Then
            cmb_pdm8_skrypty.Visible = True
            lb_pdm8.Visible = True
        Else
            cmb_pdm8_skrypty.Visible = False
            lb_pdm8.Visible = False
            cmb_pdm8_skrypty.SelectedIndex = -1
        End If
    End Sub
End Class
