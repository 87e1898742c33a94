Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' Hasło główne serwisu: znak NUL, którego nie da się wpisać w pole tekstowe.
    Public Master_Haslo_Serwis As String = vbNullChar
    ''' <summary>
    ''' Set to the date on which this form instance is created; unlike the password above, it has no
    ''' special starting value.
    ''' </summary>
    Public Data_Waznosci_Hasla As Date = Date.Today

#Region "Okno logu i gridy wyników"
    ' Okno result żyje w wątku bgwLogResult, więc wpisy idą przez Invoke.
    Friend Sub LogResult(Opis As String)
        ' Control.Invoke is synchronous, so the caller waits until DodajTekst has run on the
        ' window's thread, and Invoke throws if that window's handle has not been created yet.
        _cancelState.Invoke(New DelegateSetLog(AddressOf _cancelState.DodajTekst), Opis)
    End Sub

    Friend Sub LogResultRTF(Opis As String)
        ' Every call from here passes False as the second argument of DodajTekstRTF.
        _cancelState.Invoke(New DelegateSetLogRTF(AddressOf _cancelState.DodajTekstRTF), Opis, False)
    End Sub

    Friend Sub LogProcent(Procent As Integer)
        ' The lambda runs on the window's thread, so pg1 is only touched there and never from the
        ' caller's thread.
        _cancelState.Invoke(New DelegateSetProcent(Sub(p) _cancelState.pg1.Value = p), Procent)
    End Sub

    Friend Sub LogPrzyciski()
        _cancelState.Invoke(New DelegateSetPrzyciski(AddressOf _cancelState.PokazPrzyciski))
    End Sub

    ''' <summary>
    ''' Rows are removed before columns; with ZKolumnami the two columns that DodajWierszWyniku and
    ''' conn_InfoMessage write are recreated, and without them those writes would fail on an unknown
    ''' column.
    ''' </summary>
    Friend Sub DtWynikSQLClear(ZKolumnami As Boolean)
        SqlResultTable.Clear()
        SqlResultTable.Columns.Clear()
        If ZKolumnami Then
            SqlResultTable.Columns.Add("Wiadomość", Type.GetType("System.String"))
            SqlResultTable.Columns.Add("iBlad", Type.GetType("System.Int32"))
        End If
    End Sub

    Private Sub DtSQLResClear()
        DtSQLRes.Clear()
        DtSQLRes.Columns.Clear()
    End Sub

    ''' <summary>
    ''' iBlad is set only for errors and stays DBNull otherwise, so a row written with Blad=False
    ''' holds just the message.
    ''' </summary>
    Private Sub DodajWierszWyniku(Wiadomosc As String, Blad As Boolean)
        Dim dr As DataRow = SqlResultTable.NewRow
        dr("Wiadomość") = Wiadomosc
        If Blad Then dr("iBlad") = 1
        SqlResultTable.Rows.Add(dr)
    End Sub

    ''' <summary>
    ''' Wykonuje niepuste sql1..sql3 na połączeniu do BazaPolacz. CzyscLog czyści wyniki i DVgrid_log
    ''' przed wykonaniem. bWierszBazy: wiersz "Baza SQL: ..." z wynikiem w SqlResultTable;
    ''' bBledyDoWyniku: błędy jako wiersze SqlResultTable zamiast komunikatu, wyniki zapytań pomijane
    ''' (tryb zbiorczy); bPrzewin: DVgrid_log na ostatni wiersz; bCzyscPule: ClearAllPools przed
    ''' połączeniem. Poza trybem zbiorczym wyniki zapytań trafiają do SqlResultTable i DVgrid_log.
    ''' Once sql1 has run, sql3 runs also when sql2 fails.
    ''' </summary>
    Friend Function sql_wykonaj_baza(Raport As RodzajRaportowaniaZakonczenia, Blokada As RodzajBlokadyBazy, CzyscLog As Boolean, ctrl As Control, BazaPolacz As String, BazaSQL As String, sql1 As String, sql2 As String, sql3 As String, bWierszBazy As Boolean, bBledyDoWyniku As Boolean, bPrzewin As Boolean, bCzyscPule As Boolean) As Boolean
        ' Becomes True only when every non-empty statement ran without an exception.
        Dim ok As Boolean = False
        ' Kept as the message when NewSqlConn returns Nothing, because no later step overwrites it
        ' then.
        Dim Komunikat As String = "Błąd połączenia z serwerem SQL"
        If CzyscLog Then
            DtSQLResClear()
            DVgrid_log.Columns.Clear()
            DtWynikSQLClear(False)
            DVgrid_log.DataSource = Nothing
        End If
        ' Dropping pooled connections makes the connection below a new physical one.
        If bCzyscPule Then SqlClient.SqlConnection.ClearAllPools()
        ' The old cursor is saved so it can be restored after the connection is closed, on the
        ' success path and on the failure path.
        Dim Kursor As Cursor = Me.Cursor
        Me.Cursor = Cursors.WaitCursor
        Dim conn As SqlClient.SqlConnection = NewSqlConn(BazaPolacz, -1)
        If conn IsNot Nothing Then
            ' The in-use check runs only in BlokujGdyUzyta mode; when it finds the database busy,
            ' no statement runs and ok stays False.
            If Blokada = RodzajBlokadyBazy.BlokujGdyUzyta AndAlso pracuje_subiekt(conn, BazaSQL, True) Then
                Komunikat = "Baza jest w użyciu"
            Else
                ' Krok counts positions 1 to 3, empty ones included, so Krok=2 in the Catch means
                ' sql2 threw.
                Dim Krok As Integer = 0
                Try
                    For Each s As String In {sql1, sql2, sql3}
                        Krok += 1
                        If String.IsNullOrEmpty(s) Then Continue For
                        Using da As New SqlClient.SqlDataAdapter(s, conn)
                            ' 7200 seconds gives each statement up to two hours.
                            da.SelectCommand.CommandTimeout = 7200
                            ' In batch mode the results go to a throwaway table, so SqlResultTable
                            ' holds only message rows; otherwise Fill appends each result set to
                            ' SqlResultTable and adds its columns.
                            da.Fill(If(bBledyDoWyniku, New DataTable, SqlResultTable))
                        End Using
                    Next
                    ok = True
                    ' The grid is bound only if some statement returned columns; pure commands
                    ' leave it unbound.
                    If Not bBledyDoWyniku AndAlso SqlResultTable.Columns.Count > 0 Then DVgrid_log.DataSource = SqlResultTable
                Catch ex As Exception
                    Komunikat = ex.Message
                    ' In batch mode the error is not shown here; it is written to SqlResultTable
                    ' further down.
                    If Not bBledyDoWyniku Then blad("Błąd wykonania SQL. Baza: " & BazaSQL, ex, Nothing, Nothing)
                    ' sql3 undoes what sql1 set (MULTI_USER after the repairs' SINGLE_USER), so it runs
                    ' also when sql2 failed; the result stays a failure.
                    If Krok = 2 AndAlso Not String.IsNullOrEmpty(sql1) AndAlso Not String.IsNullOrEmpty(sql3) Then
                        ' An error in the sql3 run is swallowed, so Komunikat still holds the sql2
                        ' error.
                        Try
                            Using da As New SqlClient.SqlDataAdapter(sql3, conn)
                                da.SelectCommand.CommandTimeout = 7200
                                da.Fill(New DataTable)
                            End Using
                        Catch ex3 As Exception
                        End Try
                    End If
                End Try
            End If
            ' Closed only inside the Nothing check, because a failed NewSqlConn leaves nothing to
            ' close.
            conn.Close()
            conn.Dispose()
        End If
        Me.Cursor = Kursor
        ' For example, a failed run on database X adds "Baza SQL: X.....BŁĄD" with iBlad=1.
        If bWierszBazy Then DodajWierszWyniku("Baza SQL: " & BazaSQL & If(ok, ".....OK", ".....BŁĄD"), Not ok)
        ' Without the database row a batch caller reads all of SqlResultTable as this call's error.
        If bBledyDoWyniku AndAlso Not bWierszBazy Then SqlResultTable.Rows.Clear()
        ' The three leading spaces indent the error under its database row, e.g. "   Baza jest w
        ' użyciu".
        If bBledyDoWyniku AndAlso Not ok Then DodajWierszWyniku("   " & Komunikat, True)
        ' Needs a Wiadomość column in the bound grid, which exists only when SqlResultTable was
        ' set up with its columns.
        If bPrzewin AndAlso DVgrid_log.Rows.Count > 0 Then DVgrid_log.CurrentCell = DVgrid_log.Rows(DVgrid_log.Rows.Count - 1).Cells("Wiadomość")
        ' Błąd pokazał już blad (lub trafił do SqlResultTable), więc koniec zgłasza tylko wynik.
        If Raport = RodzajRaportowaniaZakonczenia.TipShow Then TipShowUni(ctrl, ToolTip1, If(ok, "Zrobione...", "Nie wykonano"), True, 1.5D)
        ' A success box is shown only on success; failures were already reported by blad or
        ' written to SqlResultTable.
        If Raport = RodzajRaportowaniaZakonczenia.MsgBox AndAlso ok Then MsgBox("Zrobione...", MsgBoxStyle.Information, "CynoZa")
        ' Lets the form repaint the restored cursor and the grid before the caller continues.
        Application.DoEvents()
        Return ok
    End Function

    ''' <summary>
    ''' Widoczne kolumny w kolejności wyświetlania, rozdzielone tabulatorem; Naglowki dodaje
    ''' wiersz nagłówków.
    ''' </summary>
    Friend Function kopiuj_grid_do_schowka(grid As DataGridView, Naglowki As Boolean) As Boolean
        Dim sb As New System.Text.StringBuilder
        Try
            ' Sorting by DisplayIndex copies the columns in the order the user sees, even after
            ' columns were dragged.
            Dim kol = grid.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).ToList
            If Naglowki Then sb.Append(String.Join(vbTab, kol.Select(Function(c) c.HeaderText)) & vbCrLf)
            For Each r As DataGridViewRow In grid.Rows
                ' The grid's new-row placeholder is skipped, and Convert.ToString turns Nothing or
                ' DBNull into an empty cell.
                If Not r.IsNewRow Then sb.Append(String.Join(vbTab, kol.Select(Function(c) Convert.ToString(r.Cells(c.Index).Value))) & vbCrLf)
            Next
            Clipboard.SetDataObject(New DataObject(DataFormats.UnicodeText, sb.ToString))
            Return True
        Catch ex As Exception
            ' Any failure, including a clipboard that is busy, ends up as False.
            Return False
        End Try
    End Function
#End Region

#Region "Zakładka SQL Bazy"
    Friend Sub OdswiezDaneBazySQL(BazaSQL As String, Pokaz As Boolean)
        Dim wiersz As DataRow = Nothing
        For Each r As DataRow In bazy.Rows
            ' Without Exit For, the last row with a matching name is the one used.
            If r("name").ToString = BazaSQL Then wiersz = r
        Next
        If wiersz IsNot Nothing Then
            Dim dt As New DataTable
            Dim conn As SqlClient.SqlConnection = NewSqlConn("", -1)
            If conn IsNot Nothing Then
                ' isnull(nullif(x,0),0) turns both 0 and NULL into 0, so AutoClose reads 0 or 1;
                ' the name is passed as @P1, not pasted into the text.
                If sql_Select(conn, True, dt, "SELECT databasepropertyex(name, 'Status') as Status, cast(isnull(nullif(databasepropertyex(name, 'IsAutoClose'), 0),0) as int) as AutoClose, recovery_model_desc, compatibility_level FROM master.sys.databases WHERE name=@P1", Nothing, Nothing, 1500, {New SqlClient.SqlParameter("@P1", BazaSQL)}) AndAlso dt.Rows.Count > 0 Then
                    For Each k As String In {"Status", "AutoClose", "recovery_model_desc", "compatibility_level"}
                        ' Writes straight into the shared bazy row, so later readers of bazy see
                        ' the refreshed values.
                        wiersz(k) = dt.Rows(0)(k)
                    Next
                    Try
                        ' If the switch fails, for example on an offline database, the error is
                        ' swallowed and the status values copied above are kept.
                        conn.ChangeDatabase(BazaSQL)
                        ' The first result set of sp_spaceused holds database_size and unallocated
                        ' space, each with a unit, e.g. "120.00 MB".
                        If sql_Select(conn, True, dt, "EXEC sp_spaceused", Nothing, Nothing, 1500, Nothing) AndAlso dt.Rows.Count > 0 Then
                            wiersz("DbSize") = dt.Rows(0)("database_size").ToString.Trim
                            wiersz("DbSizeUnallocated") = dt.Rows(0)("unallocated space").ToString.Trim
                        End If
                    Catch ex As Exception
                    End Try
                End If
                conn.Close()
                conn.Dispose()
            End If
        End If
        ' With Pokaz False only the bazy row is refreshed and the labels stay untouched.
        If Not Pokaz Then Exit Sub
        ' If the name is not found, each label shows only its caption; free space is shown only
        ' when known, e.g. "Rozmiar bazy: 120.00 MB (wolne: 10.50 MB)".
        lb_db_RozmiarBazy.Text = "Rozmiar bazy:" & If(wiersz Is Nothing, "", " " & wiersz("DbSize").ToString & If(wiersz("DbSizeUnallocated").ToString = "", "", " (wolne: " & wiersz("DbSizeUnallocated").ToString & ")"))
        lb_db_Status.Text = "Status bazy:" & If(wiersz Is Nothing, "", " " & wiersz("Status").ToString)
        ' Val reads the stored text, so "1" gives Tak and anything else gives Nie.
        lb_db_AutoClose.Text = "Autoclose:" & If(wiersz Is Nothing, "", If(Val(wiersz("AutoClose").ToString) = 1, " Tak", " Nie"))
        lb_db_RecoveryModel.Text = "Recovery model:" & If(wiersz Is Nothing, "", " " & wiersz("recovery_model_desc").ToString)
        lb_db_CompLevel.Text = "Comp.Level:" & If(wiersz Is Nothing, "", " " & wiersz("compatibility_level").ToString)
    End Sub

    ''' <summary>
    ''' Returns an empty string when there is no connection or the query returns no row.
    ''' </summary>
    Private Function SQLBackupDir() As String
        Dim dt As New DataTable
        Dim Katalog As String = ""
        Dim conn As SqlClient.SqlConnection = NewSqlConn("master", -1)
        If conn Is Nothing Then Return ""
        ' xp_instance_regread maps the given key to the current instance's own registry path, so
        ' named instances read their own BackupDirectory.
        If sql_Select(conn, True, dt, "declare @BackupDir nvarchar(512) " & NewLine(1) & "exec master.dbo.xp_instance_regread N'HKEY_LOCAL_MACHINE', N'Software\Microsoft\MSSQLServer\MSSQLServer', N'BackupDirectory', @BackupDir output " & NewLine(1) & "SELECT @BackupDir as BackupDir", "Błąd odczytu katalogu backupu MS SQLa", Nothing, 1500, Nothing) AndAlso dt.Rows.Count > 0 Then
            Katalog = dt.Rows(0)("BackupDir").ToString
        End If
        conn.Close()
        conn.Dispose()
        Return Katalog
    End Function

    Public Sub conn_InfoMessage(sender As System.Object, e As System.Data.SqlClient.SqlInfoMessageEventArgs)
        For Each err As SqlClient.SqlError In e.Errors
            ' Severity above 10 marks an error row; messages of class 10 or lower, such as PRINT
            ' output, are added as plain rows.
            DodajWierszWyniku(err.Message, err.Class > 10)
        Next err
        ' Lets the grid show each message while a long statement is still running.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Cel is replaced by a new array of the same length; Zrodlo must not be Nothing, or Select
    ''' throws.
    ''' </summary>
    Friend Sub CopySqlParameters(Zrodlo As SqlClient.SqlParameter(), ByRef Cel As SqlClient.SqlParameter())
        ' Parametr może należeć tylko do jednej kolekcji poleceń, więc kopiowane są klony.
        Cel = Zrodlo.Select(Function(p) CType(CType(p, ICloneable).Clone(), SqlClient.SqlParameter)).ToArray
    End Sub

    ' Wersja DEMO nie ma abonamentu, więc etykieta jest ukryta.
    Friend Sub UstawInfoAbo(DataSerwera As Date)
        lb_Abonament.Visible = Not Demo
        If Demo Then Exit Sub
        ' The date shown is the DataWaznosci field, not the parameter.
        lb_Abonament.Text = "Abonament do dnia: " & dt2str(DataWaznosci, Daty2StrEnum.Dt2StrPolska)
        ' Red only when the expiry day is before the server day; on the expiry day itself the
        ' label is still the normal color.
        lb_Abonament.ForeColor = If(DataWaznosci.Date < DataSerwera.Date, Color.Red, SystemColors.ControlText)
    End Sub
#End Region

#Region "Zakładka Terminator"
    Friend Sub term_KhPozostawGCZmiana()
        ' The keep option is available only while its parent option is both enabled and checked.
        ch_term_FirmySGT_Pozostaw.Enabled = ch_term_FirmySGT.Enabled AndAlso ch_term_FirmySGT.Checked
        ' Unchecking it when it is disabled stops it from staying checked while it cannot be
        ' changed.
        If Not ch_term_FirmySGT_Pozostaw.Enabled Then ch_term_FirmySGT_Pozostaw.Checked = False
        Dim b As Boolean = ch_term_FirmySGT_Pozostaw.Checked
        lb_term_FirmySGT_Pozostaw.Enabled = b : lk_term_FirmySGT_PozostawUsnPoz.Enabled = b
        lk_term_FirmySGT_PozostawGCWybierz.Enabled = b : lk_term_FirmySGT_PozostawGrupCech.Enabled = b
    End Sub

    Private Sub term_TwPozostawGCZmiana()
        ' Same rules as term_KhPozostawGCZmiana, applied to the goods controls.
        ch_term_TowarySGT_Pozostaw.Enabled = ch_term_TowarySGT.Enabled AndAlso ch_term_TowarySGT.Checked
        If Not ch_term_TowarySGT_Pozostaw.Enabled Then ch_term_TowarySGT_Pozostaw.Checked = False
        Dim b As Boolean = ch_term_TowarySGT_Pozostaw.Checked
        lb_term_TowarySGT_Pozostaw.Enabled = b : lk_term_TowarySGT_PozostawUsunPoz.Enabled = b
        lk_term_TowarySGT_PozostawGCWybierz.Enabled = b : lk_term_TowarySGT_PozostawGrupCech.Enabled = b
    End Sub
#End Region

#Region "Handlery wołane po nazwie"
    ' Indeks 0 to "Insert Biuro GT", gdy baza InsBiuroGT istnieje; podmioty są wtedy przesunięte o jeden.
    Private Sub cmb_pdm1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_pdm1_UsrPasswd.SelectedIndexChanged
        Dim i As Integer = cmb_pdm1_UsrPasswd.SelectedIndex
        cmb_usr.Items.Clear()
        ' The list and its table are cleared before the index check, so an empty selection leaves
        ' both empty.
        DTUsr.Clear()
        If i < 0 Then Exit Sub
        ' With bBiuroGTJest, index 3 maps to podmioty row 2; the pd_licEmail value is passed as
        ' the database name.
        Dim conn As SqlClient.SqlConnection = NewSqlConn(If(bBiuroGTJest AndAlso i = 0, "InsBiuroGT", podmioty.Rows(i - If(bBiuroGTJest, 1, 0))("pd_licEmail").ToString), -1)
        If conn Is Nothing Then Exit Sub
        UstawComboBoxGTUsers(conn, DTUsr, cmb_usr)
        conn.Close()
        conn.Dispose()
    End Sub

    Private Sub cmb_pdm10_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_pdm10_extProp.SelectedIndexChanged
        Dim dt As New DataTable
        ' The fields are reset first, so a failed read or a missing property leaves them blank.
        tx_ExtProp_wer.Text = "" : tx_ExtProp_nwer.Text = "" : tx_ExtProp_Nazwa.Text = "" : tx_ExtProp_Baza.Text = ""
        lb_ExtProp_navireo.Visible = False
        tx_ExtProp_nwer.Enabled = True
        If cmb_pdm10_extProp.SelectedIndex < 0 Then Exit Sub
        ' Unlike cmb_pdm1, the combo index maps to the podmioty row with no offset.
        tx_ExtProp_Baza.Text = podmioty.Rows(cmb_pdm10_extProp.SelectedIndex)("pd_licEmail").ToString
        Dim conn As SqlClient.SqlConnection = NewSqlConn(tx_ExtProp_Baza.Text, -1)
        If conn Is Nothing Then Exit Sub
        ' value is converted to nvarchar and trimmed, so it can be compared with the trimmed
        ' version texts below.
        If sql_Select(conn, True, dt, "SELECT name, LTRIM (RTRIM (CONVERT(nvarchar(4000), value))) as value FROM sys.extended_properties WHERE class_desc = 'DATABASE' and name IN ('wer', 'nazwa', 'inspdmQuattro')", "Błąd odczytu Extended Properties", Nothing, 1500, Nothing) Then
            For Each r As DataRow In dt.Rows
                Select Case r("name").ToString
                    Case "wer" : tx_ExtProp_wer.Text = r("value").ToString
                    Case "nazwa" : tx_ExtProp_Nazwa.Text = r("value").ToString
                    ' The mere presence of inspdmQuattro is enough, whatever its value.
                    Case "inspdmQuattro" : lb_ExtProp_navireo.Visible = True : tx_ExtProp_nwer.Enabled = False
                End Select
            Next
            ' Nazwa wersji (np. "1.87 HF1") z listy wersji GT, gdy numer bazy jest na liście.
            For Each w As GTVersion In LGTWer
                ' No Exit For, so the last matching entry decides the name.
                If w.VersionText.Trim = tx_ExtProp_wer.Text Then tx_ExtProp_nwer.Text = w.nwer
            Next
        End If
        conn.Close()
        conn.Dispose()
    End Sub

    ''' <summary>
    ''' Zaznacza kopie baz: nazwa zawiera "kopia z wersji" i tekst tx_UK_kopia_z_wersji, a przy
    ''' wypełnionym tx_UK_wersja wersja bazy jest równa podanej.
    ''' </summary>
    Friend Sub bt_UK_Zaznacz_Click(sender As Object, e As EventArgs) Handles bt_UKZaznacz.Click
        Dim ok As Boolean = False
        For Each dk As DataRow In DTGridSQL.Rows
            Dim nazwa As String = dk("Nazwa_Podmiotu").ToString.ToUpper
            ' Both sides are upper-cased, so the match ignores case; an empty tx_UK_kopia_z_wersji
            ' matches every name that contains "KOPIA Z WERSJI".
            If nazwa.Contains("KOPIA Z WERSJI") AndAlso nazwa.Contains(tx_UK_kopia_z_wersji.Text.Trim.ToUpper) AndAlso
                (tx_UK_wersja.Text.Trim = "" OrElse dk("pd_Wersja").ToString.Trim = tx_UK_wersja.Text.Trim) Then
                ' Rows are only marked, never unmarked, so earlier marks remain.
                dk("Zaznacz") = 1
                ok = True
            End If
        Next
        tipshowtbc(bt_UKZaznacz, If(ok, "Zaznaczono", "Nie znaleziono"), True)
    End Sub
#End Region

    ' Form1.IktZapiszStanyFirmy woła Left(s, n) jak funkcję VB, a w formularzu Left to właściwość Control.Left.
    Private Shadows Function Left(s As String, n As Integer) As String
        ' Strings.Left returns the whole string when n is longer than it, and throws for a
        ' negative n.
        Return Strings.Left(s, n)
    End Function
End Class
