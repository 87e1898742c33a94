Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "SQL Bazy"
    Private Sub DVgrid_log_KeyDown(sender As Object, e As KeyEventArgs) Handles DVgrid_log.KeyDown
        ' Ctrl+C kopiuje cały wynik, jak pozycja "Kopiuj Wynik" menu gridu.
        If e.Control AndAlso e.KeyCode = Keys.C Then
            ' Calls the menu handler directly with Nothing for both arguments, so the key and the
            ' menu item run the same copy code.
            KopiujWynikToolStripMenuItem_Click(Nothing, Nothing)
            ' Marking the key handled stops DataGridView from also running its own Ctrl+C copy of
            ' the selected cells.
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Grid db_usage nie ma SPID, więc sesje wiersza są szukane ponownie po komputerze, programie,
    ''' użytkowniku i loginie, bez własnej sesji.
    ''' </summary>
    Private Sub RozlaczPolaczenieToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RozlaczPolaczenieToolStripMenuItem.Click
        ' WTrakcieOperacji is raised while a long database operation runs, and each action handler
        ' here exits early on it so the UI cannot start a second one.
        If WTrakcieOperacji Then Exit Sub
        Dim w As DataGridViewRow = DVgrid_log.CurrentRow
        If w Is Nothing Then Exit Sub
        ' DefaultButton2 makes No the default, so pressing Enter cancels the disconnect.
        If MsgBox("Czy rozłączyć połączenia komputera " & w.Cells("Nazwa komputera").Value.ToString & " (" & w.Cells("Nazwa programu").Value.ToString & ") z bazą " & cmb_db_SqlBaza.Text & " ?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "CynoZa") = MsgBoxResult.No Then Exit Sub
        Dim dt As New DataTable
        Dim conn As SqlClient.SqlConnection = NewSqlConn("master", -1)
        If conn Is Nothing Then Exit Sub
        ' sysprocesses keeps these names as fixed-length text padded with spaces, hence RTRIM
        ' before each compare. spid<>@@SPID keeps this connection out of the result, so it never
        ' kills itself. One grid row can match several sessions, and each one returned is killed
        ' below.
        If sql_Select(conn, True, dt, "SELECT spid FROM master.dbo.sysprocesses WHERE dbid=db_id(@P1) AND RTRIM (hostname)=@P2 AND RTRIM (program_name)=@P3 AND RTRIM (nt_username)=@P4 AND RTRIM (loginame)=@P5 AND spid<>@@SPID", "Błąd odczytu połączeń", Nothing, 1500,
                      {New SqlClient.SqlParameter("@P1", cmb_db_SqlBaza.Text), New SqlClient.SqlParameter("@P2", w.Cells("Nazwa komputera").Value), New SqlClient.SqlParameter("@P3", w.Cells("Nazwa programu").Value),
                       New SqlClient.SqlParameter("@P4", w.Cells("Nazwa użytkownika").Value), New SqlClient.SqlParameter("@P5", w.Cells("Login SQL").Value)}) Then
            For Each r As DataRow In dt.Rows
                ' KILL takes no parameter, so the spid is formatted into the text after CInt turns
                ' it into a plain integer. The result of sql_Exec is not checked, so the loop goes
                ' on to the next spid whatever the outcome.
                sql_Exec(conn, True, "KILL " & CInt(r("spid")).ToString & ";", Nothing, Nothing, Nothing, 10)
            Next
        End If
        ' The master connection is closed and disposed only after every KILL has been sent.
        ' db_usage_sub(True) runs after it is released.
        conn.Close()
        conn.Dispose()
        db_usage_sub(True)
    End Sub

    Private Sub cmb_db_SqlBaza_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_db_SqlBaza.SelectedIndexChanged
        ' Passes True for the second argument, as the single-database actions below do. The batch
        ' loops pass False for each database they touch.
        OdswiezDaneBazySQL(cmb_db_SqlBaza.Text, True)
    End Sub

    ''' <summary>
    ''' Jak bt_db_RecoveyModel_Click: jedna baza albo wybrane w trybie zbiorczym, bez systemowych.
    ''' </summary>
    Private Sub bt_db_CompatLevel_Click(sender As Object, e As EventArgs) Handles bt_db_CompatLevel.Click
        If WTrakcieOperacji Then Exit Sub
        If Not bZalogowanoSQL Then
            tipshowtbc(bt_db_CompatLevel, "Nie zalogowano" & NewLine(1) & "do SQLa", True)
            Exit Sub
        End If
        ' CMnuBazySQL is put on the log grid before the level check, so the grid keeps this menu
        ' even when the handler stops at the next test.
        DVgrid_log.ContextMenuStrip = CMnuBazySQL
        ' A WybraneId of zero or below means no level has been picked.
        If cmbM_CompLevel.WybraneId <= 0 Then
            tipshowtbc(lk_db_CompatLevel, "Wybierz compatibility level", True)
            Exit Sub
        End If
        ' The fragment starts with "]" to close the bracketed name that each caller opens. For a
        ' database a]b and level 150 the final text is ALTER DATABASE [a]]b] SET
        ' COMPATIBILITY_LEVEL = 150.
        Dim ustaw As String = "] SET COMPATIBILITY_LEVEL = " & cmbM_CompLevel.WybraneId.ToString
        If BatchModeCheckBox.Checked Then
            ' ZaznaczoneID comes from the picker built when batch mode turns on, and holds the
            ' dbid values ticked in it.
            Dim ids As Integer() = opc_db_wybor.ZaznaczoneID
            If ids.Length = 0 Then
                tipshowtbc(bt_db_CompatLevel, "Wybierz bazy" & NewLine(1) & "SQL", True)
                Exit Sub
            End If
            ProgressBar.Visible = True
            ProgressBar.Value = 0
            ' The grid is unbound and its columns cleared first, so that after rebinding it builds
            ' its columns anew from SqlResultTable.
            DVgrid_log.DataSource = Nothing
            DVgrid_log.Columns.Clear()
            DtWynikSQLClear(True)
            DVgrid_log.DataSource = SqlResultTable
            DVUkryjiBladCol()
            Me.Cursor = Cursors.WaitCursor
            For i As Integer = 0 To ids.Length - 1
                For Each r As DataRow In bazy.Rows
                    ' Every row of bazy is scanned for each selected id. An id with no matching
                    ' row does nothing and writes no log row.
                    If r("dbid") <> ids(i) Then Continue For
                    Dim baza As String = r("name").ToString
                    ' Upper-casing makes the check match any letter case, e.g. Master or msdb.
                    If {"MASTER", "MODEL", "MSDB", "TEMPDB"}.Contains(baza.ToUpper) Then
                        Dim dr As DataRow = SqlResultTable.NewRow
                        dr("Wiadomość") = "Baza SQL: " & baza.Trim & " BAZA SYSTEMOWA. POMINIĘTO"
                        SqlResultTable.Rows.Add(dr)
                    Else
                        ' Batch calls pass RodzajRaportowaniaZakonczenia.Brak instead of TipShow
                        ' and True for the first three trailing flags, unlike the single-database
                        ' call below. Any ] in the name is doubled, so the name stays one
                        ' identifier inside the brackets.
                        sql_wykonaj_baza(RodzajRaportowaniaZakonczenia.Brak, RodzajBlokadyBazy.BrakBlokadyBazy, False, bt_db_CompatLevel, "master", baza, "ALTER DATABASE [" & baza.Replace("]", "]]") & ustaw, "", "", True, True, True, True)
                        ' Refreshes the changed database with False, the value every batch loop
                        ' uses for that flag.
                        OdswiezDaneBazySQL(baza, False)
                    End If
                Next
                ' Progress counts selected ids, not databases changed. With 5 ids the bar reads
                ' 20, 40, 60, 80, 100, and skipped system databases advance it too.
                ProgressBar.Value = Int((i + 1) / ids.Length * 100)
            Next
            Me.Cursor = Cursors.Default
            ProgressBar.Visible = False
        Else
            Dim baza As String = cmb_db_SqlBaza.Text
            ' Empty combo text means no database. Any other text goes to ALTER DATABASE as typed,
            ' and this mode has no system-database filter.
            If String.IsNullOrEmpty(baza) Then
                tipshowtbc(bt_db_CompatLevel, "Nie wybrano" & NewLine(1) & "bazy danych", True)
                Exit Sub
            End If
            ' Single mode uses TipShow reporting on bt_db_CompatLevel, where batch mode writes log
            ' rows.
            sql_wykonaj_baza(RodzajRaportowaniaZakonczenia.TipShow, RodzajBlokadyBazy.BrakBlokadyBazy, True, bt_db_CompatLevel, "master", baza, "ALTER DATABASE [" & baza.Replace("]", "]]") & ustaw, "", "", False, False, False, True)
            OdswiezDaneBazySQL(baza, True)
        End If
        ' Runs in both modes after the work. The "Gotowe" box below appears whatever each
        ' statement returned, since no result is checked here.
        DVGridLogKoloruj()
        MsgBox("Gotowe", vbInformation, "Wiadomość")
    End Sub

    Private Sub bt_db_sqlsrv_Click(sender As Object, e As EventArgs) Handles bt_db_sqlsrv.Click
        If WTrakcieOperacji Then Exit Sub
        If Not bZalogowanoSQL Then
            tipshowtbc(bt_db_sqlsrv, "Nie zalogowano" & NewLine(1) & "do SQLa", True)
            Exit Sub
        End If
        ' The dialog receives an open master connection through sqlConn. This handler closes and
        ' disposes it only after ShowDialog returns, so the dialog's SQL work must finish before
        ' it closes.
        Dim conn As SqlClient.SqlConnection = NewSqlConn("master", -1)
        If conn Is Nothing Then Exit Sub
        ' Using disposes the dialog once ShowDialog returns.
        Using f As New fm_SerwSqlParam With {.sqlConn = conn}
            f.ShowDialog()
        End Using
        conn.Close()
        conn.Dispose()
    End Sub

    Private Sub bt_db_backup_przelg_Click(sender As Object, e As EventArgs) Handles bt_db_backup_przelg.Click
        If WTrakcieOperacji Then Exit Sub
        ' In batch mode the box holds a folder of backup files, so a folder picker replaces the
        ' file dialog.
        If BatchModeCheckBox.Checked Then
            WybierzKatalogTxtBox(tx_db_backup, "Wybierz katalog z plikami backup")
            Exit Sub
        End If
        ' CheckFileExists False lets the user name a file that does not exist yet.
        ' RestoreDirectory puts the process's current directory back after the dialog closes.
        Using db As New OpenFileDialog With {.CheckFileExists = False, .Filter = "Pliki backup (*.bak)|*.bak|Wszystkie pliki (*.*)|*.*", .Title = "Wybierz plik backup *.bak", .RestoreDirectory = True}
            If db.ShowDialog() <> DialogResult.OK Then Exit Sub
            ' TextChanged chowa lb_db_bak_info, więc InfoBakFile musi być po zmianie tekstu.
            tx_db_backup.Text = db.FileName
            ' InfoBakFile reads the file's details only when there is a SQL login. Without one,
            ' only the path is filled.
            If bZalogowanoSQL Then InfoBakFile(db.FileName)
        End Using
    End Sub

    Private Sub lk_db_backup_DIR_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lk_db_backup_DIR.LinkClicked
        If WTrakcieOperacji Then Exit Sub
        If Not bZalogowanoSQL Then
            tipshowtbc(lk_db_backup_DIR, "Nie zalogowano" & NewLine(1) & "do SQLa", True)
            Exit Sub
        End If
        ' SQLBackupDir is read only after the login check, and an empty result leaves the box as
        ' it was. For example, folder D:\Kopie and database Firma give D:\Kopie\Firma.bak outside
        ' batch mode.
        Dim katalog As String = SQLBackupDir()
        ' Outside batch mode the box holds one backup file, named after the selected database.
        If katalog <> "" Then tx_db_backup.Text = If(BatchModeCheckBox.Checked, katalog, IO.Path.Combine(katalog, cmb_db_SqlBaza.Text.Trim & ".bak"))
    End Sub

    ''' <summary>
    ''' Backup baz użytkownika: wszystkie bazy poza systemowymi w trybie zbiorczym; bramka PLUS
    ''' i pozostałe warunki zostają w bt_backup_Click.
    ''' </summary>
    Private Sub bt_db_backup_SQLUsers_Click(sender As Object, e As EventArgs) Handles bt_db_backup_SQLUsers.Click
        If WTrakcieOperacji Then Exit Sub
        If Not bZalogowanoSQL Then
            tipshowtbc(bt_db_backup_SQLUsers, "Nie zalogowano" & NewLine(1) & "do SQLa", True)
            Exit Sub
        End If
        ' Ticking batch mode raises its CheckedChanged handler, which builds a new opc_db_wybor
        ' over bazy. This must happen before ZaznaczID so the ticks land in that new picker. If
        ' batch mode was already on, no event fires and the existing picker is reused.
        BatchModeCheckBox.Checked = True
        ' Names are trimmed and upper-cased before the system-name check, so padded or lower-case
        ' system names are still left out. Every other row's dbid is ticked.
        opc_db_wybor.ZaznaczID(bazy.Rows.Cast(Of DataRow).Where(Function(r) Not {"MASTER", "MODEL", "MSDB", "TEMPDB"}.Contains(r("name").ToString.Trim.ToUpper)).Select(Function(r) CInt(r("dbid"))).ToArray)
        ' The backup itself runs through the ordinary backup handler with bt_db_backup as sender,
        ' so its own checks apply unchanged.
        bt_backup_Click(bt_db_backup, EventArgs.Empty)
    End Sub
#End Region

#Region "Usuń/Odłącz Bazy"
    ''' <summary>
    ''' Zaznaczone bazy są usuwane albo odłączane jak w bt_usun/bt_odlacz, potem logowanie od nowa.
    ''' </summary>
    Private Sub bt_UK_UsunOdlacz_Click(sender As Object, e As EventArgs) Handles bt_UK_UsunOdlacz.Click
        If WTrakcieOperacji Then Exit Sub
        ' This action checks bZalogowano, not the bZalogowanoSQL flag that the database-tab
        ' buttons test.
        If Not bZalogowano Then
            tipshowtbc(bt_UK_UsunOdlacz, "Nie zalogowano" & NewLine(1) & "do SQLa", True)
            Exit Sub
        End If
        ' Database names come from pd_licEmail in each row ticked in Zaznacz, trimmed, in grid
        ' order.
        Dim lista As List(Of String) = DTGridSQL.Rows.Cast(Of DataRow).Where(Function(r) CBool(r("Zaznacz"))).Select(Function(r) r("pd_licEmail").ToString.Trim).ToList
        If lista.Count = 0 Then
            tipshowtbc(bt_UK_UsunOdlacz, "Nie zaznaczono baz", True)
            Exit Sub
        End If
        If MsgBox("Czy na pewno " & If(rb_UK_odlacz.Checked, "ODŁĄCZYĆ", "USUNĄĆ") & " zaznaczone bazy SQL (" & lista.Count.ToString & ") ?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "CynoZa") = MsgBoxResult.No Then Exit Sub
        ' The flag stays raised for the whole loop, so other handlers that test it exit at once
        ' until it is cleared below.
        WTrakcieOperacji = True
        DtWynikSQLClear(True)
        For Each baza As String In lista
            If rb_UK_odlacz.Checked Then
                ' sp_detach_db gets the name as a quoted literal from str2sqlQuot. BlokujGdyUzyta
                ' is passed for every database in both branches.
                sql_wykonaj_baza(RodzajRaportowaniaZakonczenia.Brak, RodzajBlokadyBazy.BlokujGdyUzyta, False, bt_UK_UsunOdlacz, "master", baza, "EXEC master.dbo.sp_detach_db @dbname = " & str2sqlQuot(baza, False), "", "", True, True, False, True)
            Else
                ' Backup history in msdb is deleted by name first, and only then does DROP
                ' DATABASE run with ] doubled inside the brackets.
                sql_wykonaj_baza(RodzajRaportowaniaZakonczenia.Brak, RodzajBlokadyBazy.BlokujGdyUzyta, False, bt_UK_UsunOdlacz, "master", baza, "EXEC msdb.dbo.sp_delete_database_backuphistory @database_name = " & str2sqlQuot(baza, False), "DROP DATABASE [" & baza.Replace("]", "]]") & "]", "", True, True, False, True)
            End If
        Next
        WTrakcieOperacji = False
        ' Button_login runs only after WTrakcieOperacji is cleared.
        Button_login()
        ' SqlResultTable was cleared before the loop, so the box lists this run's messages, one
        ' Wiadomość per line.
        MsgBox(String.Join(NewLine(1), SqlResultTable.Rows.Cast(Of DataRow).Select(Function(r) r("Wiadomość").ToString)), MsgBoxStyle.Information, "CynoZa")
    End Sub

    ' Nagłówek i przycisk idą za wyborem, jak w ustaw_pelne_grid (Form1.Logowanie).
    Private Sub rb_UK_CheckedChanged(sender As Object, e As EventArgs) Handles rb_UK_odlacz.CheckedChanged, rb_UK_usun.CheckedChanged
        bt_UK_UsunOdlacz.Text = If(rb_UK_odlacz.Checked, "&Odłącz bazy", "&Usuń bazy")
        ' The Zaznacz column is touched only when bZalogowano is set. The button text changes
        ' either way.
        If bZalogowano Then grid_sql.Columns("Zaznacz").HeaderText = If(rb_UK_odlacz.Checked, "Odłącz", "Usuń")
    End Sub

    Private Sub lb_UK_ilBaz_Click(sender As Object, e As EventArgs) Handles lb_UK_ilBaz.Click
        ' The count is taken from DTGridSQL at click time and is not cached.
        tipshowtbc(lb_UK_ilBaz, "Zaznaczono: " & DTGridSQL.Rows.Cast(Of DataRow).Where(Function(r) CBool(r("Zaznacz"))).Count.ToString, True)
    End Sub

    Private Sub ListaBazSchowekToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ListaBazSchowekToolStripMenuItem.Click
        ' A False return from kopiuj_grid_do_schowka is the only failure shown to the user.
        If Not kopiuj_grid_do_schowka(grid_sql, True) Then tipshowtbc(grid_sql, "Błąd kopiowania do schowka", True)
    End Sub
#End Region

#Region "Logowanie do serwera SQL"
    ''' <summary>
    ''' NewSqlConn czyta te pola przy każdym połączeniu, więc zmiana po zalogowaniu wylogowuje
    ''' (jak nieudane logowanie w Button_login), żeby listy nie wskazywały innego serwera.
    ''' </summary>
    Private Sub tx_SqlLogowanie_TextChanged(sender As Object, e As EventArgs) Handles tx_SqlSrv.TextChanged, tx_SqlLogin.TextChanged, tx_SqlPasswd.TextChanged
        ' Or evaluates every operand. The handler exits while an operation or the background log
        ' job runs, and also when neither login flag is set, so editing the fields before logging
        ' in changes nothing.
        If WTrakcieOperacji Or bgwLogResult_work Or Not (bZalogowano Or bZalogowanoSQL) Then Exit Sub
        ' The subject list and both login flags drop together, so any later handler that checks
        ' either flag stops.
        podmioty.Clear() : bZalogowano = False : bZalogowanoSQL = False
        ' Unticking batch mode raises its handler, which restores the single-database layout and
        ' resets the backup method to 1.
        BatchModeCheckBox.Checked = False
        DVgrid_log.DataSource = Nothing : DVgrid_log.Columns.Clear()
        ' Both calls come after podmioty is cleared and the flags dropped, so they work from that
        ' logged-out state.
        ustaw_pelne_grid()
        cmb_cpy_pdm_src_SelectedIndexChanged(Nothing, Nothing)
    End Sub
#End Region

#Region "Użytkownicy"
    ' Przy istniejącej bazie InsBiuroGT pozycja 0 to "Insert Biuro GT", a podmioty są przesunięte o jeden.
    Private Function PdmUsrBaza() As String
        Dim i As Integer = cmb_pdm1_UsrPasswd.SelectedIndex
        ' With bBiuroGTJest set, index 0 gives "InsBiuroGT" and index 3 reads podmioty row 2.
        ' Without it, index 3 reads row 3. An index of -1 is never valid, so callers check
        ' SelectedIndex first.
        Return If(bBiuroGTJest AndAlso i = 0, "InsBiuroGT", podmioty.Rows(i - If(bBiuroGTJest, 1, 0))("pd_licEmail").ToString)
    End Function

    Private Sub cmb_usr_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_usr.SelectedIndexChanged
        Dim i As Integer = cmb_usr.SelectedIndex
        ' DTUsr rows line up with cmb_usr items by index. With no selection, both password boxes
        ' and the user box are blanked.
        tx_haslo_zakodowane_wzor.Text = If(i < 0, "", DTUsr.Rows(i)("uz_Haslo").ToString)
        ' The pattern box keeps the stored encoded value, and the second box starts as a copy of
        ' it.
        tx_haslo_zakodowane.Text = tx_haslo_zakodowane_wzor.Text
        tx_grid_user.Text = If(i < 0, "", cmb_usr.Text)
    End Sub

    Private Sub cb_haslo_niezakodowane_CheckedChanged(sender As Object, e As EventArgs) Handles cb_haslo_niezakodowane.CheckedChanged
        lbl_haslo.Text = If(cb_haslo_niezakodowane.Checked, "Nowe hasło:", "Nowe hasło zakodowane:")
    End Sub

    Private Sub bt_haslo_Click(sender As Object, e As EventArgs) Handles bt_haslo.Click
        If WTrakcieOperacji Then Exit Sub
        If Not bZalogowano Then
            tipshowtbc(bt_haslo, "Nie zalogowano" & NewLine(1) & "do SQLa", True)
            Exit Sub
        End If
        ' Both indexes must be set, because the connection target and the user row are each taken
        ' by index below.
        If cmb_pdm1_UsrPasswd.SelectedIndex < 0 Or cmb_usr.SelectedIndex < 0 Then
            tipshowtbc(bt_haslo, "Wybierz podmiot" & NewLine(1) & "i użytkownika", True)
            Exit Sub
        End If
        ' Kodowanie haseł programu nie jest w kodzie: hasło niezakodowane nie ma jak być zapisane.
        If cb_haslo_niezakodowane.Checked Then
            ' The tooltip reuses the text of lb_pass_blad_dekode, the same message the decode
            ' button reveals.
            tipshowtbc(bt_haslo, lb_pass_blad_dekode.Text, True)
            Exit Sub
        End If
        If MsgBox("Czy zmienić hasło użytkownika " & cmb_usr.Text & " ?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "CynoZa") = MsgBoxResult.No Then Exit Sub
        ' The update goes to the subject's database chosen through PdmUsrBaza, or to InsBiuroGT
        ' for entry 0 when that entry exists.
        Dim conn As SqlClient.SqlConnection = NewSqlConn(PdmUsrBaza(), -1)
        If conn Is Nothing Then Exit Sub
        Dim rw As DataRow = DTUsr.Rows(cmb_usr.SelectedIndex)
        ' The new value is written exactly as typed, since only the encoded form is accepted here.
        ' uz_id picks the row.
        If sql_Exec(conn, True, "UPDATE dbo.pd_Uzytkownik SET uz_Haslo=@P1 WHERE uz_id=@P2", "Błąd zmiany hasła użytkownika", Nothing, {New SqlClient.SqlParameter("@P1", tx_haslo_nowe.Text), New SqlClient.SqlParameter("@P2", rw("uz_id"))}) Then
            ' On success the cached DTUsr row takes the new value and the selection handler
            ' reruns, so the boxes show it without another query.
            rw("uz_Haslo") = tx_haslo_nowe.Text
            cmb_usr_SelectedIndexChanged(Nothing, Nothing)
            tipshowtbc(bt_haslo, "Zrobione...", True)
        End If
        ' The connection is closed whether or not the update succeeded.
        conn.Close()
        conn.Dispose()
    End Sub

    ' Dekoder haseł programu nie jest w kodzie: zostaje komunikat błędu z formularza.
    Private Sub bt_pass_odkoduj_Click(sender As Object, e As EventArgs) Handles bt_pass_odkoduj.Click
        tx_pass_odkodowane_do_dek.Text = ""
        ' The label shows only when GTPassDecodeOK is False. The output box is emptied either way.
        lb_pass_blad_dekode.Visible = Not GTPassDecodeOK
    End Sub

    ' Miejsce zapisu ustawień list i gridów nie jest w kodzie, a cmb_grid_lista nic nie wypełnia.
    Private Sub bt_grid_reset_Click(sender As Object, e As EventArgs) Handles bt_grid_reset.Click
        If WTrakcieOperacji Then Exit Sub
        ' Only the first failing check shows a tooltip. When every check passes, the handler does
        ' nothing further.
        If Not bZalogowano Then
            tipshowtbc(bt_grid_reset, "Nie zalogowano" & NewLine(1) & "do SQLa", True)
        ElseIf cmb_usr.SelectedIndex < 0 Then
            tipshowtbc(bt_grid_reset, "Wybierz" & NewLine(1) & "użytkownika", True)
        ElseIf cmb_grid_lista.SelectedIndex < 0 Then
            tipshowtbc(cmb_grid_lista, "Wybierz grid", True)
        End If
    End Sub
#End Region

#Region "GT Extended Properties"
    Private Sub bt_ExtProp_GTWer_Click(sender As Object, e As EventArgs) Handles bt_ExtProp_GTWer.Click
        Dim i As Integer = cmb_ExtProp_GTWer.SelectedIndex
        If i < 0 Then
            tipshowtbc(cmb_ExtProp_GTWer, "Wybierz wersję GT", True)
            Exit Sub
        End If
        ' LGTWer is read by the combo's index, so the list and the combo items must stay in the
        ' same order.
        tx_ExtProp_wer.Text = LGTWer(i).VersionText.Trim
        ' The build number is copied only while its box is enabled. Otherwise its text stays as it
        ' was.
        If tx_ExtProp_nwer.Enabled Then tx_ExtProp_nwer.Text = LGTWer(i).nwer
    End Sub

    Private Sub bt_ExtProp_Wgraj_Click(sender As Object, e As EventArgs) Handles bt_ExtProp_Wgraj.Click
        If WTrakcieOperacji Then Exit Sub
        If Not bZalogowano Then
            tipshowtbc(bt_ExtProp_Wgraj, "Nie zalogowano" & NewLine(1) & "do SQLa", True)
            Exit Sub
        End If
        ' Or evaluates all three tests, and a subject, a version and a name are all required.
        If cmb_pdm10_extProp.SelectedIndex < 0 Or tx_ExtProp_wer.Text.Trim = "" Or tx_ExtProp_Nazwa.Text.Trim = "" Then
            tipshowtbc(bt_ExtProp_Wgraj, "Wybierz podmiot" & NewLine(1) & "i uzupełnij dane", True)
            Exit Sub
        End If
        If MsgBox("Czy zapisać wersję i nazwę w bazie " & tx_ExtProp_Baza.Text & " ?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "CynoZa") = MsgBoxResult.No Then Exit Sub
        ' The connection goes to the database named in tx_ExtProp_Baza, not to one looked up by
        ' the combo index.
        Dim conn As SqlClient.SqlConnection = NewSqlConn(tx_ExtProp_Baza.Text, -1)
        If conn Is Nothing Then Exit Sub
        Dim sql As String = ""
        ' One IF EXISTS ... ELSE is built per property, because sp_addextendedproperty fails when
        ' the property exists and sp_updateextendedproperty fails when it does not. For "wer" the
        ' text reads IF EXISTS (... name = N'wer') EXEC sys.sp_updateextendedproperty @name =
        ' N'wer', @value = @P1 ELSE EXEC sys.sp_addextendedproperty @name = N'wer', @value = @P1.
        For Each p As String() In {New String() {"wer", "@P1"}, New String() {"nazwa", "@P2"}}
            sql &= "IF EXISTS (SELECT 1 FROM sys.extended_properties WHERE class_desc = 'DATABASE' AND name = N'" & p(0) & "') EXEC sys.sp_updateextendedproperty @name = N'" & p(0) & "', @value = " & p(1) &
                " ELSE EXEC sys.sp_addextendedproperty @name = N'" & p(0) & "', @value = " & p(1) & NewLine(1)
        Next
        ' Property names are fixed literals, and only the trimmed values travel as @P1 and @P2.
        ' class_desc 'DATABASE' limits the check to database-level properties.
        If sql_Exec(conn, True, sql, "Błąd zapisu Extended Properties", Nothing, {New SqlClient.SqlParameter("@P1", tx_ExtProp_wer.Text.Trim), New SqlClient.SqlParameter("@P2", tx_ExtProp_Nazwa.Text.Trim)}) Then
            tipshowtbc(bt_ExtProp_Wgraj, "Zrobione...", True)
        End If
        conn.Close()
        conn.Dispose()
        ' The subject handler reruns after the connection closes, on success or failure, so the
        ' form reads the properties again.
        cmb_pdm10_SelectedIndexChanged(Nothing, Nothing)
    End Sub
#End Region

#Region "Resetowanie Licencji"
    ' Lista rozwijana jak w Form1.KopiowanieDanychOpcje: pozycja i to wiersz i podmioty, ostatnie 7 pozycji to polecenia.
    Private Sub cmb_pdm2_wybrano()
        ' The count label updates on every call. The rest runs only while the list is open, so
        ' calling this with the list closed changes nothing else.
        cmb_pdm2_lb.Text = "Wybrano: " & cmb_pdm2_list.CheckedItems.Count.ToString
        If Not cmb_pdm2_list.Visible Then Exit Sub
        ' One ticked item shows its own text. Any other count shows the label text, e.g. "Wybrano:
        ' 3" or "Wybrano: 0".
        cmb_pdm2_licDst_txt.Text = If(cmb_pdm2_list.CheckedItems.Count = 1, cmb_pdm2_list.CheckedItems(0).ToString, cmb_pdm2_lb.Text)
        cmb_pdm2_list.Visible = False
        cmb_pdm2_licDst_txt.Focus()
    End Sub

    Private Sub cmb_pdm2_pokaz()
        ' Opening an already open list closes it instead, so the image and the box act as a
        ' toggle.
        If cmb_pdm2_list.Visible Then cmb_pdm2_wybrano() : Exit Sub
        ' The list is placed right under the text box and brought to the front, so it overlaps
        ' nearby controls like a drop-down.
        cmb_pdm2_list.Location = New Point(cmb_pdm2_licDst_txt.Location.X, cmb_pdm2_licDst_txt.Location.Y + cmb_pdm2_licDst_txt.Height)
        cmb_pdm2_list.BringToFront()
        cmb_pdm2_list.Visible = True
        cmb_pdm2_list.Focus()
    End Sub

    ''' <summary>
    ''' Clicks on the tab, the group or the split container close the list.
    ''' </summary>
    Private Sub cmb_pdm2_zamknij(sender As Object, e As EventArgs) Handles TabLicencje.Click, gr_tb3_pdm.Click, spc_ResetLic.Click
        cmb_pdm2_wybrano()
    End Sub

    Private Sub cmb_pdm2_image_Click(sender As Object, e As EventArgs) Handles cmb_pdm2_image.Click
        cmb_pdm2_pokaz()
    End Sub

    Private Sub cmb_pdm2_licDst_txt_MouseClick(sender As Object, e As MouseEventArgs) Handles cmb_pdm2_licDst_txt.MouseClick
        If e.Button = MouseButtons.Left Then cmb_pdm2_pokaz()
    End Sub

    Private Sub cmb_pdm2_licDst_txt_KeyDown(sender As Object, e As KeyEventArgs) Handles cmb_pdm2_licDst_txt.KeyDown
        ' Alt+Down opens the list as in a standard combo box. It does nothing when the list is
        ' already open.
        If e.KeyCode = Keys.Down And e.Alt And Not cmb_pdm2_list.Visible Then cmb_pdm2_pokaz()
    End Sub

    Private Sub cmb_pdm2_licDst_txt_LostFocus(sender As Object, e As EventArgs) Handles cmb_pdm2_licDst_txt.LostFocus
        ' Focus moving from the box into the list does not close it. Only focus leaving both
        ' controls does.
        If Not cmb_pdm2_list.Focused Then cmb_pdm2_wybrano()
    End Sub

    Private Sub cmb_pdm2_list_LostFocus(sender As Object, e As EventArgs) Handles cmb_pdm2_list.LostFocus
        ' The same rule, seen from the list side: moving into the box keeps the list open.
        If Not cmb_pdm2_licDst_txt.Focused Then cmb_pdm2_wybrano()
    End Sub

    Private Sub cmb_pdm2_list_KeyDown(sender As Object, e As KeyEventArgs) Handles cmb_pdm2_list.KeyDown
        ' Enter and Escape both just close the list, and ticks made so far are kept either way.
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Escape Then cmb_pdm2_wybrano()
    End Sub

    ' Pozycje poleceń nigdy nie zostają zaznaczone.
    Private Sub cmb_pdm2_list_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles cmb_pdm2_list.ItemCheck
        ' With 10 subjects the list has 17 items, and indexes 10 to 16 are commands. Setting
        ' NewValue back to Unchecked stops a tick from sticking, while the click still selects the
        ' item.
        If e.Index >= cmb_pdm2_list.Items.Count - 7 And e.NewValue = CheckState.Checked Then e.NewValue = CheckState.Unchecked
    End Sub

    ''' <summary>
    ''' Podmiot pokazuje swoje programy w p1_*. Polecenia: zaznacz wszystko, odznacz wszystko, potem
    ''' dozaznaczenie podmiotów z Subiektem, Rachmistrzem, Rewizorem, Gratyfikantem, Gestorem.
    ''' </summary>
    Private Sub cmb_pdm2_list_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_pdm2_list.SelectedIndexChanged
        Dim i As Integer = cmb_pdm2_list.SelectedIndex
        If Not bZalogowano Or i < 0 Then Exit Sub
        ' k is the subject count. Items 0 to k-1 mirror podmioty rows 0 to k-1.
        Dim k As Integer = cmb_pdm2_list.Items.Count - 7
        If i < k Then
            cmb_pdm2_licDst_txt.Text = cmb_pdm2_list.SelectedItem.ToString
            ' A subject item becomes the box text and is shown on the target side, p1.
            LicPokazPodmiot(i, False)
        Else
            For j As Integer = 0 To k - 1
                Dim r As DataRow = podmioty.Rows(j)
                ' v holds one answer per command for subject j. Index 0 is always True (check
                ' all), and index 1 is handled apart as uncheck all. Indexes 2 to 6 test pd_sgt,
                ' accounting types 1 or 2, types 3 or 4, pd_TypKadr 2, and pd_crm.
                Dim v As Boolean() = {True, False, r("pd_sgt") > 0, r("pd_TypKsiegowosci") = 1 Or r("pd_TypKsiegowosci") = 2,
                    r("pd_TypKsiegowosci") = 3 Or r("pd_TypKsiegowosci") = 4, r("pd_TypKadr") = 2, CBool(r("pd_crm"))}
                ' Commands after the second only add ticks. Clicking the third command (i-k = 2)
                ' ticks every subject with pd_sgt above 0 and leaves the others as they are.
                If i - k = 1 Then
                    cmb_pdm2_list.SetItemChecked(j, False)
                ElseIf v(i - k) Then
                    cmb_pdm2_list.SetItemChecked(j, True)
                End If
            Next
        End If
        cmb_pdm2_lb.Text = "Wybrano: " & cmb_pdm2_list.CheckedItems.Count.ToString
    End Sub

    Private Sub cmb_pdm3_licSrc_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_pdm3_licSrc.SelectedIndexChanged
        ' The source combo fills the p2 side.
        LicPokazPodmiot(cmb_pdm3_licSrc.SelectedIndex, True)
    End Sub

    ' Programy podmiotu do p1_* (docelowy) albo p2_* (źródłowy); różnice między nimi są podświetlone.
    Private Sub LicPokazPodmiot(i As Integer, zrodlo As Boolean)
        ' p1 and p2 are parallel arrays of five boxes. Index k in each shows the same program, so
        ' their order must match t.
        Dim p1 As TextBox() = {p1_sgt, p1_ksg, p1_kdr, p1_crm, p1_wer}
        Dim p2 As TextBox() = {p2_Sgt, p2_ksg, p2_kdr, p2_crm, p2_wer}
        Dim t As String() = {"", "", "", "", ""}
        If i >= 0 Then
            Dim r As DataRow = podmioty.Rows(i)
            Dim ksg As Integer = r("pd_TypKsiegowosci")
            ' Accounting types 1 and 2 give one label, 3 and 4 the other, and any other value
            ' gives "Nie".
            t = {If(r("pd_sgt") > 0, "Tak", "Nie"), If(ksg = 1 Or ksg = 2, "Rachmistrz", If(ksg = 3 Or ksg = 4, "Rewizor", "Nie")),
                 If(r("pd_TypKadr") = 2, "Gratyfikant", "Nie"), If(CBool(r("pd_crm")), "Tak", "Nie"), r("pd_Wersja").ToString.Trim}
        End If
        ' Only one side is written per call. The other side keeps what the last call put there.
        Dim p As TextBox() = If(zrodlo, p2, p1)
        For k As Integer = 0 To 4
            p(k).Text = t(k)
            ' Colors are recomputed for both sides each time. A pair turns pink only when both
            ' boxes are filled and differ, e.g. "Rachmistrz" against "Rewizor". An empty side
            ' keeps both gray.
            p1(k).BackColor = If(p1(k).Text = "" Or p2(k).Text = "" Or p1(k).Text = p2(k).Text, Color.WhiteSmoke, Color.LightPink)
            p2(k).BackColor = p1(k).BackColor
        Next
    End Sub

    Private Sub ZaznaczWszystkieToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ZaznaczWszystkieToolStripMenuItem.Click
        ' Count - 8 is the last subject index, which skips the seven command items. With 17 items,
        ' indexes 0 to 9 are ticked.
        For i As Integer = 0 To cmb_pdm2_list.Items.Count - 8
            cmb_pdm2_list.SetItemChecked(i, True)
        Next
        cmb_pdm2_lb.Text = "Wybrano: " & cmb_pdm2_list.CheckedItems.Count.ToString
    End Sub

    ''' <summary>
    ''' Miejsce licencji w bazie podmiotu ani format pliku licencji nie są w kodzie (PustaLicencja125
    ''' zostaje, jaka jest), więc po warunkach wstępnych praca się kończy komunikatem.
    ''' </summary>
    Private Sub bt_lic_Click(sender As Object, e As EventArgs) Handles bt_lic_Load.Click, bt_lic_Save.Click, bt_lic_PodmienLic.Click, bt_lic_CzyscLicencje.Click
        Dim bt As Button = sender
        ' The four licence buttons share this handler, and sender tells them apart. Save and
        ' PodmienLic need a source subject, PodmienLic and CzyscLicencje need ticked targets, and
        ' Load needs only the login.
        If bgwLogResult_work Then
            TipShowUni(bt, ToolTip1, "Trwa inna operacja", True, 1.5D)
        ElseIf Not bZalogowano Then
            TipShowUni(bt, ToolTip1, "Nie zalogowano do SQLa", True, 1.5D)
        ElseIf (bt Is bt_lic_Save Or bt Is bt_lic_PodmienLic) And cmb_pdm3_licSrc.SelectedIndex < 0 Then
            TipShowUni(cmb_pdm3_licSrc, ToolTip1, "Wybierz podmiot źródłowy", True, 1.5D)
        ElseIf (bt Is bt_lic_PodmienLic Or bt Is bt_lic_CzyscLicencje) And cmb_pdm2_list.CheckedItems.Count = 0 Then
            TipShowUni(cmb_pdm2_licDst_txt, ToolTip1, "Wybierz podmioty", True, 1.5D)
        Else
            TipShowUni(bt, ToolTip1, "Funkcja niedostępna", True, 1.5D)
        End If
    End Sub
#End Region

#Region "Hasło serwisowe"
    Private Sub lb_info_serwis_Click(sender As Object, e As EventArgs) Handles lb_info_serwis.Click
        ' The dialog opens only when SerwisInsert is set. Clicks otherwise do nothing.
        If Not SerwisInsert Then Exit Sub
        Using f As New ZmianaHasla
            f.ShowDialog()
        End Using
    End Sub
#End Region

#Region "Obsługa aktualizacji"
    Private Sub lk_aa_zaznacz_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lk_aa_zaznacz.LinkClicked
        ' The menu opens just below the link.
        CMnu_AA_Zaznacz.Show(lk_aa_zaznacz, 0, lk_aa_zaznacz.Height)
    End Sub

    Private Sub MenuItemAA_Zaznacz_Click(sender As Object, e As EventArgs) Handles MenuItemAA_Zaznacz.Click
        For Each W As DataRow In pdm_aa.Rows
            ' Zaznacz is set to 1 on every row. bt_aa_ustaw reads it through CBool, where 1 counts
            ' as ticked.
            W("Zaznacz") = 1
        Next
    End Sub

    Private Sub cmb_aa_stacja_DropDown(sender As Object, e As EventArgs) Handles cmb_aa_stacja.DropDown
        ' The network scan runs only while ComputersInNet is empty. A scan that finds nothing
        ' leaves it empty, so the next drop-down scans again.
        If ComputersInNet.Length = 0 Then
            Cursor = Cursors.WaitCursor
            Dim l As New List(Of String)
            Try
                ' The WinNT: provider lists domains and workgroups at the top level. Their
                ' children are kept only when their schema class is Computer.
                Using root As New System.DirectoryServices.DirectoryEntry("WinNT:")
                    For Each domena As System.DirectoryServices.DirectoryEntry In root.Children
                        For Each k As System.DirectoryServices.DirectoryEntry In domena.Children
                            If k.SchemaClassName = "Computer" Then l.Add(k.Name)
                        Next
                    Next
                End Using
            Catch ex As Exception
            End Try
            ' Errors are swallowed, so names gathered before a failure are still kept.
            ComputersInNet = l.ToArray
            Cursor = Cursors.Default
        End If
        ' Items are added only while the combo is empty, so opening it again does not duplicate
        ' entries.
        If cmb_aa_stacja.Items.Count = 0 Then cmb_aa_stacja.Items.AddRange(ComputersInNet)
    End Sub

    Private Sub pic_aa_folder_Click(sender As Object, e As EventArgs) Handles pic_aa_folder.Click
        WybierzKatalogTxtBox(tx_aa_lokalizacja, "Wybierz lokalizację instalacji sieciowej")
    End Sub

    Private Sub rb_aa_inst_CheckedChanged(sender As Object, e As EventArgs) Handles rb_aa_inst_lokalna.CheckedChanged, rb_aa_inst_sieciowa.CheckedChanged
        ' Local installation disables the location box, the computer picker and the folder icon,
        ' and network installation enables all three.
        tx_aa_lokalizacja.Enabled = rb_aa_inst_sieciowa.Checked
        cmb_aa_stacja.Enabled = rb_aa_inst_sieciowa.Checked
        pic_aa_folder.Enabled = rb_aa_inst_sieciowa.Checked
    End Sub

    ''' <summary>
    ''' Kolumny parametrów automatycznej aktualizacji nie są w kodzie, więc po warunkach wstępnych
    ''' praca się kończy komunikatem.
    ''' </summary>
    Private Sub bt_aa_ustaw_Click(sender As Object, e As EventArgs) Handles bt_aa_ustaw.Click
        ' Checks run in order, and only the first failing one shows a tip: a running job, the
        ' login, at least one ticked subject, and for network installs both the location and the
        ' computer.
        If bgwLogResult_work Then
            TipShowUni(bt_aa_ustaw, ToolTip1, "Trwa inna operacja", True, 1.5D)
        ElseIf Not bZalogowano Then
            TipShowUni(bt_aa_ustaw, ToolTip1, "Nie zalogowano do SQLa", True, 1.5D)
        ElseIf Not pdm_aa.Rows.Cast(Of DataRow).Any(Function(r) CBool(r("Zaznacz"))) Then
            TipShowUni(lk_aa_zaznacz, ToolTip1, "Zaznacz podmioty", True, 1.5D)
        ElseIf rb_aa_inst_sieciowa.Checked And (tx_aa_lokalizacja.Text.Trim = "" Or cmb_aa_stacja.Text.Trim = "") Then
            TipShowUni(tx_aa_lokalizacja, ToolTip1, "Uzupełnij lokalizację i komputer", True, 1.5D)
        Else
            TipShowUni(bt_aa_ustaw, ToolTip1, "Funkcja niedostępna", True, 1.5D)
        End If
    End Sub
#End Region

End Class
