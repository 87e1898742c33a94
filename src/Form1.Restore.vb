' Restores SQL Server databases from backups, either from one .bak file under a name given on the
' form or, in batch mode, from every .bak file or every .zip/.7z/.001 archive in a folder. The
' click handler first checks its preconditions: login state, the edition flag, file presence, and
' whether the server can reach the paths. It then reads the server's default data and log folders
' from the registry through T-SQL. Each file is passed to RestoreDB along with those folders,
' while progress rows are added to SqlResultTable, which the log grid shows. WTrakcieOperacji
' blocks re-entry while DoEvents keeps the form responsive, and DBPrzerwijProces is polled between
' files to stop early.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Threading
Imports System.Diagnostics.Process
Imports Microsoft.Win32
Imports System.Security.AccessControl
Imports System.IO.Compression
Imports CynoZa.JR

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub bt_restore_Click(sender As Object, e As EventArgs) Handles bt_db_restore.Click

        Dim BzDodajOK As Boolean = False
        Dim st_zap As New DataTable
        Dim st_zap_ARCHIVE As New DataTable
        Dim st_backupsetstart As New DataTable
        Dim st_ZbiorczoBackupSet As String() = {}
        Dim MyROW As DataRow
        Dim str_Insert_Crystal As String
        Dim ins_ok As Boolean = False

        ' DoEvents calls inside the loop let this button be clicked again mid-restore; this guard
        ' turns such clicks into no-ops.
        If WTrakcieOperacji Then
            Exit Sub
        End If

        ' The same text box holds the target database name in single mode and the temporary
        ' extraction folder in batch archive mode.
        Dim bNazwaBazy As String = tx_db_nazwa_bazy.Text.Trim

        Dim sCatalogTmp As String = ""
        Dim Dir7z As String
        Dim tmpGUID As String = ""
        Dim sqlConn As SqlConnection = Nothing

        Dim bChDB7z = False
        Dim hasError As Boolean

        If bZalogowanoSQL = False Then
            TipShowUni(bt_db_restore, ToolTip1, "Nie zalogowano Do SQLa", True, 1.5D)
            Exit Sub
        End If

        ' In archive mode the name box must hold a base folder for extraction, so an empty value
        ' stops here.
        If ch_db_7zip.Checked AndAlso tx_db_nazwa_bazy.Text.Trim.Length < 1 Then
            TipShowUni(bt_db_restore, ToolTip1, "Nie podano katalogu tymczasowego", True, 1.5D)
            Exit Sub
        End If

        ' A snapshot of the database list taken before any restore, handed unchanged to every
        ' RestoreDB call.
        st_zap_ARCHIVE = bazy.Copy
        DVgrid_log.ContextMenuStrip = CMnuBazySQL

        If BatchModeCheckBox.Checked Then
            If bWersjaPlus = False Then
                TipShowUni(bt_db_restore, ToolTip1, "Opcja wymaga CynoZa PLUS", True, 1.5D)
                Exit Sub
            End If
            ' Batch mode reads only the top level of the backup folder, and the folder must
            ' already exist.
            If String.IsNullOrEmpty(tx_db_backup.Text) OrElse IO.Directory.Exists(tx_db_backup.Text) = False Then
                TipShowUni(tx_db_backup, ToolTip1, "Nie podano katalogu lub Katalog nie istnieje", True, 1.5D)
                Exit Sub
            Else

                If ch_db_7zip.Checked Then
                    bChDB7z = True
                    ' Archive names are gathered as .zip, then .7z, then first split volumes
                    ' (.001), and the loop later processes them in that order.
                    st_ZbiorczoBackupSet = IO.Directory.GetFiles(tx_db_backup.Text, "*.zip", IO.SearchOption.TopDirectoryOnly)
                    st_ZbiorczoBackupSet = AppendStrArray(st_ZbiorczoBackupSet, IO.Directory.GetFiles(tx_db_backup.Text, "*.7z", IO.SearchOption.TopDirectoryOnly))
                    st_ZbiorczoBackupSet = AppendStrArray(st_ZbiorczoBackupSet, IO.Directory.GetFiles(tx_db_backup.Text, "*.001", IO.SearchOption.TopDirectoryOnly))
                    If st_ZbiorczoBackupSet.Length = 0 Then
                        TipShowUni(tx_db_backup, ToolTip1, "Brak plików *.zip, * 0.7z, * 0.001 do odtworzenia backupu", True, 1.5D)
                        Exit Sub
                    End If

                    hasError = False
                    Try
                        sCatalogTmp = Path.Combine(tx_db_nazwa_bazy.Text, Guid.NewGuid.ToString())
                        Directory.CreateDirectory(sCatalogTmp)
                        ' An empty marker file is created and closed so the SQL Server service can
                        ' test whether it sees the folder under its own account.
                        Dim dtmp = New FileInfo(Path.Combine(sCatalogTmp, "testsql.txt"))

                        Dim plik2 As IO.FileStream = dtmp.Create
                        plik2.Close()
                        plik2.Dispose()

                        Try
                            sqlConn = NewSqlConn("master", -1)

                            ' xp_fileexist runs on the server, so a "File Exists" of 0 means the
                            ' server cannot see the path even though this program created it.
                            If sql_Select(sqlConn, True, st_backupsetstart, "EXEC master..xp_fileexist " & str2sqlQuot(Path.Combine(sCatalogTmp, "testsql.txt"), False), "Błąd sprawdzania dostępu SQL do katalogu tymczasowego", Nothing, 1500, Nothing) AndAlso st_backupsetstart.Rows.Count > 0 AndAlso st_backupsetstart.Rows(0).Item("File Exists") = 0 Then
                                blad("Serwer SQL nie ma dostępu do katalogu tymczasowego" & NewLine(1) & tx_db_nazwa_bazy.Text & NewLine(1) & "i utworzonego podkatalogu: " & sCatalogTmp, Nothing, Nothing, Nothing)
                                hasError = True
                            End If
                            ' The probe connection is closed only on success; if an exception
                            ' occurs, the catch records the error and the probe is abandoned.
                            sqlConn.Close()
                            sqlConn.Dispose()

                        Catch ex As Exception
                            blad("Bład połączenia z serwerem SQL", ex, Nothing, Nothing)
                            hasError = True
                        End Try


                        ' The test folder is removed again; it is recreated for each archive and
                        ' deleted after that archive's backups are restored.
                        dtmp.Delete()
                        Directory.Delete(sCatalogTmp, True)


                    Catch ex As Exception
                        blad("~Błąd toworzenia katalogu tymczasowego" & NewLine(1) & sCatalogTmp, ex, Nothing, Nothing)
                        hasError = True
                    End Try
                    ' Any failure in the access test or in connecting ends the click before the
                    ' 7-Zip check and before WTrakcieOperacji is set.
                    If hasError Then Exit Sub

                    Try
                        ' This is the folder of the running program. The three 7-Zip files must
                        ' all be there.
                        Dir7z = Application.StartupPath
                        tmpGUID = Path.Combine(Dir7z, "7z.exe")
                        ' All three 7-Zip files must sit next to the executable; the archive is
                        ' extracted by launching 7z.exe later on.
                        If Not System.IO.File.Exists(System.IO.Path.Combine(Dir7z, "7z.dll")) OrElse Not System.IO.File.Exists(tmpGUID) OrElse Not System.IO.File.Exists(System.IO.Path.Combine(Dir7z, "7-zip.dll")) Then
                            CynoZa.JR.Utils.GUI.Forms.FlexibleMessageBox.Show("<b>Brak wymaganych plików packera 7-zip</b><cr><cr>Pliki można pozyskać instalując packera 7-zip ze strony www.7-zip.org<cr>A następnie z katalogu z programem przekopiować wymagane pliki do katalogu CynoZa<cr>Wymagane pliki to:<cr> 7z.exe<cr> 7-zip.dll<cr> 7z.dll", "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        End If
                    Catch ex As Exception
                        blad("Błąd sprawdzania obecności plików packera 7z.exe", ex, Nothing, Nothing)
                        Exit Sub
                    End Try

                Else
                    bChDB7z = False
                    ' Plain batch mode restores every top-level .bak file in the folder directly,
                    ' without a temporary folder.
                    st_ZbiorczoBackupSet = IO.Directory.GetFiles(tx_db_backup.Text, "*.bak", IO.SearchOption.TopDirectoryOnly)
                    If st_ZbiorczoBackupSet.Length = 0 Then
                        TipShowUni(tx_db_backup, ToolTip1, "Brak plików *.bak do odtworzenia backupu", True, 1.5D)
                        Exit Sub
                    End If

                End If
            End If
        Else
            If String.IsNullOrEmpty(tx_db_nazwa_bazy.Text.Trim) Then
                TipShowUni(tx_db_nazwa_bazy, ToolTip1, "Brak nazwy bazy", True, 1.5D)
                Exit Sub
            End If


            Try
                sqlConn = NewSqlConn("master", -1)

                ' In single mode the backup path itself is checked from the server's side before
                ' anything is restored.
                If sql_Select(sqlConn, True, st_backupsetstart, "EXEC master..xp_fileexist " & str2sqlQuot(tx_db_backup.Text.Trim, False), "Błąd sprawdzania dostępu SQL do pliku backupu", Nothing, 1500, Nothing) AndAlso st_backupsetstart.Rows.Count > 0 AndAlso st_backupsetstart.Rows(0).Item("File Exists") = 0 Then
                    TipShowUni(tx_db_backup, ToolTip1, "Serwer SQL nie ma dostępu do pliku backupu", True, 1.5D)
                    sqlConn.Close()
                    sqlConn.Dispose()
                    Exit Sub
                End If

                sqlConn.Close()
                sqlConn.Dispose()

            Catch ex As Exception
                blad("Bład połączenia z serwerem SQL", ex, Nothing, Nothing)
                hasError = True
            End Try


            ' sprawdzenie czy baza istnieje
            For Each MyROW In bazy.Rows
                ' The names are compared without regard to letter case. bNazwaBazy is already
                ' trimmed and only the list entry is trimmed here.
                If String.Compare(MyROW.Item(0).ToString.Trim, bNazwaBazy, True) = 0 Then
                    BzDodajOK = True
                    Exit For
                End If
            Next

            ' Overwriting needs an explicit Yes; the dialog defaults to No, so pressing Enter
            ' cancels.
            If BzDodajOK AndAlso MessageBox.Show("Baza o podanej nazwie istnieje, czy ją nadpisać ?", "Pytanie", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                Exit Sub
            End If
            ' Single mode still goes through the batch loop, as a one-item set holding the backup
            ' file path.
            st_ZbiorczoBackupSet = {tx_db_backup.Text}
        End If

        ' From here on every exit path, including errors, must set this flag back to False.
        WTrakcieOperacji = True

        ' The grid is detached and rebound to the cleared SqlResultTable so rows added during the
        ' restore show up live.
        DVgrid_log.DataSource = Nothing
        DVgrid_log.Columns.Clear()
        DtWynikSQLClear(True)
        DVgrid_log.DataSource = SqlResultTable
        DVUkryjiBladCol()
        DVgrid_log.Refresh()
        Application.DoEvents()


        Try
            sqlConn = NewSqlConn("master", -1)
        Catch ex As Exception
            WTrakcieOperacji = False
            blad("Bład połączenia z serwerem SQL", ex, Nothing, Nothing)
            Exit Sub
        End Try

        'ustalanie miejsc na pliki
        str_Insert_Crystal = "declare @DefaultData nvarchar(512) " + NewLine(1)
        str_Insert_Crystal = str_Insert_Crystal & "exec master.dbo.xp_instance_regread N'HKEY_LOCAL_MACHINE', N'Software\Microsoft\MSSQLServer\MSSQLServer', N'DefaultData', @DefaultData output " + NewLine(1)
        str_Insert_Crystal = str_Insert_Crystal & "declare @DefaultLog nvarchar(512) " + NewLine(1)
        str_Insert_Crystal = str_Insert_Crystal & "exec master.dbo.xp_instance_regread N'HKEY_LOCAL_MACHINE', N'Software\Microsoft\MSSQLServer\MSSQLServer', N'DefaultLog', @DefaultLog output " + NewLine(1)
        str_Insert_Crystal = str_Insert_Crystal & "declare @MasterData nvarchar(512) " + NewLine(1)
        str_Insert_Crystal = str_Insert_Crystal & "exec master.dbo.xp_instance_regread N'HKEY_LOCAL_MACHINE', N'Software\Microsoft\MSSQLServer\MSSQLServer\Parameters', N'SqlArg0', @MasterData output " + NewLine(1)
        ' The startup argument value is stripped of its first two characters, then cut at its last
        ' backslash to keep only the folder. For example, a value like -dC:\Data\master.mdf
        ' becomes C:\Data\master.mdf with length 18; the reversed text has its first backslash at
        ' position 11, so the first 18 - 11 = 7 characters, C:\Data, remain.
        str_Insert_Crystal = str_Insert_Crystal & "select @MasterData=substring(@MasterData, 3, 255) " + NewLine(1)
        str_Insert_Crystal = str_Insert_Crystal & "select @MasterData=substring(@MasterData, 1, len(@MasterData) - charindex('\', reverse(@MasterData))) " + NewLine(1)
        str_Insert_Crystal = str_Insert_Crystal & "declare @MasterLog nvarchar(512) " + NewLine(1)
        str_Insert_Crystal = str_Insert_Crystal & "exec master.dbo.xp_instance_regread N'HKEY_LOCAL_MACHINE', N'Software\Microsoft\MSSQLServer\MSSQLServer\Parameters', N'SqlArg2', @MasterLog output " + NewLine(1)
        str_Insert_Crystal = str_Insert_Crystal & "select @MasterLog=substring(@MasterLog, 3, 255) " + NewLine(1)
        str_Insert_Crystal = str_Insert_Crystal & "select @MasterLog=substring(@MasterLog, 1, len(@MasterLog) - charindex('\', reverse(@MasterLog))) " + NewLine(1)
        ' When the instance has no DefaultData or DefaultLog registry value, isnull falls back to
        ' the folder that holds master's files.
        str_Insert_Crystal = str_Insert_Crystal & "SELECT isnull(@DefaultData, @MasterData) as DataDir, isnull(@DefaultLog, @MasterLog) as LogDir " + NewLine(1)
        If Not sql_Select(sqlConn, True, st_zap, str_Insert_Crystal, "Bład odczytu katalogów głównych MS SQLa", Nothing, 1500, Nothing) Then
            WTrakcieOperacji = False
            sqlConn.Close()
            sqlConn.Dispose()
            Exit Sub
        End If
        ' Exactly one row is expected; anything else aborts before the abort button appears.
        If st_zap.Rows.Count <> 1 Then
            blad("Błąd odczytu katalogu głównego MS SQLa", Nothing, Nothing, Nothing)
            WTrakcieOperacji = False
            sqlConn.Close()
            sqlConn.Dispose()
            Exit Sub
        End If
        Dim bazyDataSciez As String = st_zap.Rows(0).Item("DataDir").ToString
        Dim bazyLogSciez As String = st_zap.Rows(0).Item("LogDir").ToString

        ' From here the abort flag is checked only between files and between extracted backups, so
        ' a RestoreDB call in progress runs to completion.
        AbortButton.Visible = True
        DBPrzerwijProces = False


        Try
            If sqlConn.State <> System.Data.ConnectionState.Open Then
                sqlConn.Open()
            End If

            ' CheckInsCrystal runs before the InfoMessage handler is attached, so its server
            ' messages do not reach conn_InfoMessageRest.
            ins_ok = CheckInsCrystal(sqlConn)
            AddHandler sqlConn.InfoMessage, AddressOf conn_InfoMessageRest
            ' With this set, SqlClient reports errors of severity 16 or lower as InfoMessage
            ' events instead of exceptions, so restore errors reach conn_InfoMessageRest and the
            ' loop carries on.
            sqlConn.FireInfoMessageEventOnUserErrors = True
        Catch ex As Exception
            blad("Bład otwarcia połączenia z SQL", ex, Nothing, Nothing)
            ' Emptying the set skips the loop while still running the cleanup that follows it.
            st_ZbiorczoBackupSet = {}
        End Try

        Dim i As Integer = 0
        Dim iMax As Integer = st_ZbiorczoBackupSet.Length
        For Each item As String In st_ZbiorczoBackupSet
            i += 1
            ProgressBar.Visible = True
            ProgressBar.Value = 0
            MainStatusStrip.Refresh()
            Application.DoEvents()
            If DBPrzerwijProces Then
                MyROW = SqlResultTable.NewRow
                MyROW.Item("Wiadomość") = "PRZERWANO OPERACJĘ"
                SqlResultTable.Rows.Add(MyROW)
                If DVgrid_log.Rows.Count > 0 Then DVgrid_log.CurrentCell = DVgrid_log.Rows(DVgrid_log.Rows.Count - 1).Cells("Wiadomość")
                Exit For
            End If

            MyROW = SqlResultTable.NewRow

            If bChDB7z Then
                Try
                    ' The "i/n " counter appears only when more than one file is queued; for
                    ' example, the second of five archives is shown as "2/5 ".
                    MyROW.Item("Wiadomość") = (If(iMax > 1, i.ToString & "/" & iMax.ToString & " ", "")) & "Spakowany plik SQLa: " & item
                    SqlResultTable.Rows.Add(MyROW)
                    If DVgrid_log.Rows.Count > 0 Then DVgrid_log.CurrentCell = DVgrid_log.Rows(DVgrid_log.Rows.Count - 1).Cells("Wiadomość")
                    DVgrid_log.Refresh()
                    Application.DoEvents()

                    Directory.CreateDirectory(sCatalogTmp)
                    hasError = False
                    Dim procStartInfo As New ProcessStartInfo()
                    ' 7-Zip's e command extracts without folder paths, -y answers yes to every
                    ' prompt, and -o sets the output folder; only entries matching *.bak are
                    ' extracted, so .bak files inside subfolders of the archive all land flat in
                    ' sCatalogTmp.
                    procStartInfo.Arguments = "e -y -o""" & sCatalogTmp & """ """ & item & """ *.bak"
                    procStartInfo.FileName = "7z.exe"

                    Dim proc As Diagnostics.Process = System.Diagnostics.Process.Start(procStartInfo)
                    Dim timerIco As Integer = 0
                    ' Polls once per second with DoEvents in between; up to 3601 sleeps, or about
                    ' 60 minutes, pass before the timeout check.
                    Do
                        If proc.HasExited Then Exit Do
                        proc.Refresh()
                        Application.DoEvents()
                        Thread.Sleep(1000)
                        timerIco += 1
                    Loop While timerIco <= 3600
                    ' After the timeout the process is killed and the archive is marked failed;
                    ' its backups are not restored.
                    If proc.HasExited = False Then
                        MyROW.Item("Wiadomość") += " BŁAD. Przekroczono 60 minut"
                        MyROW.Item("iBlad") = 1
                        proc.Kill()
                        hasError = True
                    End If
                    ' The exit code is read only when the process ended on its own, because a
                    ' killed process is already marked as failed.
                    If hasError = False AndAlso proc.ExitCode <> 0 Then
                        MyROW.Item("Wiadomość") += " BŁAD. Rozpakowania"
                        MyROW.Item("iBlad") = 1
                        hasError = True
                    End If
                    proc.Close()
                    proc.Dispose()
                    If hasError = False Then

                        MyROW.Item("Wiadomość") += "...Rozpakowany OK"
                        ' Every .bak file found in the archive is restored under the same
                        ' bNazwaBazy, one after another.
                        Dim st_pom = IO.Directory.GetFiles(sCatalogTmp, "*.bak", IO.SearchOption.TopDirectoryOnly)
                        For Each item_7z In st_pom


                            MyROW = SqlResultTable.NewRow
                            MyROW.Item("Wiadomość") = "    Plik bak SQLa: " & item_7z
                            If DBPrzerwijProces Then
                                MyROW = SqlResultTable.NewRow
                                MyROW.Item("Wiadomość") = "PRZERWANO OPERACJĘ"
                                SqlResultTable.Rows.Add(MyROW)
                                If DVgrid_log.Rows.Count > 0 Then DVgrid_log.CurrentCell = DVgrid_log.Rows(DVgrid_log.Rows.Count - 1).Cells("Wiadomość")
                                Exit For
                            End If

                            RestoreDB(sqlConn, MyROW, item_7z, bNazwaBazy, st_zap_ARCHIVE, bazyLogSciez, bazyDataSciez, ins_ok)

                        Next
                    End If

                    ' Removing the folder after each archive keeps one archive's .bak files from
                    ' being restored again with the next one.
                    Directory.Delete(sCatalogTmp, True)


                Catch ex As Exception
                    ' A failure here logs a fresh row, because the current row may already be in
                    ' the table.
                    MyROW = SqlResultTable.NewRow
                    MyROW.Item("Wiadomość") = "Błąd dearchiwizacji. " & ex.Message
                    MyROW.Item("iBlad") = 1
                    SqlResultTable.Rows.Add(MyROW)
                    DVgrid_log.Refresh()
                    Application.DoEvents()
                End Try
            Else
                MyROW.Item("Wiadomość") = (If(iMax > 1, i.ToString & "/" & iMax.ToString & " ", "")) & "Plik bak SQLa: " & item
                If DBPrzerwijProces Then
                    MyROW = SqlResultTable.NewRow
                    MyROW.Item("Wiadomość") = "PRZERWANO OPERACJĘ"
                    SqlResultTable.Rows.Add(MyROW)
                    If DVgrid_log.Rows.Count > 0 Then DVgrid_log.CurrentCell = DVgrid_log.Rows(DVgrid_log.Rows.Count - 1).Cells("Wiadomość")
                    Exit For
                End If

                RestoreDB(sqlConn, MyROW, item, bNazwaBazy, st_zap_ARCHIVE, bazyLogSciez, bazyDataSciez, ins_ok)

            End If

            ' This check stops the outer loop after abort, including an abort seen inside the
            ' inner per-backup loop.
            If DBPrzerwijProces Then
                MyROW = SqlResultTable.NewRow
                MyROW.Item("Wiadomość") = "PRZERWANO OPERACJĘ"
                SqlResultTable.Rows.Add(MyROW)
                If DVgrid_log.Rows.Count > 0 Then DVgrid_log.CurrentCell = DVgrid_log.Rows(DVgrid_log.Rows.Count - 1).Cells("Wiadomość")
                Exit For
            End If
            st_zap.Dispose()
            DVgrid_log.Refresh()
            Application.DoEvents()
        Next
        AbortButton.Visible = False
        ProgressBar.Visible = False
        Application.DoEvents()

        sqlConn.Close()
        ' Pooled connections are cleared for this connection string and then for all pools, so no
        ' idle pooled connection stays open after the restore.
        SqlConnection.ClearPool(sqlConn)
        sqlConn.Dispose()

        DBPrzerwijProces = False

        Button_login()
        grid_sql.Focus()
        SqlConnection.ClearAllPools()
        WTrakcieOperacji = False

        ' In batch mode the selection is finished, and the checkbox handler is called directly
        ' with Nothing for both sender and e.
        If BatchModeCheckBox.Checked Then
            opc_db_wybor.Zakoncz()

            cb_db_zbiorcza_CheckedChanged(Nothing, Nothing)
        End If
    End Sub


End Class
