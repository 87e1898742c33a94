' Copies the marked print templates from a source entity's database into each checked target
' entity's database, along with their header and footer records, page files and one
' linked-template record. The button handler checks state, asks twice for confirmation, starts a
' background logging worker and waits until it is ready, then opens one source connection that
' lasts the whole run. Each target gets its own connection and transaction. Headers are matched or
' copied first so their target ids can be substituted into template rows; each template is then
' inserted, followed by its files and linked row. Progress and a text report go to LogResult, and
' the handler waits for the logging worker to finish before showing a closing reminder.
Imports System.ComponentModel
Imports System.Data.SqlClient

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The source row is podmioty.Rows at the combo's SelectedIndex and each target row is
    ''' podmioty.Rows(i) for list index i. Both lists are therefore taken to follow podmioty's row
    ''' order, which is also why an equal index counts as the same entity.
    ''' </summary>
    Private Sub bt_kopiuj_wzorce_Click(sender As Object, e As EventArgs) Handles bt_CpWz_kopiuj_wzorce.Click
        Dim wzw_src_tbl As New DataTable
        Dim wzw_dst_tbl As New DataTable
        ' pliki_tbl, wpw_tbl and wzn_tbl each receive a single row, and only their column names
        ' are used, to build matching INSERT and SELECT column lists. pliki_tbl is loaded twice:
        ' first with wy_naglowek's shape, later with wy_Wzorzec's.
        Dim wzn_tbl As New DataTable
        Dim pliki_tbl As New DataTable
        Dim wpw_tbl As New DataTable
        Dim nagl_tbl As New DataTable
        Dim wzw_src_pliki_tbl As New DataTable
        Dim wpw_src_tbl As New DataTable

        Dim src_wzw_row, wzw_dst_row, wzw_src_pliki_row, wzn_row, wzw_row As DataRow
        Dim cmd As SqlCommand = Nothing
        Dim sSql, s, naglowki_sc As String
        Dim sqlPodm_src_conn, sqlPodm_dst_conn As SqlClient.SqlConnection
        ' src_wzw_id holds ids allocated in the target database: header ids during the header
        ' step, then each new template id, which is reused as the foreign key for that template's
        ' files and linked row.
        Dim src_wzw_id, wzw_pl_id, wpw_id As Integer
        Dim sqlTrn As SqlClient.SqlTransaction = Nothing
        Dim bOK As Boolean
        Dim sBlad As String
        Dim i As Integer
        Dim strRap As String

        ' The report opens with a warning that every copied template must be opened, its
        ' header/footer tab visited and saved with OK before its header and footer data are
        ' updated. The same text is shown again in the final dialog.
        strRap = "Raport z kopiowania wzorów wydruków pomiędzy podmiotami" & NewLine(1) _
            & vbCrLf & "-------------------------------------------------------------------------------   !!!! UWAGA !!!!  -------------------------------------------------------------------------------" & NewLine(1) _
            & "Po skopiowaniu wzorców wydruków należy wyedytować każdy skopiowany wzorzec," & NewLine(1) _
            & "wejść na zakładkę Nagłowek, Stopka i zapisać przez wciśnięcie OK" & NewLine(1) _
            & "Dopiero wtedy Insert GT zaktualizuje dane nagłówków i stopek w skopiowanych wzorcach wydruków" & NewLine(1) _
            & "-------------------------------------------------------------------------------   !!!! UWAGA !!!!  -------------------------------------------------------------------------------" & NewLine(1) & vbCrLf & NewLine(1)


        ' Refuses to start while another operation is still using the logging worker.
        If bgwLogResult_work Then
            tipshowtbc2(bt_CpWz_kopiuj_wzorce, "Trwa inna" & NewLine(1) & "operacja", True) : Exit Sub
        End If

        If (Not bZalogowano) Then tipshowtbc2(bt_CpWz_kopiuj_wzorce, "Nie zalogowano" & NewLine(1) & "do SQLa", True) : Exit Sub


        ' At least one checked target and a selected source are required.
        If cmb_CpWz_pdm_dst_list.CheckedItems.Count = 0 Or _templateSourceComboBox.SelectedIndex = -1 Then
            tipshowtbc2(bt_CpWz_kopiuj_wzorce, "Nie są wybrane" & NewLine(1) & "podmioty", True)
            Exit Sub
        End If



        s = "<c>Czy na pewno skopiować zaznaczone wzorce do podmiotów ?" & NewLine(1) & "<d>"
        For Each o As Object In cmb_CpWz_pdm_dst_list.CheckedItems
            s = s & NewLine(1) & o.ToString
        Next
        If JR.Utils.GUI.Forms.FlexibleMessageBox.Show(s, "Pytanie", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then Exit Sub
        ' Second prompt asks whether an archive was made. Both prompts default to No, so pressing
        ' Enter cancels.
        If MsgBox("Czy wykonano archiwizację ?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Pytanie") = vbNo Then Exit Sub


        Me.Refresh()
        ProgressBar.Visible = True
        ProgressBar.Value = 0
        Me.Refresh()


        ' Cleared so the wait below cannot be satisfied by a state object left over from an
        ' earlier run.
        _cancelState = Nothing
        bgwLogResult = New BackgroundWorker() With {
            .WorkerSupportsCancellation = True
            }
        bgwLogResult_work = True
        bgwLogResult.RunWorkerAsync()
        ' Polls every 100 ms on the UI thread until the new worker has published a state object
        ' with InitOK set. Only then is LogResult called. The same object's Przerwij flag is read
        ' once per list item.
        Do While _cancelState Is Nothing OrElse Not _cancelState.InitOK
            System.Threading.Thread.Sleep(100)
        Loop
        LogResult(strRap)

        src_wzw_row = podmioty.Rows(_templateSourceComboBox.SelectedIndex)
        ' pd_licEmail is both the argument to NewSqlConn and, in the queries below, the database
        ' name in cross-database references, with ] doubled so the bracketed identifier stays
        ' intact.
        sqlPodm_src_conn = NewSqlConn(src_wzw_row("pd_licEmail").ToString.Trim, -1)
        Try
            ' If the source cannot be opened, the error is reported through blad and the handler
            ' returns before any target is touched.
            If sqlPodm_src_conn.State <> ConnectionState.Open Then sqlPodm_src_conn.Open()
        Catch ex As Exception : blad("Błąd otwarcia połączenia SQL", Nothing, Nothing, Nothing) : Exit Sub
        End Try
        For i = 0 To cmb_CpWz_pdm_dst_list.Items.Count - 1
            ' Cancellation is checked only at the top of each list item, so a target already in
            ' progress still reaches its commit or rollback.
            If _cancelState.Przerwij Then LogResult(vbCrLf & NewLine(1) & "!!! PRZERWANO !!!") : Exit For
            ' A checked item at the source's own index is logged as skipped rather than copied
            ' onto itself.
            If cmb_CpWz_pdm_dst_list.GetItemChecked(i) And i = _templateSourceComboBox.SelectedIndex Then
                strRap = strRap & cmb_CpWz_pdm_dst_list.Items(i).ToString & ".........POMINIĘTO - Ten sam podmiot" & NewLine(1)
                LogResult(cmb_CpWz_pdm_dst_list.Items(i).ToString & ".........POMINIĘTO - Ten sam podmiot" & NewLine(1))

            End If
            ' Unchecked items match neither branch but still move the progress bar below.
            If cmb_CpWz_pdm_dst_list.GetItemChecked(i) And i <> _templateSourceComboBox.SelectedIndex Then
                strRap = strRap & cmb_CpWz_pdm_dst_list.Items(i).ToString
                LogResult(cmb_CpWz_pdm_dst_list.Items(i).ToString)


                ' sBlad and bOK hold the first error for this target. Every later step runs only
                ' while bOK is still true.
                sBlad = ""

                wzw_dst_row = podmioty.Rows(i)
                bOK = True
                sqlPodm_dst_conn = NewSqlConn(wzw_dst_row("pd_licEmail").ToString.Trim, -1)
                sqlTrn = Nothing
                Try
                    If sqlPodm_dst_conn.State <> ConnectionState.Open Then sqlPodm_dst_conn.Open()
                    ' One transaction per target. Every insert below runs under sqlTrn, and it is
                    ' also passed to tbl_insIdent_max_id and to the target-name read.
                    sqlTrn = sqlPodm_dst_conn.BeginTransaction()
                Catch ex As Exception
                    sBlad = "Błąd otwarcia połączenia SQL" & NewLine(1) _
                        & "     Opis: " & ex.Message
                    bOK = False
                End Try


                ' The -1 seed keeps the IN list valid when nothing is marked in PrintTemplates.
                ' For example, marked ids 5 and 9 give "wzw_Id IN (-1,5,9)". The same clause
                ' filters both the header query and the template query.
                naglowki_sc = "wzw_Id IN (-1"
                If bOK Then
                    For Each wzn_row In PrintTemplates.Rows
                        If wzn_row("zaznacz") Then naglowki_sc = naglowki_sc & "," & wzn_row("wzw_id").ToString
                    Next
                    naglowki_sc = naglowki_sc & ")"


                    ' Header mode: index 0 reuses a matching target header, index 1 always copies,
                    ' and index 2 or higher skips this step, so nagl_tbl is never filled.
                    If Not cmb_CpWz_SynchNaglowek.SelectedIndex >= 2 Then
                        ' Unioning the four header/footer id columns yields one (template, header
                        ' id) pair per reference. The join adds the source header's name and type.
                        ' The left join against the target database by name and type sets
                        ' propozycja to the target's id, or -1 when there is no match. nowy starts
                        ' at -1 and is filled in below.
                        sSql = "SELECT DISTINCT id_nagl, W.wngl_Nazwa, W.wngl_TypNaglowka, -1 as nowy, ISNULL (D.wngl_id,-1) as propozycja  FROM" _
                            & " (SELECT wzw_id, wzw_NaglowekRaportuId as id_nagl FROM dbo.wy_Wzorzec " _
                            & "UNION SELECT wzw_id, wzw_NaglowekStronyId FROM dbo.wy_Wzorzec " _
                            & "UNION SELECT wzw_id, wzw_StopkaStronyId FROM dbo.wy_Wzorzec " _
                            & "UNION SELECT wzw_id, wzw_StopkaRaportuId FROM dbo.wy_Wzorzec) as aa " _
                            & "INNER JOIN wy_Naglowek W on id_nagl=wngl_Id "
                        sSql += ("LEFT JOIN [" & wzw_dst_row("pd_licEmail").ToString.Replace("]", "]]") & "].dbo.wy_naglowek D ON (" _
                            & "W.wngl_Nazwa=D.wngl_Nazwa and " _
                            & "W.wngl_TypNaglowka=D.Wngl_TypNaglowka) ")
                        ' ISNULL(...)>0 drops unset or non-positive ids. Because wzw_id is not
                        ' selected, DISTINCT collapses a header used by several marked templates
                        ' into one row, as long as the target has at most one header with that
                        ' name and type.
                        sSql = sSql & ("WHERE ISNULL (id_nagl,-1)>0 AND " & naglowki_sc)
                        If sql_Select(sqlPodm_src_conn, True, nagl_tbl, sSql, "Błąd odczytu danych używanych nagłówków", Nothing, 1500, Nothing) _
                            And sql_Select(sqlPodm_src_conn, True, pliki_tbl, "SELECT TOP 1 * FROM dbo.wy_naglowek", "Błąd odczytu parametrów Nagłówków", Nothing, 1500, Nothing) Then
                            For Each wzn_row In nagl_tbl.Rows
                                ' Example in mode 0: propozycja 14 makes nowy 14 with no insert,
                                ' while propozycja -1 falls through and copies the header under a
                                ' newly allocated id.
                                If cmb_CpWz_SynchNaglowek.SelectedIndex = 0 _
                                    And wzn_row("propozycja") > 0 Then
                                    wzn_row("nowy") = wzn_row("propozycja")
                                Else
                                    src_wzw_id = tbl_insIdent_max_id(sqlPodm_dst_conn, "wy_naglowek", 1, sqlTrn)
                                    wzn_row("nowy") = src_wzw_id
                                    sSql = "INSERT INTO dbo.wy_naglowek ("
                                    s = "SELECT "
                                    ' Builds identical column lists for both halves. Shape columns
                                    ' wngl_Id, wngl_Nazwa give "INSERT INTO dbo.wy_naglowek
                                    ' (wngl_Id, wngl_Nazwa)" and "SELECT wngl_Id, wngl_Nazwa".
                                    For j As Integer = 0 To pliki_tbl.Columns.Count - 1
                                        If j > 0 Then
                                            sSql = sSql & ", "
                                            s = s & ", "
                                        End If
                                        sSql = sSql & pliki_tbl.Columns(j).ColumnName
                                        s = s & pliki_tbl.Columns(j).ColumnName
                                    Next
                                    sSql = sSql & ")" & NewLine(1)
                                    ' Swapping the id column name for the literal turns the select
                                    ' into, e.g., "SELECT 57, wngl_Nazwa". Every other column is
                                    ' copied from the source row, and the new row gets id 57.
                                    ' Replace is case-sensitive, so only the spelling wngl_Id is
                                    ' matched.
                                    s = s.Replace("wngl_Id", src_wzw_id.ToString)
                                    ' The source row is read through the source database name, but
                                    ' the statement executes on the target connection inside the
                                    ' transaction.
                                    s = s & (" FROM [" & src_wzw_row("pd_licEmail").ToString.Replace("]", "]]") & "].dbo.wy_naglowek AS pdm_wz WHERE pdm_wz.wngl_Id=" & wzn_row("Id_nagl").ToString)
                                    sSql = sSql & s
                                    cmd = New SqlCommand
                                    Try
                                        cmd.Connection = sqlPodm_dst_conn
                                        cmd.CommandText = sSql
                                        cmd.CommandTimeout = 360
                                        cmd.CommandType = CommandType.Text
                                        cmd.Transaction = sqlTrn
                                        cmd.ExecuteNonQuery()
                                    Catch ex As Exception
                                        sBlad = "Błąd kopiowania nagłówków." & NewLine(1) _
                                        & "     Opis: " & ex.Message
                                        bOK = False
                                        ' Leaves the header loop. bOK is now false, so templates
                                        ' are not copied, and the rollback below also undoes
                                        ' headers already inserted for this target.
                                        Exit For
                                    End Try
                                    cmd.Dispose()
                                End If
                            Next
                        End If
                    End If
                End If

                If bOK Then

                    ' The first half pairs source templates having wzw_Zrodlo=1 with same-named
                    ' target templates (src_std 1). The second half lists the marked templates
                    ' with dst_id -1 (src_std 0). Only src_std 0 rows are copied below; UNION
                    ' drops only rows identical in every column.
                    sSql = "SELECT A.wzw_id as src_id, B.wzw_id as dst_id, A.wzw_Nazwa, 1 as src_std, A.wzw_NaglowekRaportuId, A.wzw_NaglowekStronyId, A.wzw_StopkaStronyId, A.wzw_StopkaRaportuId "
                    sSql = sSql & ("FROM [" & src_wzw_row("pd_licEmail").ToString.Replace("]", "]]") & "].dbo.wy_Wzorzec A INNER JOIN [" & wzw_dst_row("pd_licEmail").ToString.Replace("]", "]]") & "].dbo.wy_Wzorzec B ON A.wzw_Nazwa=B.wzw_Nazwa WHERE A.wzw_Zrodlo=1 " _
                        & "UNION SELECT wzw_id as src_id, -1 as dst_id, wzw_Nazwa, 0 as src_std, wzw_NaglowekRaportuId, wzw_NaglowekStronyId, wzw_StopkaStronyId, wzw_StopkaRaportuId " _
                        & "FROM [" & src_wzw_row("pd_licEmail").ToString.Replace("]", "]]") & "].dbo.wy_Wzorzec WHERE " & naglowki_sc)
                    ' Target names are read through the transaction once per target, before any
                    ' template is inserted, and are used only for the name-collision check.
                    Dim sSql_Nazwy_dst As String = "SELECT wzw_Nazwa FROM dbo.wy_Wzorzec"
                    ' All five reads must succeed, or no template is copied for this target. The
                    ' last three fetch one row each, only for their column names.
                    If sql_Select(sqlPodm_dst_conn, True, wzw_dst_tbl, sSql_Nazwy_dst, "Błąd łądowania nazw wzorców wydruków docelowych", sqlTrn, 1500, Nothing) _
                        And sql_Select(sqlPodm_src_conn, True, wzw_src_tbl, sSql, "Błąd łądowania wzorców wydruków źródłowych", Nothing, 1500, Nothing) _
                        And sql_Select(sqlPodm_src_conn, True, pliki_tbl, "SELECT TOP 1 * FROM dbo.wy_Wzorzec", "Błąd odczytu parametrów wzorców wydruków", Nothing, 1500, Nothing) _
                        And sql_Select(sqlPodm_src_conn, True, wpw_tbl, "SELECT TOP 1 * FROM dbo.wy_WzPowiazany", "Błąd odczytu parametrów wzorców wydruków powiązanych", Nothing, 1500, Nothing) _
                        And sql_Select(sqlPodm_src_conn, True, wzn_tbl, "SELECT TOP 1 * FROM dbo.wy_plik", "Błąd odczytu parametrów wzorców wydruków pliki", Nothing, 1500, Nothing) Then

                        For Each wzw_row In wzw_src_tbl.Rows
                            If wzw_row("src_std") = 0 Then
                                ' Loads this template's file rows and linked rows before inserting
                                ' it. If either read fails, the target is marked failed.
                                If Not sql_Select(sqlPodm_src_conn, True, wzw_src_pliki_tbl, "SELECT wpl_Id, wpl_WzorzecId FROM dbo.wy_Plik WHERE wpl_WzorzecId=" & wzw_row("src_id").ToString, "Błąd odczytu danych z bazy SQL.", Nothing, 1500, Nothing) _
                                    Or Not sql_Select(sqlPodm_src_conn, True, wpw_src_tbl, "SELECT wpw_Id, wpw_IdWzorca FROM dbo.wy_WzPowiazany WHERE wpw_IdWzorca=" & wzw_row("src_id").ToString, "Błąd odczytu danych z bazy SQL.", Nothing, 1500, Nothing) Then
                                    sBlad = "Błąd kopiowania wzorców wydruków"
                                    bOK = False
                                    Exit For
                                End If

                                ' The new id is also written to dst_id, which the next
                                ' replacements read.
                                src_wzw_id = tbl_insIdent_max_id(sqlPodm_dst_conn, "wy_Wzorzec", 1, sqlTrn)
                                wzw_row("dst_id") = src_wzw_id

                                sSql = "INSERT INTO dbo.wy_Wzorzec ("
                                s = "SELECT "
                                For j As Integer = 0 To pliki_tbl.Columns.Count - 1
                                    If j > 0 Then
                                        sSql = sSql & ", "
                                        s = s & ", "
                                    End If
                                    sSql = sSql & pliki_tbl.Columns(j).ColumnName
                                    s = s & pliki_tbl.Columns(j).ColumnName
                                Next
                                sSql = sSql & ")" & NewLine(1)
                                ' Two replacements because Replace is case-sensitive. Both
                                ' spellings receive the same new id, since dst_id was just set to
                                ' it.
                                s = s.Replace("wzw_Id", src_wzw_id.ToString)
                                s = s.Replace("wzw_id", wzw_row("dst_id").ToString)
                                ' Each header/footer column is replaced by nagl_id_podmien's
                                ' result. It receives nagl_tbl, which pairs source header ids with
                                ' nowy, and a flag that is true only when the header step ran.
                                s = s.Replace("wzw_NaglowekRaportuId", nagl_id_podmien(wzw_row("wzw_NaglowekRaportuId"), nagl_tbl, (cmb_CpWz_SynchNaglowek.SelectedIndex < 2)))
                                s = s.Replace("wzw_NaglowekStronyId", nagl_id_podmien(wzw_row("wzw_NaglowekStronyId"), nagl_tbl, (cmb_CpWz_SynchNaglowek.SelectedIndex < 2)))
                                s = s.Replace("wzw_StopkaStronyId", nagl_id_podmien(wzw_row("wzw_StopkaStronyId"), nagl_tbl, (cmb_CpWz_SynchNaglowek.SelectedIndex < 2)))
                                s = s.Replace("wzw_StopkaRaportuId", nagl_id_podmien(wzw_row("wzw_StopkaRaportuId"), nagl_tbl, (cmb_CpWz_SynchNaglowek.SelectedIndex < 2)))
                                s = s & (" FROM [" & src_wzw_row("pd_licEmail").ToString.Replace("]", "]]") & "].dbo.wy_Wzorzec AS pdm_wz WHERE pdm_wz.wzw_Id=" & wzw_row("src_id").ToString)

                                ' Picks a name absent from the target's name list. If "Faktura"
                                ' exists, it tries "Faktura (1)", then "Faktura (2)", and so on.
                                ' When the name plus suffix exceeds 50 characters, the base is cut
                                ' to 43, so a 48-character name becomes 43 + " (1)" = 47
                                ' characters.
                                Dim iWz As Integer = 0
                                Dim sql_ins_nazwa_ok As Boolean = False
                                Dim wzw_nazwa_ins As String = wzw_row("wzw_Nazwa")
                                While Not sql_ins_nazwa_ok
                                    sql_ins_nazwa_ok = True
                                    For Each wzw_dst_row0 As DataRow In wzw_dst_tbl.Rows
                                        If wzw_nazwa_ins = wzw_dst_row0("wzw_Nazwa") Then sql_ins_nazwa_ok = False
                                    Next
                                    If Not sql_ins_nazwa_ok Then
                                        iWz += 1
                                        wzw_nazwa_ins = wzw_row("wzw_Nazwa") & " (" & iWz.ToString & ")"
                                        If wzw_nazwa_ins.Length > 50 Then wzw_nazwa_ins = Strings.Left(wzw_row("wzw_Nazwa"), 43) & " (" & iWz.ToString & ")"
                                    End If
                                End While
                                ' Only a renamed template reads its name from @nazwa. Otherwise
                                ' the name column is copied from the source row, and the parameter
                                ' added below goes unused.
                                If iWz > 0 Then
                                    s = s.Replace("wzw_Nazwa", "@nazwa")
                                End If
                                sSql = sSql & s

                                ' This command object is reused for the file and linked-row
                                ' inserts of the same template.
                                cmd = New SqlCommand
                                Try
                                    cmd.Parameters.Add("@nazwa", SqlDbType.VarChar).Value = wzw_nazwa_ins
                                    cmd.Parameters("@nazwa").Direction = ParameterDirection.Input
                                    cmd.Connection = sqlPodm_dst_conn
                                    cmd.CommandText = sSql
                                    cmd.CommandTimeout = 600
                                    cmd.CommandType = CommandType.Text
                                    cmd.Transaction = sqlTrn
                                    cmd.ExecuteNonQuery()
                                Catch ex As Exception
                                    sBlad = "Błąd kopiowania wzorców wydruków." & NewLine(1) _
                                        & "     Opis: " & ex.Message
                                    bOK = False
                                    ' Leaves the template loop; later templates for this target
                                    ' are not attempted.
                                    Exit For
                                End Try


                                'pliki
                                For Each wzw_src_pliki_row In wzw_src_pliki_tbl.Rows
                                    ' Each file row gets a fresh id, and wpl_WzorzecId is pointed
                                    ' at the new template's id.
                                    wzw_pl_id = tbl_insIdent_max_id(sqlPodm_dst_conn, "wy_plik", 1, sqlTrn)

                                    sSql = "INSERT INTO dbo.wy_Plik ("
                                    s = "SELECT "
                                    For j As Integer = 0 To wzn_tbl.Columns.Count - 1
                                        If j > 0 Then
                                            sSql = sSql & ", "
                                            s = s & ", "
                                        End If
                                        sSql = sSql & wzn_tbl.Columns(j).ColumnName
                                        s = s & wzn_tbl.Columns(j).ColumnName
                                    Next
                                    sSql = sSql & ")" & NewLine(1)
                                    s = s.Replace("wpl_Id", wzw_pl_id.ToString)
                                    s = s.Replace("wpl_WzorzecId", src_wzw_id.ToString)
                                    s = s & (" FROM [" & src_wzw_row("pd_licEmail").ToString.Replace("]", "]]") & "].dbo.wy_Plik AS pdm_wz WHERE pdm_wz.wpl_Id=" & wzw_src_pliki_row("wpl_id").ToString)
                                    sSql = sSql & s
                                    Try
                                        cmd.Connection = sqlPodm_dst_conn
                                        cmd.CommandText = sSql
                                        cmd.CommandTimeout = 600
                                        cmd.CommandType = CommandType.Text
                                        cmd.Transaction = sqlTrn
                                        cmd.ExecuteNonQuery()
                                    Catch ex As Exception
                                        sBlad = "Błąd kopiowania wzorców wydruków. Pliki strony" & NewLine(1) _
                                            & "     Opis: " & ex.Message
                                        bOK = False
                                        Exit For
                                    End Try
                                Next
                                ' The Exit For in the file loop only leaves that loop, so this
                                ' line carries the failure out of the template loop.
                                If Not bOK Then Exit For

                                'plik powiąany

                                If wpw_src_tbl.Rows.Count = 1 Then
                                    ' A linked row is copied only when the template has exactly
                                    ' one. With zero or several, none is copied.
                                    wpw_id = tbl_insIdent_max_id(sqlPodm_dst_conn, "wy_WzPowiazany", 1, sqlTrn)

                                    sSql = "INSERT INTO dbo.wy_WzPowiazany ("
                                    s = "SELECT "
                                    For j As Integer = 0 To wpw_tbl.Columns.Count - 1
                                        If j > 0 Then
                                            sSql = sSql & ", "
                                            s = s & ", "
                                        End If
                                        sSql = sSql & wpw_tbl.Columns(j).ColumnName
                                        s = s & wpw_tbl.Columns(j).ColumnName
                                    Next
                                    sSql = sSql & ")" & NewLine(1)
                                    ' The trailing comma confines each match to the exact column
                                    ' followed by a separator, not longer names that share the
                                    ' prefix. For example, "wpw_Id, wpw_IdWzorca, wpw_IdWzorcaKP"
                                    ' becomes "31, 57, -1".
                                    s = s.Replace("wpw_Id,", wpw_id.ToString & ",")
                                    s = s.Replace("wpw_IdWzorca,", src_wzw_id.ToString & ",")
                                    ' Links to other templates are written as -1, and
                                    ' wpw_IdWzorcaZal as null, instead of the source row's values.
                                    s = s.Replace("wpw_IdWzorcaKP", "-1")
                                    s = s.Replace("wpw_IdWzorcaKW", "-1")
                                    s = s.Replace("wpw_IdWzorcaPZ", "-1")
                                    s = s.Replace("wpw_IdWzorcaWZ", "-1")
                                    s = s.Replace("wpw_IdWzorcaZal", "null")
                                    s = s & (" FROM [" & src_wzw_row("pd_licEmail").ToString.Replace("]", "]]") & "].dbo.wy_WzPowiazany AS pdm_wz WHERE pdm_wz.wpw_Id=" & wpw_src_tbl.Rows(0)("wpw_id").ToString)
                                    sSql = sSql & s
                                    Try
                                        cmd.Connection = sqlPodm_dst_conn
                                        cmd.CommandText = sSql
                                        cmd.CommandTimeout = 600
                                        cmd.CommandType = CommandType.Text
                                        cmd.Transaction = sqlTrn
                                        cmd.ExecuteNonQuery()
                                    Catch ex As Exception
                                        sBlad = "Błąd kopiowania wzorców wydruków. Pliki wzorców powiązanych." & NewLine(1) _
                                            & "     Opis: " & ex.Message
                                        bOK = False
                                        Exit For
                                    End Try
                                End If
                                ' Disposed after each template. A new command is created for the
                                ' next one.
                                cmd.Dispose()
                            End If
                        Next
                    End If

                End If
                ' All header, template, file and linked-template inserts for this target share
                ' sqlTrn, so a failure anywhere undoes them together. Other targets are not
                ' affected. The error is logged first; errors from the rollback are ignored.
                If Not bOK Then
                    Try
                        strRap = strRap & ".........BŁĄD." & sBlad & NewLine(1)
                        LogResult(".........BŁĄD." & sBlad & NewLine(1))
                        If sqlTrn IsNot Nothing Then sqlTrn.Rollback()
                    Catch ex As Exception

                    End Try
                Else
                    Try
                        sqlTrn.Commit()
                        SqlConnection.ClearAllPools()
                        strRap = strRap & ".........OK" & NewLine(1)
                        LogResult(".........OK" & NewLine(1))
                    Catch ex As Exception
                        ' A failed commit is reported like any other error for this target.
                        sBlad = "Błąd zatwierdzenia zmian" & NewLine(1) & "     Opis: " & ex.Message
                        strRap = strRap & ".........BŁĄD." & sBlad & NewLine(1)
                        LogResult(".........BŁĄD." & sBlad & NewLine(1))
                        Try
                            sqlTrn.Rollback()
                        Catch exRb As Exception
                        End Try
                    End Try
                End If
                ' Runs after every target whether it committed or rolled back. Dispose is called
                ' even if the command was already disposed above.
                If Not cmd Is Nothing Then
                    Try
                        cmd.Dispose()
                    Catch ex As Exception

                    End Try
                End If
                Try
                    ' The target connection is closed per target, after errors as well.
                    sqlPodm_dst_conn.Close()
                    sqlPodm_dst_conn.Dispose()
                Catch ex As Exception

                End Try
            End If
            ' Int truncates, so with 4 list items the bar shows 0, 25, 50, 75 across the loop and
            ' is set to 100 only after it. The bar advances for unchecked items too.
            ProgressBar.Value = Int(i / cmb_CpWz_pdm_dst_list.Items.Count * 100)
            LogProcent(Int(i / cmb_CpWz_pdm_dst_list.Items.Count * 100))
            MainStatusStrip.Refresh()
            ' Lets the form repaint and process input between targets, which is how a cancel
            ' request can reach Przerwij.
            Application.DoEvents()
        Next
        Try
            sqlPodm_src_conn.Close()
            sqlPodm_src_conn.Dispose()
        Catch ex As Exception

        End Try
        ProgressBar.Value = 100
        Me.Refresh()
        ' Pools are cleared once more after the source connection is closed.
        SqlConnection.ClearAllPools()
        Me.Refresh()
        System.Threading.Thread.Sleep(500)
        ProgressBar.Visible = False
        Me.Refresh()

        LogResult(vbCrLf & NewLine(1))
        LogPrzyciski()


        ' Waits until the logging worker clears bgwLogResult_work, sleeping 500 ms per pass and
        ' calling DoEvents every fourth pass, about every two seconds.
        Dim l As Integer = 0
        While bgwLogResult_work
            System.Threading.Thread.Sleep(500)
            l += 1
            If l = 4 Then
                Application.DoEvents()
                l = 0
            End If
        End While
        MeTopMost(Me)
        ' Repeats the report's opening warning in a dialog after the form is brought to the front.
        JR.Utils.GUI.Forms.FlexibleMessageBox.Show("<c><b>UWAGA !!!!</b><cr>Po skopiowaniu wzorców wydruków należy wyedytować każdy skopiowany wzorzec,<cr>wejść na zakładkę Nagłowek, Stopkai zapisać przez wciśnięcie OK<cr><cr><b>Dopiero wtedy Insert GT zaktualizuje dane nagłówków i stopek w skopiowanych wzorcach wydruków</b>", "Informacja", MessageBoxButtons.OK)
    End Sub

End Class
