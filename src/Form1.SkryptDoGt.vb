' Runs a chosen SQL script against every subject database ticked in SubjectScripts, and drives the
' selection controls of the print-template copying tab. skrypt_do_gt picks the script source from
' the cmb_skrypt position and splits it into batches. It replaces the ?…? placeholders and runs
' the batches on each database, inside one transaction per database unless a batch asks otherwise.
' A BackgroundWorker collects log output while the loop runs, and the method waits for it before
' returning. The template part loads wy_Wzorzec rows from one source subject into PrintTemplates,
' narrows them with a RowFilter built from five check boxes, and runs a checked list that acts as
' a multi-select drop-down for destination subjects.
Imports CynoZa.Wspolne_RALSAZA
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Math
Imports System.DirectoryServices
Imports System.ComponentModel

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'start  zmienne formy - kopiowanie wzorców
    'koniec  zmienne formy - kopiowanie wzorców


    Private Sub skrypt_do_gt(ByVal oryginalna As Boolean, ByVal SkryptTransakcja As Boolean)
        ' Sciezki holds split batches and, later in the per-database loop, also the dot-separated
        ' parts of a version string.
        Dim Sciezki() As String = {}
        Dim tmptxt1 As String
        ' Refuses to start while the previous run's log worker is still active, because
        ' _cancelState and bgwLogResult would be replaced under it.
        If bgwLogResult_work Then
            tipshowtbc2(bt_dodaj_skrypt, "Trwa inna" & NewLine(1) & "operacja", True)
            Exit Sub
        End If

        'zmnienne pod skrypty SQL
        Dim i As Integer
        Dim ilu As Integer
        Dim wrsSkr As DataRow
        Dim conn As SqlConnection
        Dim tmpwersjagt As Integer
        Dim skrypt As String
        Dim con_command As SqlCommand
        Dim WartoscParametru As String
        Dim bWlasnySkrypt As Boolean
        Dim sSelectLic As String
        Dim sql_transaction As SqlTransaction
        Dim bBlad As Boolean
        Dim bParametrSkip As Boolean
        Dim bIdentSkip As Boolean = False
        Dim InsertIdentLicSRC As String = ""

        '4. Uruchamianie procesu

        If oryginalna Then
            ' The confirmation text is built before validation but shown only after every
            ' precondition below has passed.
            tmptxt1 = "Czy na pewno przyrócić oryginalny skrypt ?" & NewLine(1) & cmb_skrypt.Text
        Else
            tmptxt1 = "Czy na pewno zastosować własny skrypt ?" & NewLine(1) & cmb_skrypt.Text
        End If
        ' The last cmb_skrypt item stands for the hand-written script in SkryptSQLWlasny, and the
        ' second-to-last for the InsIdent update. Any other index is used directly as an index
        ' into SQLSkryptyTabele.tbl_wlasne_skrypty.
        If cmb_skrypt.SelectedIndex = cmb_skrypt.Items.Count - 1 Then
            'wlasny
            If SkryptSQLWlasny.Length = 0 Then
                'Brak skryptu do wykonania
                tipshowtbc2(bt_wlasny_skrypt, "Wprowadź" & NewLine(1) & "skrypt", True)
                Exit Sub
            End If
            ' A hand-written script needs a source subject only if it uses the ?DB_SRC?
            ' placeholder.
            If SkryptSQLWlasny.Contains("?DB_SRC?") Then
                If cmb_pdm8_skrypty.SelectedIndex = -1 Then
                    'Brak wybranego podmiotu źródłowego
                    tipshowtbc2(cmb_pdm8_skrypty, "Wybierz" & NewLine(1) & "podmiot" & NewLine(1) & "zródłowy", True)
                    Exit Sub
                End If
                bWlasnySkrypt = True
            End If
        Else
            ' The InsIdent choice clears SkryptSQLWlasny, so a script typed earlier is lost and
            ' must be entered again.
            If cmb_skrypt.SelectedIndex = cmb_skrypt.Items.Count - 2 Then
                'InsIdent
                bIdentSkip = True
                bWlasnySkrypt = False
                SkryptSQLWlasny = ""
            Else
                ' A stored script whose name contains "||" is treated as cross-database and needs
                ' a source subject, the same as ?DB_SRC? in a hand-written one.
                If SQLSkryptyTabele.tbl_wlasne_skrypty(cmb_skrypt.SelectedIndex).nazwa_skryptu.Contains("||") Then
                    If cmb_pdm8_skrypty.SelectedIndex = -1 Then
                        'Brak wybranego podmiotu źródłowego
                        tipshowtbc2(cmb_pdm8_skrypty, "Wybierz" & NewLine(1) & "podmiot" & NewLine(1) & "zródłowy", True)
                        Exit Sub
                    End If
                    bWlasnySkrypt = True
                Else
                    bWlasnySkrypt = False
                End If
            End If
        End If
        If bWlasnySkrypt Then
            ' The source combo index is used directly as a row index into podmioty, so both must
            ' list the subjects in the same order.
            InsertIdentLicSRC = podmioty.Rows(cmb_pdm8_skrypty.SelectedIndex)("pd_LicEmail")
        End If
        ' DefaultButton2 makes No the default answer, so pressing Enter cancels.
        If MsgBox(tmptxt1, MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Pytanie") = MsgBoxResult.Yes Then
            ' For the InsIdent choice a placeholder text is split only so the marker scan below
            ' has something to read; the real InsIdent work happens in AktualizacjaInsIdent.
            If cmb_skrypt.SelectedIndex = cmb_skrypt.Items.Count - 1 Or bIdentSkip Then
                If bIdentSkip Then
                    SkryptSQLWlasny = "SELCET @@VERSION"
                End If
                ' Batches split on a line that holds only GO, as in the scripts file.
                Sciezki = Skrypty_SQL.PodzielNaPaczki(SkryptSQLWlasny)
            Else
                ' The script is fetched here with version -1 only to scan its batches for markers
                ' before any database is touched. Each database later fetches its own version.
                skrypt = SQLSkryptyTabele.znajdz_wersje_skryptu(oryginalna, -1, SQLSkryptyTabele.tbl_wlasne_skrypty(cmb_skrypt.SelectedIndex).id)
                If skrypt.Trim.Length > 0 Then
                    Sciezki = SQLSkryptyTabele.CzytajSkrpytSQL(skrypt, False)
                End If
            End If
            bParametrSkip = False
            ' Markers are looked for across all batches once. ?PARAMETR? or ?PARAMN? anywhere
            ' means the value is asked for once and reused for every database. ?NOTRANSACTION?
            ' anywhere turns the transaction off for the whole run.
            For Each tmptxt1 In Sciezki
                If tmptxt1.Contains("?PARAMETR?") Then
                    bParametrSkip = True
                End If
                If tmptxt1.Contains("?PARAMN?") Then
                    bParametrSkip = True
                End If
                If tmptxt1.Contains("?NOTRANSACTION?") Then
                    SkryptTransakcja = False
                End If
            Next
            WartoscParametru = ""
            If bParametrSkip Then
                WartoscParametru = InputBox("Podaj wartość parametru do zapytania SQL", "Parametr skryptu SQL")
            End If
            ' _cancelState is cleared first so the wait loop below cannot see the previous run's
            ' state.
            _cancelState = Nothing
            bgwLogResult = New BackgroundWorker()
            bgwLogResult.WorkerSupportsCancellation = True
            bgwLogResult_work = True
            bgwLogResult.RunWorkerAsync()
            ' Blocks the UI thread, polling every 100 ms, until code outside this method has
            ' created _cancelState and set InitOK. Logging and the Przerwij check depend on it.
            Do While _cancelState Is Nothing OrElse Not _cancelState.InitOK
                Threading.Thread.Sleep(100)
            Loop
            If oryginalna Then
                LogResult("Przywracanie oryginalnego skryptu: " & cmb_skrypt.Text & NewLine(1) & vbCrLf)
            Else
                LogResult("Dodawanie skryptu: " & cmb_skrypt.Text & NewLine(1) & vbCrLf)
            End If
            i = 0
            ' If no rows exist the loop body never runs, so the division by ilu below is never
            ' reached with zero.
            ilu = SubjectScripts.Rows.Count
            ProgressBar.Visible = Enabled
            ProgressBar.Value = 0
            Refresh()
            For Each wrsSkr In SubjectScripts.Rows
                ' Progress is taken before i is incremented. With 4 rows the values are 0, 25, 50
                ' and 75, and the final 100 is set after the loop.
                ProgressBar.Value = Int(i / ilu * 100)
                LogProcent(Int(i / ilu * 100))
                ' Przerwij is checked once per row, so cancelling stops only between databases,
                ' never in the middle of one database's batches.
                If _cancelState.Przerwij Then
                    LogResult(vbCrLf & NewLine(1) & "!!! PRZERWANO !!!")
                    Exit For
                End If
                i += 1
                If CBool(wrsSkr("Zaznacz")) Then
                    ' A missing or blank pd_Wersja is treated as "0.0000.00.0000", so the second
                    ' part becomes 0 and the lookup asks for version 0.
                    If IsDBNull(wrsSkr("pd_Wersja")) OrElse String.IsNullOrEmpty(wrsSkr("pd_Wersja").ToString.Trim) Then
                        Sciezki = "0.0000.00.0000".Split(".")
                    Else
                        Sciezki = wrsSkr("pd_Wersja").ToString.Trim.Split(".")
                    End If
                    tmpwersjagt = 0
                    ' Only the second dot-separated part is the version key. For "1.2345.6.0",
                    ' Sciezki(1) is "2345" and tmpwersjagt becomes 2345.
                    If IsNumeric(Sciezki(1)) Then
                        Try
                            tmpwersjagt = Val(Sciezki(1))
                        Catch exc As Exception
                            'zostawiamy 0
                        End Try
                    End If
                    ' Hand-written and InsIdent runs need no per-version script; skrypt gets a
                    ' descriptive text only so the empty check below passes.
                    If cmb_skrypt.SelectedIndex = cmb_skrypt.Items.Count - 1 Or bIdentSkip Then
                        If bIdentSkip Then
                            skrypt = "Aktualizacja identyfikatorów (tabela InsIdent)"
                        Else
                            If SkryptSQLWlasny.TrimEnd.Length > 0 Then
                                skrypt = "Skrypt podany ręcznie"
                            Else
                                skrypt = ""
                            End If
                        End If
                    Else
                        skrypt = SQLSkryptyTabele.znajdz_wersje_skryptu(oryginalna, tmpwersjagt, SQLSkryptyTabele.tbl_wlasne_skrypty(cmb_skrypt.SelectedIndex).id)
                    End If
                    ' An empty result from the version lookup means this database's version has no
                    ' script, and the row is logged and skipped.
                    If String.IsNullOrEmpty(skrypt) Then
                        LogResult("Baza: " & wrsSkr("nazwa_podmiotu").ToString.Trim & " - brak skryptu dla tej wersji GT" & NewLine(1))
                    Else
                        If cmb_skrypt.SelectedIndex = cmb_skrypt.Items.Count - 1 Or bIdentSkip Then
                            'jeżeli wlasny skrypt
                            Sciezki = Skrypty_SQL.PodzielNaPaczki(SkryptSQLWlasny)
                            ' Batches of the hand-written script are trimmed. tmpwersjagt serves
                            ' as the loop counter here.
                            For tmpwersjagt = 0 To Sciezki.Length - 1
                                Sciezki(tmpwersjagt) = Sciezki(tmpwersjagt).Trim
                            Next
                        Else
                            Sciezki = SQLSkryptyTabele.CzytajSkrpytSQL(skrypt, False)
                        End If

                        If Sciezki.Length > 0 Then
                            ' A new connection is made for each database, keyed by that row's
                            ' pd_LicEmail. It is closed and disposed at the end of the row,
                            ' whatever the outcome.
                            conn = NewSqlConn(wrsSkr("pd_LicEmail").ToString.Trim, -1)
                            sql_transaction = Nothing
                            Try
                                If Not conn.State = ConnectionState.Open Then
                                    conn.Open()
                                End If
                                ' sSelectLic keeps the destination key for the ?DB_DST?
                                ' replacement in every batch.
                                sSelectLic = wrsSkr("pd_LicEmail").ToString.Trim
                                If bIdentSkip Then
                                    ProgressBar.Visible = True
                                    MainStatusStrip.Refresh()
                                    Application.DoEvents()
                                    ' AktualizacjaInsIdent returns True on success, so bBlad
                                    ' becomes True only when it reports failure. The outer Catch
                                    ' covers any exception it throws.
                                    bBlad = Not AktualizacjaInsIdent(conn, Nothing, "", Nothing)
                                    If bBlad Then
                                        LogResult("Baza: " & wrsSkr("nazwa_podmiotu").ToString.Trim & " - Błąd " & NewLine(1))
                                    End If
                                    ProgressBar.Visible = False
                                    MainStatusStrip.Refresh()
                                    Application.DoEvents()
                                Else
                                    ' A single command object is reused for all batches, so each
                                    ' batch shares the connection and the optional transaction.
                                    con_command = New SqlCommand
                                    con_command.Connection = conn
                                    If SkryptTransakcja Then
                                        sql_transaction = conn.BeginTransaction()
                                    Else
                                        sql_transaction = Nothing
                                    End If
                                    bBlad = False
                                    For Each skrypt In Sciezki
                                        ' Skips blank batches and, once an error has been flagged,
                                        ' every later batch.
                                        If Not (Not (String.IsNullOrEmpty(skrypt.Trim)) And Not bBlad) Then
                                            Continue For
                                        End If
                                        ' A value not requested during the pre-scan is asked for
                                        ' at the first batch that uses a parameter marker. After
                                        ' that it is reused for the remaining batches and
                                        ' databases.
                                        If bParametrSkip = False Then
                                            If skrypt.Contains("?PARAMETR?") Or skrypt.Contains("?PARAMN?") Then
                                                WartoscParametru = InputBox("Podaj wartość parametru do zapytania SQL", "Parametr skryptu SQL")
                                                bParametrSkip = True
                                            End If
                                        End If
                                        ' ?PARAMETR? receives the value passed through
                                        ' str2sqlQuot, while ?PARAMN? receives it unchanged.
                                        If bParametrSkip Then skrypt = skrypt.Replace("?PARAMETR?", str2sqlQuot(WartoscParametru, False))
                                        If bParametrSkip Then skrypt = skrypt.Replace("?PARAMN?", WartoscParametru)
                                        If bWlasnySkrypt Then
                                            skrypt = skrypt.Replace("?DB_SRC?", InsertIdentLicSRC)
                                        End If
                                        ' ?DB_DST? is replaced after ?DB_SRC?, and the batch is
                                        ' trimmed before the PRINT test.
                                        skrypt = skrypt.Trim.Replace("?DB_DST?", sSelectLic)

                                        ' A batch starting with PRINT is also shown to the user.
                                        ' The prefix, an N' or ' opening and a closing ' are
                                        ' stripped, and ?vbCrLf? becomes a line break. PRINT
                                        ' N'?PYTANIE?Go on' thus shows "Go on" as a Yes/No
                                        ' question. The batch itself is still executed below.
                                        If skrypt.Trim.Length > 5 AndAlso Strings.Left(skrypt.Trim, 5).ToUpper = "PRINT" Then
                                            'gdy informacja zamiast skryptu
                                            tmptxt1 = skrypt.Trim.Substring(5).Trim.Replace("?vbCrLf?", vbCrLf)
                                            If tmptxt1.Length >= 2 AndAlso Strings.Left(tmptxt1, 2) = "N'" Then
                                                tmptxt1 = tmptxt1.Substring(2)
                                            End If
                                            If tmptxt1.Length >= 1 AndAlso Strings.Left(tmptxt1, 1) = "'" Then
                                                tmptxt1 = tmptxt1.Substring(1)
                                            End If
                                            If tmptxt1.Length >= 1 AndAlso Strings.Right(tmptxt1, 1) = "'" Then
                                                tmptxt1 = Strings.Left(tmptxt1, tmptxt1.Length - 1)
                                            End If
                                            'PYTANIE
                                            If tmptxt1.Length >= 9 AndAlso Strings.Left(tmptxt1, 9).ToUpper = "?PYTANIE?" Then
                                                tmptxt1 = tmptxt1.Substring(9) & Wspolne_RALSAZA.NewLine(1) & vbCrLf & "Czy kontynuować wykonanie skryptu ?"
                                                If MsgBox(tmptxt1, MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, "Pytanie do bazy: " + wrsSkr("Nazwa_podmiotu")) = MsgBoxResult.No Then
                                                    Exit For
                                                End If
                                            Else
                                                MsgBox(tmptxt1, MsgBoxStyle.Information, "Informacja do bazy: " + wrsSkr("Nazwa_podmiotu"))
                                            End If
                                        End If

                                        Try
                                            con_command.CommandText = skrypt
                                            ' The timeout is 360 seconds per batch.
                                            con_command.CommandTimeout = 360
                                            ' The transaction is attached only if one was begun.
                                            ' With ?NOTRANSACTION?, each batch commits on its own
                                            ' as it runs.
                                            If SkryptTransakcja Then
                                                If Not sql_transaction Is Nothing Then
                                                    con_command.Transaction = sql_transaction
                                                End If
                                            End If
                                            con_command.CommandType = CommandType.Text
                                            con_command.ExecuteNonQuery()
                                        Catch exc As Exception
                                            LogResult("Baza: " & wrsSkr("nazwa_podmiotu").ToString.Trim & " - Błąd: " & exc.Message & NewLine(1))
                                            ' The first failing batch rolls back everything done
                                            ' on this database and stops its remaining batches.
                                            ' Other databases still run.
                                            If SkryptTransakcja Then
                                                If Not sql_transaction Is Nothing Then
                                                    sql_transaction.Rollback()
                                                End If
                                            End If
                                            bBlad = True
                                            Exit For
                                        End Try

                                    Next
                                    con_command.Dispose()
                                End If
                            Catch exc As Exception
                                ' This Catch handles failures to open the connection and any
                                ' exception from the InsIdent update. It leaves sql_transaction
                                ' uncommitted because bBlad is set.
                                LogResult("Baza: " & wrsSkr("nazwa_podmiotu").ToString.Trim & " - Błąd otwarcia bazy: " & exc.Message & NewLine(1))
                                bBlad = True
                            End Try
                            ' Commit happens only if no batch failed. A commit failure is logged
                            ' per database and does not stop the loop.
                            If bBlad = False Then
                                Try
                                    If SkryptTransakcja Then
                                        If Not sql_transaction Is Nothing Then
                                            sql_transaction.Commit()
                                        End If
                                    End If
                                    LogResult("Baza: " & wrsSkr("nazwa_podmiotu").ToString.Trim & " - Zrobione" & NewLine(1))
                                Catch exc As Exception
                                    LogResult("Baza: " & wrsSkr("nazwa_podmiotu").ToString.Trim & " - Błąd: " & exc.Message & NewLine(1))
                                End Try
                            End If
                            conn.Close()
                            conn.Dispose()
                        Else
                            ' The version lookup named a script, but reading it produced no
                            ' batches.
                            blad("Brak skryptu pomimo jego deklaracji dla wersji GT: " & tmpwersjagt.ToString & NewLine(1) & "Nazwa skryptu:" & skrypt, Nothing, Nothing, Nothing)
                        End If

                    End If

                End If

            Next
            ProgressBar.Value = 100
            ProgressBar.Visible = False
            LogPrzyciski()
            i = 0
            ' Waits for the log worker to end, sleeping 500 ms at a time and pumping messages
            ' about every 2 seconds, so the form stays partly responsive.
            Do While bgwLogResult_work
                Threading.Thread.Sleep(500)
                i += 1
                If i = 4 Then
                    Application.DoEvents()
                    i = 0
                End If
            Loop
            Activate()
            grid_sql_wlasne.Focus()
            ' Pooled connections opened for every database are released once the run is over.
            SqlConnection.ClearAllPools()
        End If
    End Sub

    '---------------------- Kopiowanie wzorców w tabeli wy_Wzorzec ------------------------------

    Private Sub grid_wz_cp_DblClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grid_wz_cp.CellMouseDoubleClick
        ' Column 4 is the Zaznacz flag, from the column order in the SELECT below. A double-click
        ' on any later column and a single click on column 4 both change the selection, and only
        ' for rows that have a wzw_id.
        If e.RowIndex >= 0 AndAlso e.ColumnIndex > 4 Then
            If Not IsDBNull(grid_wz_cp.Rows(e.RowIndex).Cells("wzw_id").Value) Then
                dgv_UstawWybrane(grid_wz_cp, "wzw_id", "Zaznacz", True, True)
            End If
        End If
    End Sub

    Private Sub grid_wz_cp_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grid_wz_cp.CellMouseClick
        If e.RowIndex >= 0 AndAlso e.ColumnIndex = 4 Then
            If Not IsDBNull(grid_wz_cp.Rows(e.RowIndex).Cells("wzw_id").Value) Then
                dgv_UstawWybrane(grid_wz_cp, "wzw_id", "Zaznacz", True, True)
            End If
        End If
    End Sub

    Private Sub grid_wz_cp_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grid_wz_cp.KeyDown
        ' The Space key changes the selection the same way as a click, using wzw_id as the key and
        ' Zaznacz as the flag.
        If e.KeyCode = Keys.Space Then
            dgv_UstawWybrane(grid_wz_cp, "wzw_id", "Zaznacz", True, True)
        End If
    End Sub


    Private Sub refresh_wzorce_kopiowanie_wzorcow()
        Dim selsql As String
        Dim tmpDR As DataRow
        Dim tmpConnDst As SqlClient.SqlConnection

        ' Zaznacz is returned as a bit 0 column, so every template starts unticked. wzw_Zrodlo
        ' values 1, 2 and 3 map to display names, and any other value gives NULL. Only rows with
        ' wzw_Typ below 1000 are read.
        selsql = "SELECT wzw_id, wzw_Zrodlo, wzw_Typ, wzw_TypPliku, cast (0 as bit) as Zaznacz, wtp_Nazwa, wzw_Nazwa, " & _
                 "CASE WHEN wzw_zrodlo=1 THEN 'Standardowy' WHEN wzw_zrodlo=2 THEN 'Własny' WHEN wzw_zrodlo=3 THEN 'Zewnętrzny' END as wzw_wzorzec, " & _
                 "CASE WHEN wzw_TypPliku=0 THEN 'Graficzny' ELSE 'Tekstowy' END as wzw_tekstowy " & _
                 " FROM dbo.wy_Wzorzec INNER JOIN wy_Typ ON wtp_Id=wzw_Typ WHERE wzw_Typ<1000 ORDER BY wzw_Typ, wtp_Nazwa"

        ' Nothing is loaded until the user is logged in and a source subject is chosen. The grid
        ' is cleared only after this check.
        If Not bZalogowano Or _templateSourceComboBox.SelectedIndex = -1 Then Exit Sub
        grid_wz_cp.DataSource = Nothing
        grid_wz_cp.Columns.Clear()
        grid_wz_cp.Rows.Clear()
        ' The source combo index is used directly as a row index into podmioty.
        tmpDR = podmioty.Rows(_templateSourceComboBox.SelectedIndex)

        tmpConnDst = NewSqlConn(tmpDR("pd_licEmail").ToString.Trim, -1)

        Try
            If Not tmpConnDst.State = ConnectionState.Open Then
                tmpConnDst.Open()
            End If

            ' The old filter and schema are cleared so sql_Select can fill PrintTemplates with the
            ' new columns.
            PrintTemplates.DefaultView.RowFilter = ""
            PrintTemplates.Rows.Clear()
            PrintTemplates.Columns.Clear()
            PrintTemplates.Clear()
            'odczyt tabeli wzorców
            If Wspolne_RALSAZA.sql_Select(tmpConnDst, True, PrintTemplates, selsql, "Błąd odczytu wzorców wydruku", Nothing, 1500, Nothing) Then
                grid_wz_cp.DataSource = PrintTemplates
                ' The key, source, file-type and type columns stay in the table for filtering and
                ' selection but are hidden from view.
                grid_wz_cp.Columns("wzw_id").Visible = False
                grid_wz_cp.Columns("wzw_Zrodlo").Visible = False
                grid_wz_cp.Columns("wzw_TypPliku").Visible = False
                grid_wz_cp.Columns("wzw_Typ").Visible = False
                grid_wz_cp.Columns("Zaznacz").HeaderText = "Zaznacz"
                grid_wz_cp.Columns("Zaznacz").Resizable = DataGridViewTriState.NotSet
                grid_wz_cp.Columns("Zaznacz").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                grid_wz_cp.Columns("Zaznacz").Width = 55
                grid_wz_cp.Columns("Zaznacz").HeaderText = "Wybierz"
                'Typ
                grid_wz_cp.Columns("wtp_Nazwa").HeaderText = "Typ wzorca"
                grid_wz_cp.Columns("wtp_Nazwa").FillWeight = 100
                'Nazwa wzorca w bazie
                grid_wz_cp.Columns("wzw_Nazwa").HeaderText = "Nazwa wzorca"
                grid_wz_cp.Columns("wzw_Nazwa").FillWeight = 150
                grid_wz_cp.Columns("wzw_wzorzec").HeaderText = "Źrodło"
                grid_wz_cp.Columns("wzw_wzorzec").Resizable = DataGridViewTriState.NotSet
                grid_wz_cp.Columns("wzw_wzorzec").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                grid_wz_cp.Columns("wzw_wzorzec").Width = 77
                grid_wz_cp.Columns("wzw_tekstowy").HeaderText = "Rodzaj"
                grid_wz_cp.Columns("wzw_tekstowy").Resizable = DataGridViewTriState.NotSet
                grid_wz_cp.Columns("wzw_tekstowy").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                grid_wz_cp.Columns("wzw_tekstowy").Width = 65
                ' The filter is applied again on every load, because the data source has just been
                ' replaced.
                wzwrcp_ustaw_filtr()
            End If
        Finally
            If tmpConnDst IsNot Nothing Then
                tmpConnDst.Close()
                tmpConnDst.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Builds one RowFilter from two IN lists. With both kinds ticked and only standard templates
    ''' ticked, it becomes "wzw_TypPliku IN (0,1) AND wzw_Zrodlo IN (1)". If a group has no box
    ''' ticked, that part becomes 1=0 and no rows are shown.
    ''' </summary>
    Private Sub wzwrcp_ustaw_filtr()
        Dim tmptxt1, tmptxt2 As String
        tmptxt1 = ""
        tmptxt2 = ""

        ' When no rows are loaded, the existing filter is left as it is.
        If bZalogowano And PrintTemplates.Rows.Count > 0 Then
            If ch_CpWz_graficzne.CheckState = CheckState.Checked Then
                tmptxt1 = "wzw_TypPliku IN (0"
            End If
            If ch_CpWz_tekstowe.CheckState = CheckState.Checked Then
                tmptxt1 = tmptxt1 & If(tmptxt1.Length > 0, ",1", "wzw_TypPliku IN (1")
            End If
            If tmptxt1.Length > 0 Then
                tmptxt1 = tmptxt1 & ")"
            Else
                tmptxt1 = "1=0"
            End If

            If _standardTemplateCheckBox.CheckState = CheckState.Checked Then
                tmptxt2 = "wzw_Zrodlo IN (1"
            End If
            If ch_CpWz_wlasne.CheckState = CheckState.Checked Then
                tmptxt2 = tmptxt2 & If(tmptxt2.Length > 0, ",2", "wzw_Zrodlo IN (2")
            End If
            If _externalTemplateCheckBox.CheckState = CheckState.Checked Then
                tmptxt2 = tmptxt2 & If(tmptxt2.Length > 0, ",3", "wzw_Zrodlo IN (3")
            End If
            If tmptxt2.Length > 0 Then
                tmptxt2 = tmptxt2 & ")"
            Else
                tmptxt2 = "1=0"
            End If

            PrintTemplates.DefaultView.RowFilter = tmptxt1 & " AND " & tmptxt2
        End If
    End Sub

    Private Sub cb_wz_graficzne_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ch_CpWz_graficzne.CheckedChanged
        wzwrcp_ustaw_filtr()
    End Sub

    Private Sub cb_wz_tekstowe_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ch_CpWz_tekstowe.CheckedChanged
        wzwrcp_ustaw_filtr()
    End Sub

    Private Sub cb_wz_std_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _standardTemplateCheckBox.CheckedChanged
        wzwrcp_ustaw_filtr()
    End Sub

    Private Sub cb_wz_wlasne_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ch_CpWz_wlasne.CheckedChanged
        wzwrcp_ustaw_filtr()
    End Sub

    Private Sub cb_wz_zewnetrzne_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _externalTemplateCheckBox.CheckedChanged
        wzwrcp_ustaw_filtr()
    End Sub

    ''' <summary>
    ''' Changing the source subject reloads the templates, and the filter is then reapplied to the
    ''' reloaded table.
    ''' </summary>
    Private Sub cmb_pdm_wzorce_src_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _templateSourceComboBox.SelectedIndexChanged
        refresh_wzorce_kopiowanie_wzorcow()
        wzwrcp_ustaw_filtr()
    End Sub

    ''' <summary>
    ''' The checked list and the text box act as one drop-down. The list hides when focus leaves it,
    ''' unless the focus moved to the text box, and the selected-subjects counter is refreshed
    ''' either way.
    ''' </summary>
    Private Sub cmb_pdm_wzorce_dst_list_lostfocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_CpWz_pdm_dst_list.LostFocus
        aktualizuj_ilosc_podmiotow()
        If Not cmb_CpWz_pdm_dst_txt.Focused Then
            cmb_CpWz_pdm_dst_list.Visible = False
        End If
    End Sub

    Private Sub cmb_pdm_wzorce_dst_txt_lostfocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_CpWz_pdm_dst_txt.LostFocus
        aktualizuj_ilosc_podmiotow()
        If Not cmb_CpWz_pdm_dst_list.Focused Then
            cmb_CpWz_pdm_dst_list.Visible = False
        End If
    End Sub

    Private Sub cmb_pdm_wzorce_dst_txt_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmb_CpWz_pdm_dst_txt.KeyDown
        ' Alt+Down opens the list as a drop-down would.
        If e.KeyCode = Keys.Down And e.Alt Then
            cmb_CpWz_pdm_dst_list.Visible = True
            cmb_CpWz_pdm_dst_list.Focus()
            aktualizuj_ilosc_podmiotow()
        End If
    End Sub

    ''' <summary>
    ''' Clicking the image toggles the list. Opening it clears the counter text until the list is
    ''' closed again.
    ''' </summary>
    Private Sub cmb_pdm_wzorce_dst_image_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_CpWz_pdm_dst_image.Click
        aktualizuj_ilosc_podmiotow()
        If cmb_CpWz_pdm_dst_list.Visible Then
            cmb_CpWz_pdm_dst_list.Visible = False
            cmb_CpWz_pdm_dst_txt.Focus()
        Else
            cmb_CpWz_pdm_dst_list.Visible = True
            cmb_CpWz_pdm_dst_list.Focus()
            cmb_CpWz_pdm_dst_txt.Text = ""
        End If
    End Sub

    Private Sub TabWzorceKopiowanie_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabWzorceKopiowanie.Click
        If cmb_CpWz_pdm_dst_list.Visible Then
            cmb_CpWz_pdm_dst_list.Visible = False
            cmb_CpWz_pdm_dst_txt.Focus()
            aktualizuj_ilosc_podmiotow()
        End If
    End Sub

    Private Sub cmb_pdm_wzorce_dst_list_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmb_CpWz_pdm_dst_list.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Escape Then
            cmb_CpWz_pdm_dst_list.Visible = False
            cmb_CpWz_pdm_dst_txt.Focus()
            aktualizuj_ilosc_podmiotow()
        End If
    End Sub

    ''' <summary>
    ''' CheckedItems never includes the last two command items, because the ItemCheck handler blocks
    ''' them. The count is therefore the number of real subjects chosen.
    ''' </summary>
    Private Sub aktualizuj_ilosc_podmiotow()
        cmb_CpWz_pdm_dst_txt.Text = "Wybrano podmiotów: " & cmb_CpWz_pdm_dst_list.CheckedItems.Count.ToString
    End Sub

    Private Sub cmb_pdm_wzorce_dst_list_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_CpWz_pdm_dst_list.SelectedIndexChanged
        If bZalogowano And cmb_CpWz_pdm_dst_list.SelectedIndex >= 0 Then
            ' The second-to-last item acts as "select all". It ticks every subject, and the
            ' ItemCheck handler keeps itself from ticking; the last two items are then explicitly
            ' unticked.
            If cmb_CpWz_pdm_dst_list.SelectedIndex = cmb_CpWz_pdm_dst_list.Items.Count - 2 Then
                For i As Integer = 0 To cmb_CpWz_pdm_dst_list.Items.Count - 2
                    cmb_CpWz_pdm_dst_list.SetItemChecked(i, True)
                Next
                For i As Integer = cmb_CpWz_pdm_dst_list.Items.Count - 2 To cmb_CpWz_pdm_dst_list.Items.Count - 1
                    cmb_CpWz_pdm_dst_list.SetItemChecked(i, False)
                Next
            End If
            ' The last item acts as "clear all" and unticks every entry.
            If cmb_CpWz_pdm_dst_list.SelectedIndex = cmb_CpWz_pdm_dst_list.Items.Count - 1 Then
                For i As Integer = 0 To cmb_CpWz_pdm_dst_list.Items.Count - 1
                    cmb_CpWz_pdm_dst_list.SetItemChecked(i, False)
                Next
            End If
        End If
    End Sub

    Private Sub cmb_pdm_wzorce_dst_list_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles cmb_CpWz_pdm_dst_list.ItemCheck
        ' The last two items are commands, not subjects, so any attempt to tick them is turned
        ' back to Unchecked before it takes effect.
        If (e.Index >= cmb_CpWz_pdm_dst_list.Items.Count - 2 And e.Index <= cmb_CpWz_pdm_dst_list.Items.Count - 1) And e.NewValue = CheckState.Checked Then
            e.NewValue = CheckState.Unchecked
        End If
    End Sub

    Private Sub cmb_pdm_wzorce_dst_txt_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmb_CpWz_pdm_dst_txt.MouseClick
        ' A left click on the text box toggles the list. The form and the list are repainted so
        ' the list appears or disappears at once.
        If e.Button = MouseButtons.Left Then
            If cmb_CpWz_pdm_dst_list.Visible Then
                cmb_CpWz_pdm_dst_list.Visible = False
                Refresh()
                cmb_CpWz_pdm_dst_list.Refresh()
                cmb_CpWz_pdm_dst_txt.Focus()
            Else
                cmb_CpWz_pdm_dst_list.Visible = True
                cmb_CpWz_pdm_dst_list.Focus()
                Refresh()
                cmb_CpWz_pdm_dst_list.Refresh()
            End If
        End If
    End Sub

    '---------------------- Koniec Kopiowanie wzorców w tabeli wy_Wzorzec ------------------------------


End Class
