' Runs repair statements and integrity checks against the SQL Server database of the entity
' selected in cmb_pdm5_TestDane, and rebuilds a table of per-database user mappings and fixed
' roles for a selected SQL login. proba_naprawy asks the user to confirm and checks whether other
' people are working on the database. It then runs one or two fixed repair statements inside a
' single transaction, runs the caller's check query in that same transaction, and shows a status
' log in a modal result window. The click handler checks the accounting type, runs three
' orphan-record queries and adds one message row to DTGridTest for each finding. The
' SqlUserComboBox handler calls reload_user_mappings, which uses spr_role to turn role rows into
' check columns in sqlroledbusr.
Imports DbManLib
Imports System.Data.SqlClient
Imports System.Convert

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns DialogResult values converted to Byte. Cancel means the first dialog was cancelled.
    ''' OK means the user declined or aborted, the repair threw, or the check query still found
    ''' rows. None (0) means the repair ran and the check came back empty. A RodzajNaprawy value
    ''' outside 1 to 4 commits an empty transaction and returns None. sqlSzukaj is expected to
    ''' return rows only when problems remain.
    ''' </summary>
    Private Function proba_naprawy(ByVal myconn As SqlConnection, ByVal RodzajNaprawy As Byte, ByVal sqlSzukaj As String, ByVal tekstNaprawa As String) As Byte
        ' RodzajNaprawy 1=vat, 2=magruch, 3=tw_stan.st_Stan, 4=Nowa naprawa stanow

        Dim sSQL1 As String = "UPDATE dbo.dok_MagRuch " +
            "SET mr_Pozostalo=CASE WHEN (mr_Ilosc-(select ISNULL (sum(ISNULL (rr.mr_ilosc,0)),0) from dok_magruch rr WHERE rr.mr_doid = r.mr_id))<0 THEN 0 " +
            "ELSE (mr_Ilosc-(select ISNULL (sum(ISNULL (rr.mr_ilosc,0)),0) from dok_magruch rr WHERE rr.mr_doid = r.mr_id)) END " +
            "FROM dbo.dok_MagRuch r WHERE mr_MagId IS NOT NULL And " +
            "r.mr_Pozostalo<>(mr_Ilosc-(select ISNULL (sum(ISNULL (rr.mr_ilosc,0)),0) from dok_magruch rr WHERE rr.mr_doid = r.mr_id)) "
        ' Used for RodzajNaprawy 3. It sets each stock row to the sum of mr_pozostalo over
        ' movements with the same warehouse and item, or 0 when there are none. Only rows whose
        ' value differs are touched.
        Dim sSQL2 As String = "UPDATE tw_stan SET tw_stan.st_Stan = isnull( (select sum( mr_pozostalo ) FROM dbo.dok_magruch r WHERE r.mr_magid = tw_stan.st_magid And r.mr_towid = tw_stan.st_towid ), 0) " + NewLine(1) +
    " WHERE tw_stan.st_Stan <> isnull( (select sum( mr_pozostalo ) FROM dbo.dok_magruch r WHERE r.mr_magid = tw_stan.st_magid And r.mr_towid = tw_stan.st_towid ), 0)"
        ' Used for RodzajNaprawy 4. It recomputes stock from raw quantities rather than
        ' mr_Pozostalo: for each warehouse and item, the sum of mr_Ilosc minus the sum of
        ' quantities in rows whose mr_doid points at those movements. Negatives are clamped to 0.
        ' For example, P totals 12 and W totals 2 give 10, while P 3 and W 5 give 0. The LEFT JOIN
        ' sets stock rows with no movements to 0.
        Dim sSQL4 As String = "UPDATE S SET S.st_Stan = CASE WHEN ISNULL (MG.Stan, 0)<0 THEN 0 ELSE ISNULL (MG.Stan, 0) END " + NewLine(1) +
            "FROM dbo.tw_Stan S LEFT JOIN ( " + NewLine(1) +
            "           SELECT mr_MagId, mr_TowId, SUM (P)-SUM (W) as Stan FROM ( " + NewLine(1) +
            "             SELECT R.mr_TowId, R.mr_MagId, R.mr_Ilosc as P, (select ISNULL (sum(ISNULL (rr.mr_ilosc,0)),0) from dok_magruch rr WHERE rr.mr_doid = r.mr_id) as W " + NewLine(1) +
            "             FROM dbo.dok_MagRuch R WHERE R.mr_MagId IS NOT NULL) ZZ GROUP BY mr_MagId, mr_TowId " + NewLine(1) +
            "          ) AS MG ON (S.st_TowId=MG.mr_Towid AND S.st_MagId=MG.mr_MagId) " + NewLine(1) +
            "WHERE S.st_Stan<>ISNULL (MG.Stan, 0)"
        ' Sets st_stanRez to the quantity on positions of dok_typ 16 documents with a stock flag,
        ' ignoring ob_TowRodzaj 2. It subtracts positions on dok_typ 11 documents linked through
        ' dok_DoDokId to a type 16, subtype 1, status 8 document. For example, 5 reserved and 2 on
        ' linked documents give 3. This result is not clamped, so it can go negative.
        Dim sSQL5 As String = "UPDATE S SET st_stanRez=ISNULL (rst_RezOK,0) FROM dbo.tw_Stan S LEFT JOIN ( " + NewLine(1) +
            "    SELECT ob_TowId, ob_MagId, SUM (R) as rst_RezOK FROM " + NewLine(1) +
            "       (select ob_TowId, ob_MagId, isnull(ob_iloscmag,0) As R FROM dok_pozycja p JOIN dok__dokument d On p.ob_dokhanid = d.dok_id " + NewLine(1) +
            "          where d.dok_typ=16 And d.dok_jestruchmag = 1 And p.ob_TowRodzaj<>2 " + NewLine(1) +
            "        union all select ob_TowId, ob_MagId, -1*isnull(ob_iloscmag,0) As R from dok_pozycja p join dbo.dok__Dokument w On p.ob_DokMagId = w.dok_id " + NewLine(1) +
            "                  join dbo.dok__Dokument z On (w.dok_DoDokId=z.dok_id And z.dok_typ=16 And z.dok_Podtyp=1 And z.dok_JestRuchMag = 1 And z.dok_StatusEx=8) WHERE w.dok_Typ=11 AND p.ob_TowRodzaj<>2) As ZR GROUP BY ob_TowId, ob_MagId " + NewLine(1) +
            "   ) AS R ON (R.ob_TowId=S.st_TowId AND R.ob_MagId=S.st_MagId) WHERE st_stanRez<>ISNULL (rst_RezOK,0)"
        ' Deletes VAT rows whose document has a type outside the listed set, as well as rows whose
        ' document no longer exists.
        Dim sSQL6 As String = "DELETE FROM dbo.dok_vat WHERE vt_dokId IN (SELECT dok_id FROM dbo.dok__dokument WHERE dok_typ Not IN (1,2,3,4,5,6,14,21,62)) " +
            "Or vt_dokId Not IN (SELECT dok_id FROM dbo.dok__dokument)"

        ' Yes runs the repair, No returns OK without changes, and Cancel returns Cancel. The
        ' default button is No, so pressing Enter never starts a repair.
        Dim okno As DialogResult = JR.Utils.GUI.Forms.FlexibleMessageBox.Show(tekstNaprawa + "<cr>Wybranie opcji <b>Anuluj</b> przerywa naprawę danych i pozwala skopiować wynik naprawy", "Naprawa danych", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
        If okno = DialogResult.Yes Then

            ' 1. Spytanie czy jest wykonana archiwizacja danych
            If MsgBox("Czy wykonano archiwizację danych ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "CynoZa") = MsgBoxResult.No Then Return DialogResult.OK

            ' 2. sprawdzanie czy nikt nie pracuje na bazie
            If pracuje_subiekt(myconn, CStr(podmioty.Rows(cmb_pdm5_TestDane.SelectedIndex).Item("pd_licEmail")), True) = True Then
                ' Runs only when pracuje_subiekt reports other users on the database. This first
                ' warning defaults to No, and No aborts.
                If JR.Utils.GUI.Forms.FlexibleMessageBox.Show("<c><b>UWAGA !!!!</b> Na bazie pracują inne osoby. Naprawa danych w takiej sytuacji<cr>może spowodować jeszcze większe uszkodzenia danych<cr><cr><b>Czy mimo to chcesz wykonać naprawę bazy danych ?</b>", "OSTRZEŻENIE", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    ' The second warning asks whether to abandon and defaults to Yes. Any answer
                    ' other than an explicit No aborts with OK.
                    If JR.Utils.GUI.Forms.FlexibleMessageBox.Show("<c>Naprawa danych stanów magazynowych podczas pracy inncyh osób na bazie<cr>danych spowoduje wzorst ilości błędów zamiast ich naprawy<cr><cr><b>Czy checsz zaniechać naprawy danych ?</b>", "OSTRZEŻENIE", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) <> DialogResult.No Then
                        Return DialogResult.OK
                    End If
                Else
                    Return DialogResult.OK
                End If
            End If
            ' 3. Poprawki

            Dim win_opis As New result
            Dim komunikat As String

            ' The result window's text box collects the whole log, and its final line ends with an
            ' OK or error suffix.
            win_opis.tx_Opis.Text = "Status naprawy danych......." + NewLine(1) + NewLine(1)

            ' Starts as Nothing so the Catch block can tell whether a transaction exists before it
            ' tries a rollback, for example when Open itself fails.
            Dim trans As SqlTransaction = Nothing
            Dim cmdDefault As SqlCommand
            ' Only one repair branch runs per call, so this table holds just that branch's check
            ' result.
            Dim rs_Errors As New DataTable
            Dim wynik As DialogResult

            Try
                ' The connection is opened if needed but is not closed here, so it stays with the
                ' caller.
                If myconn.State <> ConnectionState.Open Then myconn.Open()
                trans = myconn.BeginTransaction()
                cmdDefault = New SqlCommand
                ' None marks success; every failure path below overwrites it with OK.
                wynik = DialogResult.None

                If RodzajNaprawy = 1 Then
                    win_opis.tx_Opis.AppendText("Naprawa błędnych powiązań dokumentów z tabelą VAT....")
                    cmdDefault.Connection = myconn
                    cmdDefault.CommandText = sSQL6
                    ' Allows the full-table statements up to 7200 seconds, which is two hours.
                    cmdDefault.CommandTimeout = 7200
                    cmdDefault.CommandType = CommandType.Text
                    cmdDefault.Transaction = trans
                    cmdDefault.ExecuteNonQuery()
                    ' sprawdzenie czy wszystkie dokumenty mają powiązania z tabela vat
                    If sql_Select(myconn, True, rs_Errors, sqlSzukaj, "Błąd sprawdzania powiązań dokumentów z VAT", trans, 1500, Nothing) = False Then wynik = DialogResult.OK
                    ' The check runs inside the uncommitted transaction, so it sees the repair's
                    ' changes. Either a failed query or any remaining row marks the result as an
                    ' error.
                    If rs_Errors.Rows.Count > 0 Then
                        wynik = DialogResult.OK
                        win_opis.tx_Opis.AppendText("Nie udało się automatycznie naprawić wszystkich błędów.")
                    End If
                End If
                If RodzajNaprawy = 2 Then
                    win_opis.tx_Opis.AppendText("Naprawa błędnych zapisów o ruchach w magazynie.....")
                    cmdDefault.Connection = myconn
                    ' sSQL1 sets mr_Pozostalo to mr_Ilosc minus the quantities of rows whose
                    ' mr_doid points at it, clamped at 0. For example, 10 with dependents 3 and 4
                    ' gives 3, and 10 with dependents totalling 12 gives 0. Only rows with a
                    ' warehouse are affected.
                    cmdDefault.CommandText = sSQL1
                    cmdDefault.CommandTimeout = 7200
                    cmdDefault.CommandType = CommandType.Text
                    cmdDefault.Transaction = trans
                    cmdDefault.ExecuteNonQuery()
                    If sql_Select(myconn, True, rs_Errors, sqlSzukaj, "Błąd sprawdzania zapisów o błędnych ruchach w magazynie", trans, 1500, Nothing) = False Then wynik = DialogResult.OK
                    If rs_Errors.Rows.Count > 0 Then
                        wynik = DialogResult.OK
                        win_opis.tx_Opis.AppendText("Nie udało się automatycznie naprawić wszystkich błędów.")
                    End If
                End If

                ' Both kinds fix reservations first and then stock levels. Kind 3 trusts the
                ' existing mr_Pozostalo values, while kind 4 recomputes stock from quantities.
                If RodzajNaprawy = 3 Or RodzajNaprawy = 4 Then

                    win_opis.tx_Opis.AppendText("Naprawa błędnych zapisów o stanach rezerwacji, ")
                    cmdDefault.Connection = myconn
                    cmdDefault.CommandText = sSQL5
                    cmdDefault.CommandTimeout = 7200
                    cmdDefault.CommandType = CommandType.Text
                    cmdDefault.Transaction = trans
                    cmdDefault.ExecuteNonQuery()

                    win_opis.tx_Opis.AppendText("Naprawa błędnych zapisów o stanach magazynowych.....")
                    cmdDefault.Connection = myconn
                    cmdDefault.CommandText = If(RodzajNaprawy = 3, sSQL2, sSQL4)
                    cmdDefault.CommandTimeout = 7200
                    cmdDefault.CommandType = CommandType.Text
                    cmdDefault.Transaction = trans
                    cmdDefault.ExecuteNonQuery()

                    If sql_Select(myconn, True, rs_Errors, sqlSzukaj, "Błąd sprawdzania zapisów o stanie magazynowym", trans, 1500, Nothing) = False Then wynik = DialogResult.OK
                    If rs_Errors.Rows.Count > 0 Then
                        wynik = DialogResult.OK
                        win_opis.tx_Opis.AppendText("Nie udało się automatycznie naprawić wszystkich błędów.")
                    End If
                End If
                ' The commit happens even when the check still returned rows, so partial repairs
                ' are kept and only reported as errors.
                trans.Commit()
                cmdDefault.Dispose()
            Catch ex As Exception
                komunikat = ex.Message
                ' The rollback has its own Try so that a failing rollback, such as on a broken
                ' connection, cannot hide the original message passed to blad.
                Try : If trans IsNot Nothing Then trans.Rollback()
                Catch : End Try
                Call blad("Błąd naprawy danych. Opis błędu: " & komunikat, Nothing, Nothing, Nothing)
                wynik = DialogResult.OK
            End Try

            ' A single suffix completes the log line started by whichever branch ran.
            If wynik = DialogResult.OK Then
                win_opis.tx_Opis.AppendText("...Błąd" + NewLine(1))
            Else
                win_opis.tx_Opis.AppendText("...OK" + NewLine(1))
            End If
            win_opis.bt_zamknij.Show()
            win_opis.bt_zamknij.Focus()
            ' Shows the log modally with its close button visible, so the user can read or copy
            ' the outcome before the function returns.
            win_opis.ShowDialog(Me)
            win_opis.Dispose()
            ' Returns focus to the main form after the modal window closes.
            Me.Activate()
            rs_Errors.Dispose()

            Return wynik
        ElseIf okno = DialogResult.No Then
            Return DialogResult.OK
        Else
            Return DialogResult.Cancel
        End If


    End Function

    ''' <summary>
    ''' The tooltip lists the three checks that the click handler runs.
    ''' </summary>
    Private Sub bt_test_dekr_vat_mouseover(sender As Object, e As EventArgs) Handles bt_test_dekr_vat.MouseHover
        tipshowtbc(bt_test_dekr_vat, "Sprawdzane" + NewLine(1) +
                "1. Powiązania" + NewLine(1) +
                "  dekretów" + NewLine(1) +
                "  z zapisami w" + NewLine(1) +
                "  Ewidencji VAT" + NewLine(1) +
                "2. Puste Dekrety" + NewLine(1) +
                "3. Puste zapisy w" + NewLine(1) +
                "  Ewidencji VAT", True)
    End Sub

    ''' <summary>
    ''' Guards on login and entity selection, opens a connection named after the entity's
    ''' pd_licEmail value and requires the accounting type to be 3. It then runs three read-only
    ''' checks and adds one grid message for each offending row. The progress bar moves to 33, 66
    ''' and 100 after the checks, and every early exit closes and disposes the connection.
    ''' </summary>
    Private Sub bt_test_dekr_vat_Click(sender As Object, e As EventArgs) Handles bt_test_dekr_vat.Click

        ' Sprawdza czy np mogły być inne metody używane do kasowania dokumentów które powodują puste zapisy w dkr_pozycja
        ' oraz puste zapisy w dkr_dokumenty 

        Dim myconn As SqlConnection
        Dim zapyt As String
        ' One table is reused for the type query and all three checks, and each loop reads it
        ' right after its own query.
        Dim rs_Log As New DataTable
        Dim wiersz As DataRow
        Dim wrs As DataRow

        ' Sprawdzenie czy operator jest zalogowany
        If Not bZalogowano Then
            tipshowtbc(bt_test_dekr_vat, "Nie zalogowano" + NewLine(1) + "do SQLa", True)
            Exit Sub
        End If

        If cmb_pdm5_TestDane.SelectedIndex = -1 Then
            tipshowtbc(bt_test_dekr_vat, "Nie jest" + NewLine(1) + "wybrany" + NewLine(1) + "podmiot", True)
            Exit Sub
        End If

        LicenseCountLabel.Visible = False
        lb_il_wpisow.Visible = False

        ' Połączenie z SQLem
        myconn = NewSqlConn(podmioty.Rows(cmb_pdm5_TestDane.SelectedIndex).Item("pd_licEmail").ToString.Trim, 0)

        ' The accounting type is read from the entity row with pd_id 1.
        zapyt = "SELECT pd_TypKsiegowosci from dbo.pd__Podmiot WHERE pd_id=1"

        Me.Cursor = Cursors.WaitCursor
        ' A failed read restores the cursor and releases the connection before leaving.
        If sql_Select(myconn, True, rs_Log, zapyt, "Błąd wykonania odczytu danych księgowości", Nothing, 1500, Nothing) = False Then
            Me.Cursor = Cursors.Default
            myconn.Close()
            myconn.Dispose()
            Exit Sub
        End If
        Me.Cursor = Cursors.Default
        ' Exactly one row is required. Zero or several rows, or any type other than 3, stop the
        ' test with a tooltip.
        If rs_Log.Rows.Count = 1 Then
            If rs_Log.Rows(0).Item("pd_TypKsiegowosci") <> 3 Then
                tipshowtbc(bt_test_dekr_vat, "Nie jest" + NewLine(1) + "uruchomiony" + NewLine(1) + "Rewizor GT", True)
                myconn.Close()
                myconn.Dispose()
                Exit Sub
            End If
        Else
            tipshowtbc(bt_test_dekr_vat, "Nie jest uruchomiony" + NewLine(1) + "Rewizor GT", True)
            myconn.Close()
            myconn.Dispose()
            Exit Sub
        End If

        ProgressBar.Visible = True
        ProgressBar.Value = 0
        MainStatusStrip.Refresh()

        ' Sprawdzenie dla każdego typu tabel czy nie powstał dekret bez wpisu w tabele source
        zapyt = "SELECT dkr_ID, dkr_NrPelny, dkr_DataDekretacji, robr_Symbol " +
            "FROM dbo.dkr__Dokument " +
            "INNER JOIN pd_RokObrotowy ON robr_id=dkr_IdRoku WHERE dkr_TypObiektu>0 And dkr_IdObiektu Not IN (SELECT ev_Id FROM dbo.vat__EwidVAT) " +
            "ORDER BY robr_Symbol, dkr_DataDekretacji"
        ' First check: decrees with a positive object type whose object id matches no VAT register
        ' entry, ordered by fiscal year symbol and then by decree date.
        If sql_Select(myconn, True, rs_Log, zapyt, "Błąd wykonania testu", Nothing, 1500, Nothing) = False Then
            myconn.Close()
            myconn.Dispose()
            Exit Sub
        End If
        ' The message table is rebuilt with a single string column on every run, so findings from
        ' an earlier run or another entity do not remain.
        DTGridTest.Clear()
        DTGridTest.Rows.Clear()
        DTGridTest.Columns.Clear()
        DTGridTest.Columns.Add("Wiadomość", System.Type.GetType("System.String"))
        grid_test.DataSource = Me.DTGridTest

        For Each wiersz In rs_Log.Rows
            wrs = DTGridTest.NewRow()
            ' The date is formatted by dateconvtxt, and the row id is appended so the record can
            ' be found directly.
            wrs("Wiadomość") = "Brak powiązanych zapisów VAT dla dekretu:  " + wiersz("dkr_NrPelny") + "  z roku:  " + wiersz("robr_symbol") + "     Data: " + dateconvtxt(wiersz("dkr_DataDekretacji")) + "       dkr_id=" + wiersz("dkr_id").ToString
            DTGridTest.Rows.Add(wrs)
        Next
        ProgressBar.Value = 33

        zapyt = "SELECT dkr_ID, dkr_NrPelny, dkr_DataDekretacji, robr_Symbol " +
            "FROM dbo.dkr__Dokument " +
            "INNER JOIN pd_RokObrotowy ON robr_id=dkr_IdRoku WHERE dkr_id Not IN (SELECT DISTINCT dko_IdDokumentu FROM dkr_Pozycja WHERE dko_Status IN (1,3)) " +
            "ORDER BY robr_Symbol, dkr_DataDekretacji"
        ' Second check: decrees with no position whose dko_Status is 1 or 3, which counts them as
        ' empty decrees.
        If sql_Select(myconn, True, rs_Log, zapyt, "Błąd wykonania testu", Nothing, 1500, Nothing) = False Then
            myconn.Close()
            myconn.Dispose()
            Exit Sub
        End If
        For Each wiersz In rs_Log.Rows
            wrs = DTGridTest.NewRow()
            wrs("Wiadomość") = "Brak pozycji dla dekretu (pusty dekret):  " + wiersz("dkr_NrPelny") + "  z roku:  " + wiersz("robr_symbol") + "     Data: " + dateconvtxt(wiersz("dkr_DataDekretacji")) + "       dkr_id=" + wiersz("dkr_id").ToString
            DTGridTest.Rows.Add(wrs)
        Next
        ProgressBar.Value = 66

        zapyt = "SELECT ev_id, ev_NrDokumentu, ev_DataWpisu, ev_NazwaKh, te_Nazwa " +
                "FROM dbo.vat__EwidVAT INNER JOIN dbo.sl_TypEwidVAT ON ev_IdTypuEwidVAT=te_Id " +
                "WHERE ev_id Not IN (SELECT DISTINCT dv_IdEwidVAT FROM dbo.vat_DaneVAT) " +
                "ORDER BY ev_DataWpisu"
        ' Third check: VAT register entries with no VAT data row. They are joined to the register
        ' type for its name and ordered by entry date.
        If sql_Select(myconn, True, rs_Log, zapyt, "Błąd wykonania testu", Nothing, 1500, Nothing) = False Then
            myconn.Close()
            myconn.Dispose()
            Exit Sub
        End If
        For Each wiersz In rs_Log.Rows
            wrs = DTGridTest.NewRow()
            ' Builds the message from the document number, entry date, register name, counterparty
            ' name and entry id.
            wrs("Wiadomość") = "Brak pozycji dla wpisu w Ewidencji VAT (pusty zapis):  Dokument: " + wiersz("ev_NrDokumentu") +
                "  z " + dateconvtxt(wiersz("ev_DataWpisu")) + "  Ewidencja: " + wiersz("te_Nazwa") + "   Firma: " + wiersz("ev_NazwaKh") + "    ev_id=" + wiersz("ev_id").ToString
            DTGridTest.Rows.Add(wrs)
        Next

        ProgressBar.Value = 100
        MainStatusStrip.Refresh()
        ProgressBar.Visible = False
        myconn.Close()
        myconn.Dispose()
        tipshowtbc(bt_test_dekr_vat, "Wykonane....", True)
        ' After closing, pooled connections are released so that no idle connection to the entity
        ' database stays open.
        SqlConnection.ClearAllPools()

    End Sub

    ''' <summary>
    ''' Pads the year to four digits and the month and day to two each, giving a year-month-day
    ''' string that is independent of the current culture.
    ''' </summary>
    Private Function dateconvtxt(ByVal p_in As Date) As String
        Return p_in.Year.ToString("0000").Trim + "-" + p_in.Month.ToString("00").Trim + "-" + p_in.Day.ToString("00").Trim
    End Function

    ''' <summary>
    ''' Returns False when DTsqlUsers has no columns or the sp_helplogins call fails, and True after
    ''' refilling sqlroledbusr. The procedure's second result set has one row for each database user
    ''' entry and each role membership, tagged by UserOrAlias. These rows are folded into one
    ''' sqlroledbusr row per database.
    ''' </summary>
    Private Function reload_user_mappings() As Boolean

        If DTsqlUsers.Columns.Count < 1 Then Return False
        Dim SschemasList As New DataSet
        Dim DTLoginsSchemas As DataTable 'SchemasList.Tables(0)
        Dim DTUserMappings As DataTable 'SchemasList.Tables(1)

        ProgressBar.Value = 0
        ProgressBar.Visible = True
        MainStatusStrip.Refresh()

        Dim myconn As SqlConnection = NewSqlConn("master", 0)
        Try
            If myconn.State <> ConnectionState.Open Then myconn.Open()

            Dim adapter As SqlDataAdapter
            adapter = New SqlDataAdapter("sp_helplogins", myconn)
            adapter.SelectCommand.CommandType = CommandType.StoredProcedure
            ' The selected login's name is passed as the pattern, so each database row and role
            ' row from sp_helplogins belongs to that login.
            adapter.SelectCommand.Parameters.AddWithValue("@LoginNamePattern", DTsqlUsers.Rows(SqlUserComboBox.SelectedIndex).Item("Name").ToString)
            adapter.Fill(SschemasList)

            DTLoginsSchemas = SschemasList.Tables(0)
            DTUserMappings = SschemasList.Tables(1)

            myconn.Close()
        Catch ex As Exception
            ' On failure the connection is disposed here. On success it is only closed.
            If myconn IsNot Nothing Then myconn.Dispose()
            blad("Błąd odczytu danych user mappings dla użytkownika. " + ex.Message, Nothing, Nothing, Nothing)
            Return False
        End Try

        ProgressBar.Value = 80
        MainStatusStrip.Refresh()

        sqlroledbusr.Rows.Clear()
        Dim spremek As DataRow = Nothing
        Dim bazayROb As String = ""
        Dim wrs As DataRow = Nothing

        Dim ilwierszy As Integer = 0

        Dim IluUserMappings As Integer = DTUserMappings.Rows.Count

        For Each wrs In DTUserMappings.Rows
            ' Progress moves from 80 towards 100 in proportion to the rows done. For example, 5
            ' rows give 80, 84, 88, 92 and 96. An empty result skips the loop, so no division by
            ' zero happens.
            ProgressBar.Value = 80 + Int(ilwierszy / IluUserMappings * 20)
            ilwierszy = ilwierszy + 1

            ' A new output row starts when DBName changes, and the previous row is added first.
            ' This relies on each database's rows being contiguous; otherwise a database would get
            ' more than one output row.
            If bazayROb <> wrs("DBName") Then
                If bazayROb <> "" Then sqlroledbusr.Rows.Add(spremek)
                spremek = sqlroledbusr.NewRow
                bazayROb = wrs("DBName")
                spremek("Nazwa Bazy") = bazayROb
            End If

            ' Only the row tagged User supplies the database user name. Other rows only contribute
            ' roles.
            If wrs("UserOrAlias").ToString.Trim.ToUpper = "User".ToUpper Then
                spremek("UserName") = wrs("UserName")
            End If

            ' When spr_role returns a non-empty value, that text is used as a column name in
            ' sqlroledbusr and the column is set to 1. The text must therefore match a column in
            ' sqlroledbusr.
            If spr_role(wrs("UserName")) <> "" Then
                spremek.Item(spr_role(wrs("UserName"))) = 1
            End If

        Next
        ' Adds the last database's row, which the loop itself never adds.
        If Not spremek Is Nothing Then sqlroledbusr.Rows.Add(spremek)

        ProgressBar.Value = 100
        ProgressBar.Visible = False
        MainStatusStrip.Refresh()
        SschemasList.Dispose()
        DTLoginsSchemas.Dispose()
        DTUserMappings.Dispose()
        Return True

    End Function

    ''' <summary>
    ''' Unchecks the first sqlrole.Rows.Count items of chl_uprawnienia, so the list needs at least
    ''' that many items. It also clears the database selection and reloads the mappings, ignoring
    ''' the returned success flag.
    ''' </summary>
    Private Sub cmb_sqlusr_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SqlUserComboBox.SelectedIndexChanged

        ' Sprawdzenie czy operator jest zalogowany
        If Not bZalogowanoSQL Then
            tipshowtbc(SqlUserComboBox, "Nie zalogowano" + NewLine(1) + "do SQLa", True)
            Exit Sub
        End If
        If SqlUserComboBox.SelectedIndex < 0 Then
            tipshowtbc(SqlUserComboBox, "Nie wybrany użytkownik", True)
            Exit Sub
        End If
        For i = 0 To sqlrole.Rows.Count - 1
            chl_uprawnienia.SetItemCheckState(i, CheckState.Unchecked)
        Next
        SqlDatabaseComboBox.SelectedIndex = -1

        reload_user_mappings()

    End Sub

    ''' <summary>
    ''' Compares the name case-insensitively against every DBFixedRole in sqlrole and returns its
    ''' Description, with "Administrators" shortened to "Admin.". The result is empty when nothing
    ''' matches; if several rows match, the last one wins.
    ''' </summary>
    Public Function spr_role(ByVal rt As String) As String

        Dim rola As String = ""
        For Each spremek As DataRow In sqlrole.Rows
            If rt.ToUpper = spremek("DBFixedRole").ToString.ToUpper Then
                rola = spremek("Description").ToString.Replace("Administrators", "Admin.")
            End If
        Next
        Return rola

    End Function
End Class
