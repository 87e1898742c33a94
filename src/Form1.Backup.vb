' Backs up one or more SQL Server databases, either straight to a file the server writes or, in
' the intermediate mode, into a server-side folder from which the file is streamed back over the
' connection to the client path. The click handler builds the list of databases and opens one
' connection to master. In the intermediate mode it writes a bulk-load format file with
' CreateFMTFile before the loop, removes each temporary backup with DeleteBAKFile after copying
' it, and removes the format file with DeleteFMTFile after the loop. Both file helpers run their
' T-SQL through SQLOLEAPExec, which switches on the server options they need and then restores
' them. Status goes into rows of SqlResultTable shown in DVgrid_log. WTrakcieOperacji blocks a
' second start, and DBPrzerwijProces, polled after DoEvents, ends the loop early.
Imports System.Data.Odbc
Imports System.IO
Imports System.Text
Imports System.Drawing.Printing
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.DirectoryServices
Imports System.Text.Encoding
Imports System.Linq
Imports System.Drawing.Design
Imports System.ComponentModel.Design
Imports System.Drawing.Text

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ' uzywana do komunikatów z InfoMessage SQL Connection w trybie przerywania i backupow i restor

    Private Sub bt_backup_Click(sender As Object, e As EventArgs) Handles bt_db_backup.Click
        ' Names of the databases to back up, filled from the multi-select list in batch mode or
        ' from the single combo otherwise; each name is one pass of the backup loop.
        Dim dbNameLst As New List(Of String)

        Dim qStr As String
        Dim dbFileName As String
        Dim dbTempDir As String
        Dim ffrom As String
        Dim fTo As String
        Dim r As DataRow
        Dim iDBCyk As Integer
        Dim iDBCount As Integer
        Dim dbConn As SqlConnection = Nothing
        Dim zbiorczy As Boolean
        Dim UzywajTempDir As Boolean
        Dim TempDirNameCrt As Boolean
        Dim SDA As SqlCommand = Nothing
        Dim SdataReader As SqlDataReader = Nothing
        ' The upper bound is 1024, so the array holds 1025 bytes; the copy loop fills at most the
        ' first 1024 from each row.
        Dim buffer(1024) As Byte
        Dim ln As Long
        Dim TotalBytesCopied As Long
        Dim sCurrentSTLabel As String


        dbTempDir = ""

        ' The status text is saved so it can be put back after an intermediate copy replaces it.
        sCurrentSTLabel = st_label.Text

        ' WTrakcieOperacji is the shared busy flag: while it is set a click does nothing, and the
        ' exits that come after it is set clear it again.
        If Not WTrakcieOperacji Then
            If String.IsNullOrEmpty(tx_db_backup.Text) Then
                TipShowUni(tx_db_backup, ToolTip1, If(BatchModeCheckBox.Checked, "Brak nazwy katalogu do backup", "Brak nazwy pliku backupu"), True, 1.5D)
                Exit Sub
            End If

            ' In batch mode tx_db_backup is a directory and each selected database gets its own
            ' file there; otherwise it is the full backup file name for the one database in the
            ' combo.
            If (BatchModeCheckBox.Checked) Then
                If Not (bWersjaPlus) Then
                    TipShowUni(bt_db_backup, ToolTip1, "Opcja wymaga CynoZa PLUS", True, 1.5D)
                    Exit Sub
                End If

                ' Selected IDs are matched against the DBID column of bazy; an ID with no matching
                ' row adds nothing, and an ID matching several rows adds each of their names.
                For Each mvar In opc_db_wybor.ZaznaczoneID ' Dla wszystkich wybranych booleanów z MenuBox
                    For Each w As DataRow In bazy.Rows
                        If w("DBID") = mvar Then
                            dbNameLst.Add(w("name").ToString.Trim)
                        End If
                    Next
                Next
            Else
                ' Rejects only when nothing is selected and the typed text is blank, so a typed
                ' name that is not in the list is still used.
                If (cmb_db_SqlBaza.SelectedIndex = -1) And String.IsNullOrEmpty(cmb_db_SqlBaza.Text.Trim) Then
                    TipShowUni(bt_db_backup, ToolTip1, "Nie jest wybrana baza SQL", True, 1.5D)
                    Exit Sub
                End If
                dbNameLst.Add(cmb_db_SqlBaza.Text.Trim)
            End If
            UzywajTempDir = False
            ' Mode 2 is the intermediate mode: the server writes the backup into a folder it can
            ' reach, and the client then pulls the bytes over the connection into the target path.
            If (cmbM_sql_backupSposob.WybraneId = 2) Then
                UzywajTempDir = True
            End If

            If (dbNameLst.Count = 0) Then
                TipShowUni(bt_db_backup, ToolTip1, "Nie wybrano baz danych do backupu", True, 1.5D)
                Exit Sub
            End If

            ' Set before the temp-folder check, so the failure path of that check has to clear it.
            WTrakcieOperacji = True
            If (UzywajTempDir) Then
                If String.IsNullOrEmpty(tx_db_nazwa_bazy.Text.Trim) Then
                    ' When tx_db_nazwa_bazy has text it overrides the folder from SQLBackupDir; an
                    ' empty result either way stops before any server work.
                    dbTempDir = SQLBackupDir()
                Else
                    dbTempDir = tx_db_nazwa_bazy.Text
                End If
                If String.IsNullOrEmpty(dbTempDir) Then
                    WTrakcieOperacji = False
                    blad("Brak katalogu tymczasowego", Nothing, Nothing, Nothing)
                    Exit Sub
                End If
                st_label.Visible = True
                st_label.Text = ""
                MainStatusStrip.Refresh()

                Application.DoEvents()
            End If

            ' The log grid is rebound to the cleared SqlResultTable so each database's status row
            ' appears as soon as it is added.
            DVgrid_log.ContextMenuStrip = CMnuBazySQL
            iDBCyk = 0
            iDBCount = dbNameLst.Count
            DVgrid_log.DataSource = Nothing
            DVgrid_log.Columns.Clear()
            DtWynikSQLClear(True)

            DVgrid_log.DataSource = SqlResultTable
            DVUkryjiBladCol()
            DVgrid_log.Refresh()

            Application.DoEvents()


            Try
                ' A single connection to master carries the format file, every BACKUP, the header
                ' read, the bulk copy and all cleanups, so these commands run strictly one after
                ' another.
                dbConn = NewSqlConn("master", -1)
                If UzywajTempDir Then
                    ' The format file has to exist before any OPENROWSET(BULK) read in the loop;
                    ' if it can't be created, the run stops and the connection is closed.
                    TempDirNameCrt = CreateFMTFile(dbConn, dbTempDir)
                    If TempDirNameCrt = False Then
                        WTrakcieOperacji = False
                        blad("Bład tworzenia pośredniego pliku formatowania", Nothing, Nothing, Nothing)
                        If Not dbConn Is Nothing Then
                            'connection in the try statement was not in the catch.
                            Try
                                dbConn.Close()
                                SqlClient.SqlConnection.ClearAllPools()
                            Catch ex As Exception
                            End Try
                        End If
                        Exit Sub
                    End If
                End If
                AddHandler dbConn.InfoMessage, AddressOf conn_InfoMessageRest

                ' With this set, server errors of severity 16 or less arrive through
                ' conn_InfoMessageRest instead of being thrown by ExecuteNonQuery, which is why
                ' DBSqlErrorMsg is checked after each backup.
                dbConn.FireInfoMessageEventOnUserErrors = True
                If dbConn.State <> ConnectionState.Open Then
                    dbConn.Open()
                End If

            Catch ex As Exception
                WTrakcieOperacji = False
                blad("Bład połączenia z serwerem SQL", ex, Nothing, Nothing)
                If Not dbConn Is Nothing Then
                    'connection in the try statement was not in the catch.
                    Try
                        dbConn.Close()
                        SqlClient.SqlConnection.ClearAllPools()
                    Catch ex2 As Exception
                    End Try
                End If
                Exit Sub
            End Try

            AbortButton.Visible = True
            ' DBPrzerwijProces is cleared here and then polled after a DoEvents before each backup
            ' and after each BACKUP statement returns; it is not checked during the statement or
            ' during the file copy.
            DBPrzerwijProces = False

            For Each tbaza In dbNameLst
                zbiorczy = False
                iDBCyk += 1

                If (BatchModeCheckBox.Checked) Then
                    ' If Path.Combine throws, that database gets an error row and the loop moves
                    ' on to the next one.
                    Try
                        dbFileName = Path.Combine(tx_db_backup.Text, tbaza & ".bak")
                    Catch ex As Exception
                        r = SqlResultTable.NewRow()
                        ' With 3 databases the second row starts "2/3 Baza SQLa: name"; with a
                        ' single database the counter prefix is left out.
                        r("Wiadomość") = (If(iDBCount > 1, iDBCyk.ToString & "/" & iDBCount.ToString & " ", "")) + "Baza SQLa: " + tbaza + ("....BŁĄD " + ex.Message)
                        r("iBlad") = 1
                        SqlResultTable.Rows.Add(r)
                        Continue For
                    End Try
                Else
                    dbFileName = tx_db_backup.Text
                End If
                ProgressBar.Visible = True
                ProgressBar.Value = 0

                MainStatusStrip.Refresh()

                Application.DoEvents()
                If DBPrzerwijProces Then
                    r = SqlResultTable.NewRow()
                    r("Wiadomość") = "PRZERWANO OPERACJĘ"
                    SqlResultTable.Rows.Add(r)
                    If DVgrid_log.Rows.Count > 0 Then
                        DVgrid_log.CurrentCell = DVgrid_log.Rows(DVgrid_log.Rows.Count - 1).Cells("Wiadomość")
                    End If
                    Exit For
                End If
                r = SqlResultTable.NewRow()
                r("Wiadomość") = (If(iDBCount > 1, iDBCyk.ToString & "/" & iDBCount.ToString & " ", "")) + "Baza SQLa: " + tbaza
                SqlResultTable.Rows.Add(r)
                If DVgrid_log.Rows.Count > 0 Then
                    DVgrid_log.CurrentCell = DVgrid_log.Rows(DVgrid_log.Rows.Count - 1).Cells("Wiadomość")
                End If
                DVgrid_log.Refresh()
                Application.DoEvents()
                ' tempdb is skipped by name, compared in upper case, and its row gets no error
                ' flag.
                If String.Compare(tbaza.ToUpper, "TEMPDB") = 0 Then
                    r("Wiadomość") = r("Wiadomość") + "...Pominięto. Baza systemowa nie nadająca się do backupu"
                    Continue For

                ElseIf File.Exists(dbFileName) = True Then
                    If System.Windows.Forms.MessageBox.Show("Podany plik backupu istnieje:" + NewLine(1) + dbFileName + NewLine(1) + NewLine(1) + "Czy go nadpisać ?",
                       "Pytanie", MessageBoxButtons.YesNo,
                       MessageBoxIcon.Question,
                       MessageBoxDefaultButton.Button2) = DialogResult.No Then
                        zbiorczy = True
                    Else
                        Try
                            File.Delete(dbFileName)
                        Catch ex As Exception
                            r("Wiadomość") = r("Wiadomość") + "...Błąd kasowania starego pliku backupu"
                            r("iBlad") = 1
                            zbiorczy = True
                        End Try
                    End If
                End If
                If Not zbiorczy Then
                    If UzywajTempDir Then
                        ' Spaces become underscores and a 17-digit timestamp down to the
                        ' millisecond is appended, so "My Db" becomes "My_Db" followed by the
                        ' digits and ".bak", and no two databases or runs share a temporary file.
                        ffrom = Path.Combine(dbTempDir, tbaza.Replace(" ", "_") + DateTime.Now.ToString("yyyyMMddHHmmssfff") + ".bak")
                        st_label.Text = "Backup bazy do pośredniego pliku"
                        MainStatusStrip.Refresh()
                        Application.DoEvents()
                    Else
                        ffrom = dbFileName
                    End If

                    ' Closing brackets are doubled so the name stays one bracketed identifier (a]b
                    ' becomes [a]]b]); COMPRESSION is added only when the box is ticked, NOINIT
                    ' appends rather than overwrites, and STATS = 5 makes the server report
                    ' progress every 5 percent as info messages.
                    qStr = "BACKUP DATABASE [" & tbaza.Replace("]", "]]") & "] TO  DISK = " & str2sqlQuot(ffrom, False) & " WITH NOFORMAT, " & If(ch_db_compress.Checked, "COMPRESSION, ", "") & " NOINIT,  NAME = " + str2sqlQuot(tbaza & "-Full Database Backup", False) + ", SKIP, NOREWIND, NOUNLOAD, STATS = 5"

                    Try
                        ' Reset before each statement so a message left over from the previous
                        ' database is not counted against this one.
                        DBSqlErrorMsg = ""
                        ' A timeout of 7200 seconds gives a single backup up to two hours.
                        DBSqlDA = New SqlCommand With {
                        .Connection = dbConn,
                        .CommandTimeout = 7200,
                        .CommandType = CommandType.Text,
                        .CommandText = qStr
                    }

                        DBSqlDA.ExecuteNonQuery()
                        DBSqlDA.Dispose()

                        DBSqlDA = Nothing

                        ' An abort requested while the statement ran is noticed here; this
                        ' database's temporary file is removed and the loop ends, and the format
                        ' file is left for the cleanup after the loop.
                        If DBPrzerwijProces Then
                            r = SqlResultTable.NewRow()
                            r("Wiadomość") = "PRZERWANO OPERACJĘ"
                            SqlResultTable.Rows.Add(r)
                            If DVgrid_log.Rows.Count > 0 Then
                                DVgrid_log.CurrentCell = DVgrid_log.Rows(DVgrid_log.Rows.Count - 1).Cells("Wiadomość")
                            End If
                            If UzywajTempDir Then
                                DeleteBAKFile(dbConn, ffrom)
                            End If
                            Exit For
                        Else
                            If String.IsNullOrEmpty(DBSqlErrorMsg) Then
                                r("Wiadomość") = r("Wiadomość") + "....OK"
                            Else
                                r("Wiadomość") = r("Wiadomość") + ("....BŁĄD " + DBSqlErrorMsg)
                                r("iBlad") = 1
                            End If
                        End If

                        If UzywajTempDir Then

                            ' przenoszenie pliku z katalogu tymczasowego SQL do docelowego katalogu
                            Dim DestFileStream As FileStream = Nothing
                            Dim DestFileCreated As Boolean = False
                            Dim RozmiarKopii As Long
                            SdataReader = Nothing
                            SDA = Nothing

                            Try
                                RozmiarKopii = -1
                                ' BackupSize from RESTORE HEADERONLY is the progress denominator;
                                ' if it can't be read it stays -1, and the bar then just shows
                                ' 100.
                                If sql_Select_Value(dbConn, True, RozmiarKopii, "restore headeronly from disk = N'" + ffrom.Replace("'", "''") + "'", "BackupSize", Nothing, Nothing, 1500, Nothing) = False Then
                                    RozmiarKopii = -1
                                End If

                                st_label.Text = "Kopiowanie pliku"
                                ProgressBar.Value = 0
                                MainStatusStrip.Refresh()

                                TotalBytesCopied = 0
                                Application.DoEvents()

                                ' CreateNew throws if the target already exists, so the copy never
                                ' overwrites a file; the failure lands in the catch below.
                                DestFileStream = New FileStream(dbFileName, FileMode.CreateNew)

                                ' The format file describes the .bak as rows of one binary column,
                                ' so OPENROWSET(BULK) returns the backup as a sequence of chunks
                                ' that the reader writes out in order.
                                qStr = "SELECT LoadedData from openrowset(bulk N'" & ffrom.Replace("'", "''") & "', FORMATFILE = N'" & Path.Combine(dbTempDir, "CynoZaBackupFMT.fmt").Replace("'", "''") & "') as rs (LoadedData)"

                                SDA = New SqlCommand(qStr, dbConn)
                                SdataReader = SDA.ExecuteReader()

                                Do While SdataReader.Read()
                                    ' Each row is read from offset 0 up to 1024 bytes, and exactly
                                    ' the returned count is written, so a short last chunk is not
                                    ' padded.
                                    ln = SdataReader.GetBytes(0, 0, buffer, 0, 1024)
                                    DestFileStream.Write(buffer, 0, System.Convert.ToInt32(ln))
                                    TotalBytesCopied += ln
                                    ' Example: 5,000,000 of 20,000,000 bytes gives Int(25.0) = 25;
                                    ' a ratio above 1 or an unknown size gives 100, which keeps
                                    ' the value inside the bar's range.
                                    ProgressBar.Value = If(CDbl(TotalBytesCopied) / RozmiarKopii > 1 OrElse RozmiarKopii < 0, 100, Int(CDbl(TotalBytesCopied) / RozmiarKopii * 100))
                                Loop

                            Catch ex As Exception
                                ' Any failure while reading or writing marks the partial target
                                ' for deletion below and records the error on this database's row.
                                DestFileCreated = True
                                r("Wiadomość") = r("Wiadomość") + ("....BŁĄD " + ex.Message)
                                r("iBlad") = 1
                            End Try

                            ' Reader, command and stream are closed in that order, each inside its
                            ' own Try, so one failing close does not stop the others or the
                            ' deletions that follow.
                            Try
                                If Not SdataReader Is Nothing Then
                                    SdataReader.Close()
                                    SdataReader.Dispose()
                                End If
                            Catch ex As Exception

                            End Try

                            Try
                                If Not SDA Is Nothing Then
                                    SDA.Dispose()
                                End If
                            Catch ex As Exception

                            End Try

                            Try
                                If Not DestFileStream Is Nothing Then
                                    DestFileStream.Close()
                                    DestFileStream.Dispose()
                                End If
                            Catch ex As Exception

                            End Try

                            Try
                                ' Only a failed copy removes the target, and the stream has
                                ' already been closed above, so the file is no longer held open.
                                If DestFileCreated Then
                                    File.Delete(dbFileName)
                                End If
                            Catch ex As Exception

                            End Try

                            ' The server-side temporary backup is removed whether or not the copy
                            ' succeeded.
                            DeleteBAKFile(dbConn, ffrom)
                            st_label.Text = sCurrentSTLabel


                        End If

                    Catch ex As Exception
                        ' Exceptions from BACKUP or from setting up the copy end here: the command
                        ' is disposed, the error is appended to this database's row, and the loop
                        ' goes on with the next database.
                        If DBSqlDA IsNot Nothing Then DBSqlDA.Dispose()
                        DBSqlDA = Nothing
                        r("Wiadomość") = r("Wiadomość") + ("....BŁĄD " + ex.Message)
                        r("iBlad") = 1
                    End Try
                Else
                    r("Wiadomość") = r("Wiadomość") + "....BŁĄD Nie skasowano istniejącego pliku backupu"
                    r("iBlad") = 1
                End If
            Next

            ' The format file is removed once, after all databases, including when the loop ended
            ' through an abort.
            If UzywajTempDir Then
                DeleteFMTFile(dbConn, dbTempDir)
            End If

            AbortButton.Visible = False
            ProgressBar.Visible = False
            Application.DoEvents()
            ' The connection is closed, its pool is cleared and the connection is disposed, then
            ' all pools are cleared, so no pooled session to master is left after the run.
            dbConn.Close()
            SqlConnection.ClearPool(dbConn)
            dbConn.Dispose()
            DBPrzerwijProces = False
            grid_sql.Focus()

            SqlConnection.ClearAllPools()
            WTrakcieOperacji = False


            DVGridLogKoloruj()
        End If
    End Sub

    ''' <summary>
    ''' Deletes one file on the server through master.sys.xp_delete_file, passing the full path, the
    ''' extension 'bak' and the current time as the cutoff, and returns whatever sql_Exec reports.
    ''' </summary>
    Private Function DeleteBAKFile(ByVal mcSQL As System.Data.SqlClient.SqlConnection, ByVal PthDir As String) As Boolean
        Dim sSql As String

        ' @FlPth is varchar(255), so the path has to fit in 255 non-Unicode characters; single
        ' quotes in the path are doubled to keep the literal intact.
        sSql = "Declare" & vbTab & "@FlPth  varchar(255) = '" & PthDir.Replace("'", "''") & "';" + NewLine(1)
        sSql += "declare @DeleteDate datetime = getdate(); exec master.sys.xp_delete_file 0, @FlPth, 'bak', @DeleteDate, 0"

        Return sql_Exec(mcSQL, True, sSql, "Błąd skasowania tymczasowego pliku backupu" & PthDir, Nothing, Nothing, 1500)
    End Function

    ''' <summary>
    ''' Reads 'show advanced options' and, if it differs from EnableAdvOptions, sets it and runs
    ''' RECONFIGURE. CurrentValue returns the value found before any change, so a caller can restore
    ''' it. Returns False if the read fails, does not return exactly one row, or the change fails;
    ''' otherwise True.
    ''' </summary>
    Friend Shared Function SQLAdvancedFunctions(ByVal mcSQL As System.Data.SqlClient.SqlConnection, ByVal EnableAdvOptions As Boolean,
                                                ByRef CurrentValue As Boolean) As Boolean

        Dim bSQLres As Boolean = True
        Dim mdt As DataTable = New DataTable
        If (sql_Select(mcSQL, True, mdt, "exec sp_configure @configname='show advanced options'", "Błąd odczytu konfiguracji SQL", Nothing, 1500, Nothing) = False OrElse mdt.Rows.Count <> 1) Then
            Return False
        End If
        ' config_value holds the configured setting, 0 or 1, and CBool maps 1 to True.
        CurrentValue = CBool(mdt.Rows(0)("config_value"))
        If CurrentValue <> EnableAdvOptions Then
            'Nie jest włączona Advanced option, musimy włączyć 
            If (sql_Exec(mcSQL, True, "exec sp_configure @configname='show advanced options',@configvalue=" & If(EnableAdvOptions, "1", "0") & "; RECONFIGURE;",
                         "Błąd konfiguracji SQL Show Advanced options", Nothing, Nothing, 1500) = False) Then

                Return False
            End If
        End If

        Return bSQLres
    End Function


    ''' <summary>
    ''' Runs sSql with 'Ole Automation Procedures' enabled, which the sp_OA calls in the format-file
    ''' helpers need. Because that option is advanced, 'show advanced options' is turned on first.
    ''' Afterwards each option that was 0 is set back to 0, Ole Automation first and advanced
    ''' options last. The return value is sSql's result only.
    ''' </summary>
    Private Function SQLOLEAPExec(ByVal mcSQL As System.Data.SqlClient.SqlConnection, ByVal sSql As String, ByVal info As String) As Boolean
        Dim SQLOAEnable As Integer
        Dim SQLAdvanEnable As Integer
        Dim bSQLres As Boolean
        Dim mdt As DataTable = New DataTable
        If (sql_Select(mcSQL, True, mdt, "exec sp_configure @configname='show advanced options'", "Błąd odczytu konfiguracji SQL", Nothing, 1500, Nothing) = False OrElse mdt.Rows.Count <> 1) Then
            Return False
        End If
        ' Remembered so that only the options this call switched on are switched off again.
        SQLAdvanEnable = CInt(mdt.Rows(0)("config_value"))

        If SQLAdvanEnable = 0 Then
            'Nie jest włączona Advanced option, musimy włączyć 
            If (sql_Exec(mcSQL, True, "exec sp_configure @configname='show advanced options',@configvalue=1; RECONFIGURE;", "Błąd konfiguracji SQL Show Advanced options", Nothing, Nothing, 1500) = False) Then
                Return False
            End If
        End If


        ' Read only after advanced options are on, because sp_configure does not accept this
        ' advanced option otherwise.
        If (sql_Select(mcSQL, True, mdt, "exec sp_configure @configname='Ole Automation Procedures'", "Błąd odczytu konfiguracji SQL OLE AP", Nothing, 1500, Nothing) = False OrElse mdt.Rows.Count <> 1) Then
            Return False
        End If
        SQLOAEnable = CInt(mdt.Rows(0)("config_value"))

        If SQLOAEnable = 0 Then
            'Nie jest włączona reguła Ole Automation Procedures, musi my ją włączyc
            If (sql_Exec(mcSQL, True, "exec sp_configure @configname='Ole Automation Procedures',@configvalue=1; RECONFIGURE", "Błąd konfiguracji SQL OLE AP", Nothing, Nothing, 1500) = False) Then
                ' If enabling fails, advanced options are set back before returning False, so the
                ' failed call leaves that setting as it was found.
                If SQLAdvanEnable = 0 Then
                    'Wyłączamy Advanced options jeżeli musielismy ją włączyć 
                    sql_Exec(mcSQL, True, "exec sp_configure @configname='show advanced options',@configvalue=0; RECONFIGURE;", Nothing, Nothing, Nothing, 1500)
                End If
                Return False
            End If


        End If
        ' info is handed to sql_Exec as the error text shown if the script fails.
        bSQLres = sql_Exec(mcSQL, True, sSql, info, Nothing, Nothing, 1500)


        ' Failures while restoring are not checked and do not change the returned result.
        If SQLOAEnable = 0 Then
            'Reguła Ole Automation Procedures nie była włączona, wyłaczamy ja 
            sql_Exec(mcSQL, True, "exec sp_configure @configname='Ole Automation Procedures',@configvalue=0; RECONFIGURE", "Błąd przywrócenia konfiguracji SQL OLE AP", Nothing, Nothing, 1500)
        End If
        If SQLAdvanEnable = 0 Then

            'Wyłączamy Advanced options jeżeli musielismy ją włączyć 
            sql_Exec(mcSQL, True, "exec sp_configure @configname='show advanced options',@configvalue=0; RECONFIGURE;",
                     "Bład przywrócenia konfiguracji SQL Show Advanced options", Nothing, Nothing, 1500)

        End If


        Return bSQLres

    End Function
    ''' <summary>
    ''' Removes the format file from PthDir by having the server create a Scripting.FileSystemObject
    ''' through sp_OACreate and call its DeleteFile method. Each nonzero HRESULT raises an error
    ''' that jumps to the catch block, which destroys the object if it exists and raises one final
    ''' error.
    ''' </summary>
    Private Function DeleteFMTFile(ByVal mcSQL As System.Data.SqlClient.SqlConnection, ByVal PthDir As String) As Boolean
        Dim sSql As String

        sSql = "Declare" & vbTab & "@FlPth  varchar(255) = '" & Path.Combine(PthDir, "CynoZaBackupFMT.fmt").Replace("'", "''") & "';" + NewLine(1)
        sSql += "declare @hresult int = 0;" + NewLine(1)
        sSql += "declare @flObj int = null;" + NewLine(1)
        sSql += "begin try" + NewLine(1)
        sSql += "  exec @hresult = sp_OACreate 'Scripting.FileSystemObject', @flObj out;" + NewLine(1)
        sSql += "  if @hresult <> 0 raiserror(N'sp_OACreate failed', 16, 1);" + NewLine(1)
        sSql += "  exec @hresult = sp_OAMethod @flObj, 'DeleteFile', NULL, @FlPth;" + NewLine(1)
        sSql += "  if @hresult <> 0   raiserror(N'sp_OAMethod failed', 16, 2);" + NewLine(1)
        sSql += "  exec @hresult = sp_OADestroy @flObj;" + NewLine(1)
        sSql += "  if @hresult <> 0 raiserror(N'sp_OADestroy failed', 16, 5);" + NewLine(1)
        sSql += "  set @flObj =  null;" + NewLine(1)
        sSql += "end try" + NewLine(1)

        sSql += "begin catch" + NewLine(1)
        sSql += vbTab & "if @flObj is not null exec sp_OADestroy @flObj;" + NewLine(1)
        ' Severity 17 is above the limit of 16 that FireInfoMessageEventOnUserErrors turns into
        ' info messages, so this error is thrown to the client even on a connection with that
        ' setting on.
        sSql += vbTab & " raiserror('Nie udało sie skasowac pliku tymczasowego', 17, 1);" + NewLine(1)
        sSql += "end catch" + NewLine(1)

        Return SQLOLEAPExec(mcSQL, sSql, "Błąd kasowania pomocniczego pliku w katalogu SQL Servera. Możliwe, że brak uprawnień do zapisu w katalogu tymczasowym: " & PthDir)
    End Function

    ''' <summary>
    ''' Writes a non-XML bulk-load format file into PthDir through FileSystemObject on the server,
    ''' so the folder must be writable by the SQL Server service, and the path is resolved as the
    ''' server sees it.
    ''' </summary>
    Private Function CreateFMTFile(ByVal mcSQL As System.Data.SqlClient.SqlConnection, ByVal PthDir As String) As Boolean
        Dim sSql As String

        sSql = "Declare" & vbTab & "@FlPth  varchar(255) = '" & Path.Combine(PthDir, "CynoZaBackupFMT.fmt").Replace("'", "''") & "';" + NewLine(1)
        ' The literal spans several lines: format version, field count 1, and one SQLBINARY field
        ' named MyData with prefix length 0, length 512 and an empty terminator, mapped to column
        ' 1; the doubled quotes become "" in the T-SQL text.
        sSql += "Declare" & vbTab & "@txV varchar(800) = '10.0" + NewLine(1)
        sSql += "1" + NewLine(1)
        sSql += "1       SQLBINARY           0       512     """"   1     MyData           """"" + NewLine(1)
        sSql += "'" + NewLine(1)
        sSql += "declare @hresult int = 0;" + NewLine(1)
        sSql += "declare @flObj int = null;" + NewLine(1)
        sSql += "declare @flId int = null;" + NewLine(1)
        sSql += "begin try" + NewLine(1)
        sSql += "  exec @hresult = sp_OACreate 'Scripting.FileSystemObject', @flObj out;" + NewLine(1)
        sSql += "  if @hresult <> 0 raiserror(N'sp_OACreate failed', 16, 1);" + NewLine(1)
        ' Arguments 1 and 0 ask CreateTextFile to overwrite an existing file and to write ASCII,
        ' so a file left from an earlier run is replaced.
        sSql += "  exec @hresult = sp_OAMethod @flObj, 'CreateTextFile', @flId out, @FlPth, 1, 0;" + NewLine(1)
        sSql += "  if @hresult <> 0   raiserror(N'sp_OAMethod failed', 16, 2);" + NewLine(1)
        sSql += "  exec @hresult = sp_OAMethod @flId, 'Write', null, @txV;" + NewLine(1)
        sSql += "  if @hresult <> 0 raiserror(N'sp_OAMethod failed', 16, 3);" + NewLine(1)
        sSql += "  exec @hresult = sp_OADestroy @flId;" + NewLine(1)
        sSql += "  if @hresult <> 0 raiserror(N'sp_OADestroy failed', 16, 4);" + NewLine(1)
        sSql += "  set @flId = null;" + NewLine(1)
        sSql += "  exec @hresult = sp_OADestroy @flObj;" + NewLine(1)
        sSql += "  if @hresult <> 0 raiserror(N'sp_OADestroy failed', 16, 5);" + NewLine(1)
        sSql += "  set @flObj =  null;" + NewLine(1)
        sSql += "end try" + NewLine(1)

        sSql += "begin catch" + NewLine(1)
        ' Objects are destroyed in reverse order of creation, and only the ones still set, because
        ' the try block nulls each after a successful destroy.
        sSql += vbTab & "if @flId is not null exec sp_OADestroy @flId" + NewLine(1)
        sSql += vbTab & "if @flObj is not null exec sp_OADestroy @flObj;" + NewLine(1)
        sSql += vbTab & " raiserror('Nie udało sie stworzyc pliku tymczasowego', 17, 1);" + NewLine(1)
        sSql += "end catch" + NewLine(1)

        Return SQLOLEAPExec(mcSQL, sSql, "Błąd tworzenia pomocniczego pliku w katalogu SQL Servera. Możliwe, że brak uprawnień do zapisu w katalogu tymczasowym: " & PthDir)
    End Function

    ''' <summary>
    ''' Returns StrArrIn with each element of StrArrAppend added at the end in order, growing by one
    ''' slot per element. Array.Resize gives the parameter a new array every time, so the caller's
    ''' array is left unchanged and only the returned array holds the result. An empty StrArrAppend
    ''' returns StrArrIn itself, and a Nothing StrArrAppend throws.
    ''' </summary>
    Private Function AppendStrArray(ByVal StrArrIn() As String, ByVal StrArrAppend() As String) As String()
        Dim i As Integer


        For Each rownan As String In StrArrAppend
            i = StrArrIn.Length
            Array.Resize(StrArrIn, i + 1)

            StrArrIn(i) = rownan
        Next
        Return StrArrIn

    End Function

End Class
