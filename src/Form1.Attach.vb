' Attaches SQL Server database files (.mdf with a log .ldf) to the server, and rebuilds indexes on
' selected databases. Attaching works on one file pair chosen by the user, or in batch mode on
' every .mdf found in a folder. The handlers share form state: WTrakcieOperacji blocks a new
' operation while one runs, DBPrzerwijProces is polled between steps so a loop can stop early, and
' SqlResultTable feeds the log grid with one row per processed item. The TextChanged handlers
' colour the path boxes by whether their paths exist, and what must exist depends on the
' batch-mode checkbox.
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports System.Math
Imports System.Security.Cryptography
Imports CynoZa.Form1
Imports CynoZa.JR.Utils.GUI.Forms
Imports System.Environment
Imports System.Drawing
Imports System.Linq
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Funkcje obsługi bazy DB SQL"
    ''' <summary>
    ''' Validates the inputs and builds a list of .mdf files. For each file it runs CREATE DATABASE
    ''' ... FOR ATTACH on one connection to master and appends status text to that file's log row.
    ''' iBlad 1 marks a failed attach and 2 marks a mapping warning.
    ''' </summary>
    Private Sub bt_db_attach_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_db_attach.Click
        Dim nSQLBaza As String, sFQuery As String, sLdf As String

        Dim DtRow As System.Data.DataRow
        Dim tablicaPlikow() As String

        Dim iId As Integer, iCnt As Integer
        Dim sqlConn As SqlClient.SqlConnection

        Dim IsInsCrystal As Boolean = False
        ' Re-entry guard: while another operation holds the shared flag, the click is ignored.
        If WTrakcieOperacji Then
            Exit Sub
        End If
        If Not bZalogowanoSQL Then
            TipShowUni(bt_db_attach, ToolTip1, "Nie zalogowano do SQLa", True, 1.5D)
            Exit Sub
        End If
        ' In batch mode DataFilePathBox holds a folder rather than a file, and each .mdf in it
        ' becomes a database named after the file.
        If BatchModeCheckBox.Checked Then
            If Not bWersjaPlus Then
                TipShowUni(DataFilePathBox, ToolTip1, "Opcja wymaga CynoZa PLUS", True, 1.5D)
                Exit Sub
            End If

            Try
                If Not Directory.Exists(DataFilePathBox.Text) Then
                    TipShowUni(DataFilePathBox, ToolTip1, "Brak katalogu z plikami baz danych", True, 1.5D)
                    Exit Sub
                End If
            Catch ex As Exception
                TipShowUni(DataFilePathBox, ToolTip1, "Bład sprawdzania katalogu z plikami baz danych", True, 1.5D)
                Exit Sub
            End Try
            Try
                ' TopDirectoryOnly means subfolders are not scanned; an empty result returns
                ' before any connection is opened.
                tablicaPlikow = Directory.GetFiles(DataFilePathBox.Text, "*.mdf", SearchOption.TopDirectoryOnly)
                If tablicaPlikow.Length = 0 Then
                    TipShowUni(DataFilePathBox, ToolTip1, "Brak plików *.mdf do odtworzenia backupu", True, 1.5D)
                    Exit Sub
                End If
            Catch ex As Exception
                blad("Bład przeszukania katalogu " & DataFilePathBox.Text, ex, Nothing, Nothing)
                Exit Sub
            End Try
        Else

            ' Single mode needs a database name plus existing data and log paths; File.Exists only
            ' checks that the paths exist, not what the files contain.
            If String.IsNullOrEmpty(tx_db_nazwa_bazy.Text.Trim) Then
                TipShowUni(tx_db_nazwa_bazy, ToolTip1, "Brak nazwy bazy", True, 1.5D)
                Exit Sub
            End If

            Try
                If String.IsNullOrEmpty(DataFilePathBox.Text.Trim) OrElse Not File.Exists(DataFilePathBox.Text) Then
                    tipshowtbc(DataFilePathBox, "Brak pliku", True)
                    Exit Sub
                End If

                If String.IsNullOrEmpty(LogFilePathBox.Text.Trim) OrElse Not File.Exists(LogFilePathBox.Text) Then
                    tipshowtbc(LogFilePathBox, "Brak pliku", True)
                    Exit Sub
                End If
            Catch ex As Exception
                TipShowUni(DataFilePathBox, ToolTip1, "Błąd sprawdzania pliku do odtworzenia", True, 1.5D)
                Exit Sub
            End Try
            ' The single file is wrapped in an array so that both modes share the loop below.
            tablicaPlikow = {DataFilePathBox.Text}

        End If

        ' Rebinds the log grid to the freshly cleared result table before any rows are appended.
        DVgrid_log.ContextMenuStrip = CMnuBazySQL
        DVgrid_log.DataSource = Nothing
        DVgrid_log.Columns.Clear()
        DtWynikSQLClear(True)
        DVgrid_log.DataSource = SqlResultTable
        DVUkryjiBladCol()
        DVgrid_log.Refresh()

        ' Lets the cleared grid repaint before the possibly slow connection attempt.
        Application.DoEvents()

        Try
            ' The attach statements run with master as the database context.
            sqlConn = NewSqlConn("master", -1)
        Catch ex As Exception
            WTrakcieOperacji = False
            blad("Bład połączenia z serwerem SQL", ex, Nothing, Nothing)
            Exit Sub
        End Try
        ' The abort flag is cleared and the busy flag set only after a connection exists, so the
        ' early returns above leave the form usable.
        AbortButton.Visible = True
        DBPrzerwijProces = False
        WTrakcieOperacji = True
        Try
            If sqlConn.State <> ConnectionState.Open Then sqlConn.Open()
            IsInsCrystal = CheckInsCrystal(sqlConn)
        Catch ex As Exception
            blad("Bład otwarcia połączenia z SQL", ex, Nothing, Nothing)
            ' If opening fails, the file list is emptied so the loop is skipped and the cleanup
            ' after it still runs.
            ReDim tablicaPlikow(-1)
        End Try

        iCnt = 0
        ' iId holds the total file count, used for the progress value and the "n/total" prefix.
        iId = tablicaPlikow.Length
        For Each plik In tablicaPlikow
            iCnt = iCnt + 1
            ProgressBar.Visible = True
            ' Percent of files started, e.g. file 3 of 8 gives Int(37.5) = 37; the clamp keeps
            ' Value at or below 100.
            ProgressBar.Value = If(Int(iCnt / iId * 100) > 100, 100, Int(iCnt / iId * 100))
            MainStatusStrip.Refresh()
            Application.DoEvents()
            ' Abort is checked before each file starts, so a file already being attached is never
            ' interrupted by this check.
            If DBPrzerwijProces Then
                DtRow = SqlResultTable.NewRow()
                DtRow("Wiadomość") = "PRZERWANO OPERACJĘ"
                SqlResultTable.Rows.Add(DtRow)
                If DVgrid_log.Rows.Count > 0 Then DVgrid_log.CurrentCell = DVgrid_log.Rows(DVgrid_log.Rows.Count - 1).Cells("Wiadomość")
                Exit For
            End If
            If BatchModeCheckBox.Checked Then
                ' Batch mode derives both the name and the log path from the file, e.g.
                ' C:\d\Sales.mdf gives database Sales and log C:\d\Sales_log.ldf.
                nSQLBaza = Path.GetFileNameWithoutExtension(plik)
                sLdf = Path.Combine(Path.GetDirectoryName(plik), nSQLBaza & "_log.ldf")
            Else
                nSQLBaza = tx_db_nazwa_bazy.Text.Trim
                sLdf = LogFilePathBox.Text.Trim
            End If
            DtRow = SqlResultTable.NewRow
            ' The "3/8 " prefix appears only when more than one file is processed.
            DtRow("Wiadomość") = (If(iId > 1, iCnt.ToString & "/" & iId.ToString & " ", "")) & "Plik DB SQLa:  " & plik
            SqlResultTable.Rows.Add(DtRow)
            If DVgrid_log.Rows.Count > 0 Then
                DVgrid_log.CurrentCell = DVgrid_log.Rows(DVgrid_log.Rows.Count - 1).Cells("Wiadomość")
            End If
            DVgrid_log.Refresh()
            Application.DoEvents()

            ' Names of SQL Server system databases are skipped; uppercasing makes the match ignore
            ' case.
            If String.Compare(nSQLBaza.ToUpper, "TEMPDB") = 0 Or
                String.Compare(nSQLBaza.ToUpper, "MSDB") = 0 Or
                String.Compare(nSQLBaza.ToUpper, "MODEL") = 0 Or
                String.Compare(nSQLBaza.ToUpper, "MASTER") = 0 Or
                String.Compare(nSQLBaza.ToUpper, "MSDBDATA") = 0 Then

                DtRow("Wiadomość") += "...Pominięto. Baza systemowa"
            Else
                Try
                    If File.Exists(plik) AndAlso File.Exists(sLdf) Then
                        ' Closing brackets are doubled so a name containing ] stays a single
                        ' bracketed identifier; the file paths are quoted through str2sqlQuot.
                        sFQuery = "CREATE DATABASE [" & nSQLBaza.Replace("]", "]]") & "] ON "

                        sFQuery += "( FILENAME = " & str2sqlQuot(plik, False) & " ),"
                        sFQuery += "( FILENAME = " & str2sqlQuot(sLdf, False) & " ) FOR ATTACH"
                        Dim sFQuery1 As String = "if exists (select name from master.sys.databases sd where name = " &
                                                str2sqlQuot(nSQLBaza, False) &
                                                " and SUSER_SNAME(sd.owner_sid) = SUSER_SNAME() " &
                                                ") EXEC [" & nSQLBaza & "].dbo.sp_changedbowner @loginame=N'" &
                                                If(ch_sqlauth.Checked, System.Environment.MachineName & "\" & System.Environment.UserName.ToString, tx_SqlLogin.Text.Trim) &
                                                "', @map=false"

                        Dim cmd As New SqlClient.SqlCommand
                        With cmd
                            .Connection = sqlConn
                            ' Timeout of 7200 seconds (two hours), since attaching large files can
                            ' take long.
                            .CommandTimeout = 7200
                            .CommandType = System.Data.CommandType.Text
                            .CommandText = sFQuery
                            .ExecuteNonQuery()
                            .Dispose()
                        End With
                        ' Abort is checked again after the attach; the database stays attached,
                        ' but the loop ends before its mapping checks.
                        If DBPrzerwijProces Then
                            DtRow = SqlResultTable.NewRow()
                            DtRow("Wiadomość") = "PRZERWANO OPERACJĘ"
                            SqlResultTable.Rows.Add(DtRow)
                            If DVgrid_log.Rows.Count > 0 Then DVgrid_log.CurrentCell = DVgrid_log.Rows(DVgrid_log.Rows.Count - 1).Cells("Wiadomość")
                            Exit For
                        End If
                        DtRow("Wiadomość") += "....OK"

                        ' The MapowanieInsCrystal result selects the message: 1 jumps to appending
                        ' "OK", -1 falls through to the error text with iBlad 2, and any other
                        ' value skips both messages.
                        Dim WynikMapowania As Integer = MapowanieInsCrystal(sqlConn, nSQLBaza, IsInsCrystal)
                        If WynikMapowania <> -1 Then
                            If WynikMapowania <> 1 Then
                                GoTo exi
                            Else
                                GoTo MapowanieBD
                            End If
                        End If

                        DtRow("Wiadomość") += "....Mapowanie InsCrystal...BŁĄD"
                        ' iBlad is raised to 2 only when it is empty or 0, so an existing higher
                        ' code is kept.
                        If IsDBNull(DtRow("iBlad")) OrElse DtRow("iBlad") = 0 Then DtRow("iBlad") = 2
exi:
                        ' Without this jump, the "other value" path would fall into MapowanieBD
                        ' and wrongly append the OK text.
                        GoTo MapowanieUz    ' trzeba to jumpnąć. inacze na error wchodzi 
MapowanieBD:
                        DtRow("Wiadomość") += "....Mapowanie InsCrystal...OK"
MapowanieUz:
                        ' Joins the names returned by SQLDB_NotLinkedLogin into a list such as "a,
                        ' b", skipping db_sql_gttelemetry_user; any remaining name produces a
                        ' warning of level 2.
                        Dim lmap As String = ""
                        ' mapowanie użytkoników SQL
                        For Each rSqlLogin In SQLDB_NotLinkedLogin(nSQLBaza, sqlConn, True)
                            If String.Compare(rSqlLogin, "db_sql_gttelemetry_user") = 0 Then
                                Continue For
                            End If
                            lmap = lmap & If(String.IsNullOrEmpty(lmap), "", ", ") & rSqlLogin
                        Next
                        If Not String.IsNullOrEmpty(lmap) Then
                            DtRow("Wiadomość") += "....BŁĄD mapowania użytkowników SQL: " & lmap
                            If IsDBNull(DtRow("iBlad")) OrElse DtRow("iBlad") = 0 Then DtRow("iBlad") = 2
                        End If
                    Else
                        ' Both files must exist when the attach is attempted; in batch mode this
                        ' branch catches a missing derived _log.ldf.
                        DtRow("Wiadomość") += "...BŁĄD brak plików"
                        DtRow("iBlad") = 1
                    End If
                Catch ex As Exception
                    ' Any error from this file lands on its own row with level 1, and the loop
                    ' continues with the next file.
                    DtRow("Wiadomość") += ("...BŁĄD " & ex.Message)
                    DtRow("iBlad") = 1
                End Try
            End If
        Next
        AbortButton.Visible = False
        ProgressBar.Visible = False
        Application.DoEvents()
        ' The pools are cleared after closing so the session to master is not kept open in the
        ' pool after the operation.
        sqlConn.Close()
        SqlConnection.ClearPool(sqlConn)
        sqlConn.Dispose()
        DBPrzerwijProces = False
        Button_login()
        grid_sql.Focus()
        SqlConnection.ClearAllPools()
        WTrakcieOperacji = False
        DVGridLogKoloruj()
        ' After a batch run, opc_db_wybor.Zakoncz is called and the batch-mode handler is rerun
        ' with no sender to reapply its UI state.
        If BatchModeCheckBox.Checked Then
            opc_db_wybor.Zakoncz()
            cb_db_zbiorcza_CheckedChanged(Nothing, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' In batch mode this asks for a folder instead of a file. After a file is picked, an empty log
    ''' path and an empty database name are filled from it, e.g. D:\x\Shop.mdf gives
    ''' D:\x\Shop_log.ldf and Shop; values already entered are kept.
    ''' </summary>
    Private Sub bt_mdf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_db_mdf.Click
        If WTrakcieOperacji Then Exit Sub
        If BatchModeCheckBox.Checked Then
            WybierzKatalogTxtBox(DataFilePathBox, "Wybierz katalog plików bazy danych SQLa (*.mdf/*.ldf)", SpecialFolder.MyComputer)
            Exit Sub
        End If

        Dim adb As OpenFileDialog = New OpenFileDialog()

        ' The starting folder is taken from the log path; GetDirectoryName can throw on malformed
        ' text, hence the fallback to C:\.
        If String.IsNullOrEmpty(LogFilePathBox.Text.Trim) Then
            adb.InitialDirectory = "C:\"
        Else
            Try
                adb.InitialDirectory = Path.GetDirectoryName(LogFilePathBox.Text.Trim)
            Catch ex As Exception
                adb.InitialDirectory = "C:\"
            End Try
        End If
        adb.Filter = "Pliki bazy danych mdf (*.mdf)|*.mdf|Wszystkie pliki (*.*)|*.*"
        adb.FilterIndex = 1
        adb.RestoreDirectory = True
        adb.Title = "Wybierz plik bazy danych *.mdf"
        If adb.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            DataFilePathBox.Text = adb.FileName
            If String.IsNullOrEmpty(LogFilePathBox.Text.Trim) Then
                LogFilePathBox.Text = Path.Combine(Path.GetDirectoryName(DataFilePathBox.Text), Path.GetFileNameWithoutExtension(DataFilePathBox.Text) & "_log.ldf")
            End If
            If String.IsNullOrEmpty(tx_db_nazwa_bazy.Text.Trim) Then
                tx_db_nazwa_bazy.Text = Path.GetFileNameWithoutExtension(DataFilePathBox.Text)
            End If
        End If
        adb.Dispose()
    End Sub
    ''' <summary>
    ''' Log file picker that starts in the data file's folder, or in c:\ when that cannot be
    ''' derived.
    ''' </summary>
    Private Sub bt_ldf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_db_ldf.Click
        If WTrakcieOperacji Then Exit Sub
        Dim db As OpenFileDialog = New OpenFileDialog()
        If Not String.IsNullOrEmpty(DataFilePathBox.Text.Trim) Then
            Try
                db.InitialDirectory = Path.GetDirectoryName(DataFilePathBox.Text)
            Catch ex As Exception
                db.InitialDirectory = "c:\"
            End Try
        Else
            db.InitialDirectory = "c:\"
        End If
        db.Filter = "Pliki logu ldf (*.ldf)|*.ldf|Wszystkie pliki (*.*)|*.*"
        db.Title = "Wybierz plik bazy danych *.ldf"
        db.FilterIndex = 1
        db.RestoreDirectory = True
        If db.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            LogFilePathBox.Text = db.FileName
        End If
        db.Dispose()
    End Sub
    ''' <summary>
    ''' The backup box is coloured only in batch mode, where it must name an existing folder; any
    ''' edit hides the info label.
    ''' </summary>
    Private Sub tx_db_backup_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tx_db_backup.TextChanged
        lb_db_bak_info.Visible = False
        If String.IsNullOrEmpty(tx_db_backup.Text) OrElse Not BatchModeCheckBox.Checked Then
            tx_db_backup.BackColor = System.Drawing.Color.White
        Else
            Try
                If Directory.Exists(tx_db_backup.Text) Then
                    tx_db_backup.BackColor = System.Drawing.Color.LightGreen
                Else
                    tx_db_backup.BackColor = System.Drawing.Color.LightPink
                End If
            Catch ex As Exception
                tx_db_backup.BackColor = System.Drawing.Color.White
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Green when the path fits the mode (a folder in batch mode, a file otherwise), pink when it
    ''' does not, and white when the box is empty or the check throws.
    ''' </summary>
    Private Sub tx_db_mdf_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataFilePathBox.TextChanged
        If String.IsNullOrEmpty(DataFilePathBox.Text) Then
            DataFilePathBox.BackColor = System.Drawing.Color.White
        Else
            Try
                If (BatchModeCheckBox.Checked AndAlso Directory.Exists(DataFilePathBox.Text)) OrElse
                        (Not BatchModeCheckBox.Checked AndAlso File.Exists(DataFilePathBox.Text)) Then
                    DataFilePathBox.BackColor = System.Drawing.Color.LightGreen
                Else
                    DataFilePathBox.BackColor = System.Drawing.Color.LightPink
                End If
            Catch ex As Exception
                DataFilePathBox.BackColor = System.Drawing.Color.White
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Same colouring for the log path, which is always a single file whatever the mode.
    ''' </summary>
    Private Sub tx_ldf_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogFilePathBox.TextChanged
        If String.IsNullOrEmpty(LogFilePathBox.Text) Then
            LogFilePathBox.BackColor = System.Drawing.Color.White
        Else
            If File.Exists(LogFilePathBox.Text) Then
                LogFilePathBox.BackColor = System.Drawing.Color.LightGreen
            Else
                LogFilePathBox.BackColor = System.Drawing.Color.LightPink
            End If
        End If
    End Sub
    ''' <summary>
    ''' Asks for confirmation, then asks whether to update statistics after reindexing. Batch mode
    ''' processes every database ticked in opc_db_wybor; otherwise only the database selected in
    ''' cmb_db_SqlBaza is processed.
    ''' </summary>
    Private Sub db_reindex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles db_reindex.Click
        If WTrakcieOperacji Then
            Exit Sub
        End If
        If Not bZalogowanoSQL Then
            tipshowtbc(db_reindex, "Nie zalogowano" & NewLine(1) & "do SQLa", True)
            Exit Sub
        End If
        DVgrid_log.ContextMenuStrip = CMnuBazySQL
        ' Any answer other than No proceeds; Button2 as the default makes No the answer chosen by
        ' Enter.
        If System.Windows.Forms.MessageBox.Show("Opcja poprawia wydajność pracy na bazie danych." & NewLine(1) & "Odbudowa indeksów clusterowanych może zawiesić tabelę." & NewLine(1) & "Wszystkie indeksy wyłączone będą ponownie włączone." & NewLine(1) & ControlChars.NewLine & "Czy chcesz przeprowadzić operację (pamiętaj o archiwizacji danych) ?", "Pytanie", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button2) <> System.Windows.Forms.DialogResult.No Then
            ' bUpStatAft is passed to DB_ReindexStat for each database, so the statistics choice
            ' applies to the whole run.
            Dim bUpStatAft As Boolean = (CynoZa.JR.Utils.GUI.Forms.FlexibleMessageBox.Show("<c>Czy zaktualizować statystyki tabel po wykonaniu reindeksacji ?<cr><cr><c>UWAGA !!!<cr>Operacja jest czasochłonna, natomiast jest <b>ZALECANA i WYMAGANA</b><cr>po reindeksacji jako poprawiająca wydajność bazy danych.", "CynoZa", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes)
            If BatchModeCheckBox.Checked Then
                Dim sNazwaBazy As String
                Dim iCnt As Integer
                ' ZaznaczoneID yields dbid values, which are looked up in bazy to get the database
                ' names.
                Dim iZazn() As Integer = opc_db_wybor.ZaznaczoneID
                Dim iZaznID As Integer = iZazn.Length
                If iZaznID = 0 Then
                    tipshowtbc(db_reindex, "Wybierz bazy" & NewLine(1) & "SQL", True)
                    Exit Sub
                End If
                ' A second warning is shown only in batch mode, and answering No leaves before any
                ' state is changed.
                If MsgBox("Nie jest zalecane przeprowadzanie odbudowy indeksow podczas, gdy ktoś pracuje na bazie danych, z powodu dużego obciążenia serwera SQL." & NewLine(1) & ControlChars.NewLine & "Czy wykonać operację ?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "CynoZa") = MsgBoxResult.No Then Exit Sub
                WTrakcieOperacji = True
                AbortButton.Visible = True
                DBPrzerwijProces = False
                cmb_db_SqlBaza.Enabled = False
                BatchModeLink.Enabled = False
                ProgressBar.Visible = True
                ProgressBar.Value = 0
                Me.Refresh()
                Application.DoEvents()
                DVgrid_log.DataSource = Nothing
                DVgrid_log.Columns.Clear()
                DtWynikSQLClear(True)
                DVgrid_log.DataSource = SqlResultTable
                DVUkryjiBladCol()
                ' The grid rebinding before this loop mirrors the attach handler, so the rows
                ' DB_ReindexStat adds show as they arrive.
                For iCnt = 0 To iZaznID - 1
                    sNazwaBazy = ""
                    ' odczyt nazwy bazy ID
                    For i As Integer = 0 To bazy.Rows.Count - 1
                        ' Linear search over bazy; a dbid with no matching row leaves the name
                        ' empty, which skips DB_ReindexStat for that entry.
                        If bazy.Rows(i)("dbid") = iZazn(iCnt) Then sNazwaBazy = bazy.Rows(i)("name")
                    Next
                    If sNazwaBazy.Trim.Length > 0 Then DB_ReindexStat(sNazwaBazy, bUpStatAft, True)
                    OdswiezDaneBazySQL(sNazwaBazy, False)
                    ' Progress after each database finishes, e.g. 2 of 5 gives 40.
                    ProgressBar.Value = Int((iCnt + 1) / iZaznID * 100)
                    MainStatusStrip.Refresh()
                    Application.DoEvents()
                    ' Abort is checked only after a database is done, never in the middle of its
                    ' reindex.
                    If DBPrzerwijProces Then
                        Dim DtRow As System.Data.DataRow
                        DtRow = SqlResultTable.NewRow()
                        DtRow("Wiadomość") = "PRZERWANO OPERACJĘ"
                        SqlResultTable.Rows.Add(DtRow)
                        If DVgrid_log.Rows.Count > 0 Then DVgrid_log.CurrentCell = DVgrid_log.Rows(DVgrid_log.Rows.Count - 1).Cells("Wiadomość")
                        Exit For
                    End If
                Next
                ProgressBar.Value = 100
                Application.DoEvents()
                ProgressBar.Visible = False
                Application.DoEvents()
            Else
                ' Single mode needs a database selected in the combo box.
                If cmb_db_SqlBaza.SelectedIndex = -1 And Not BatchModeCheckBox.Checked Then
                    tipshowtbc(db_reindex, "Nie jest" & NewLine(1) & "wybrana" & NewLine(1) & "baza SQL", True)
                    Exit Sub
                End If
                WTrakcieOperacji = True
                AbortButton.Visible = True
                DBPrzerwijProces = False
                cmb_db_SqlBaza.Enabled = False
                Dim sNazwaBazy As String = cmb_db_SqlBaza.Text
                DtSQLResClear()
                DVgrid_log.Columns.Clear()
                DtWynikSQLClear(True)
                DVgrid_log.DataSource = Nothing
                ' The third argument is False on this path and True in the batch loop.
                DB_ReindexStat(sNazwaBazy, bUpStatAft, False)
                OdswiezDaneBazySQL(sNazwaBazy, True)
            End If
            ' Shared cleanup for both paths: clears the busy flag, re-enables the controls and
            ' colours the log grid.
            AbortButton.Visible = False
            WTrakcieOperacji = False
            cmb_db_SqlBaza.Enabled = True
            BatchModeLink.Enabled = True
            DVGridLogKoloruj()
            MsgBox("Zrobione...", MsgBoxStyle.Information, "CynoZa")
            ProgressBar.Value = 0
            ProgressBar.Visible = False
            Me.Refresh()
        End If
    End Sub
#End Region
End Class
