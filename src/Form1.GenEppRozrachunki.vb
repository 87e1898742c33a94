' Implements the form's handlers for exporting outstanding settlements to an EPP file, listing SQL
' sessions on a chosen database, closing the program and checking for other sessions on a
' database. The export button checks the UI state and picks a warehouse row. It then calls
' gen_epp_rozrachunkowe, which opens its own connection, reads the filtered nz__Finanse rows plus
' a matching distinct contractor list, and passes both to ZapiszEPPRozrachunkowe together with
' that connection and the progress bar. The connection is closed in gen_epp_rozrachunkowe once
' writing ends, whatever the result. Small helpers set FinDokument properties and switch a
' contractor's blocked flag.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.IO.Compression
Imports System.Text.RegularExpressions
Imports InsERT
Imports System.Windows.Forms

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Disable Warning IDE1006 ' style nazewnictwa
#Enable Warning IDE1006 ' style nazewnictwa

    Private Sub UstawFinWartoscPoczatkowa(ByRef oFin As FinDokument, ip25_KwotaVATWalPozostalo As Decimal)
        'WAŻNE WAŻNE!!
        'Potrzebne do tego, aby móc zaksięgować ponownie, wcześniej usuniętą BezPozycyjnie FZ z KDPZ ! 
        'Bez tego ustawienia wartość WalutaVatPozostala wychodzi po stronie błędnej !! 
        oFin.WartoscVatPoczatkowaWaluta = ip25_KwotaVATWalPozostalo
    End Sub

    Private Sub UstawPodzielonaPlatnosc(ByRef oFin As FinDokument)
        oFin.PodzielonaPlatnosc = True
    End Sub

    ''' <summary>
    ''' Reads the contractor's current kh_zablokowany and returns that earlier state, or False when
    ''' the read fails or no row exists. Passing the returned value back in later restores the
    ''' original flag.
    ''' </summary>
    Private Function odblokuj_zablokuj_kh(myconn As SqlConnection, khid As Integer, zablokowany As Boolean) As Boolean
        Dim cZba As Boolean = False
        Dim dtKH As New DataTable
        If sql_Select(myconn, True, dtKH, "SELECT kh_id, kh_zablokowany FROM dbo.kh__kontrahent WHERE kh_id=" & khid.ToString, "Błąd odczytu danych kontrahenta. Informacja o zablokowaniu") Then
            If dtKH.Rows.Count > 0 Then
                cZba = CBool(dtKH.Rows(0)("kh_zablokowany"))
                ' The UPDATE runs only when the requested state differs, so a contractor already
                ' in that state is left alone.
                If zablokowany <> cZba Then
                    sql_Exec(myconn, True, "UPDATE dbo.kh__kontrahent SET kh_zablokowany=" & If(zablokowany, "1", "0") & " WHERE kh_id=" & khid.ToString, "Błąd wykonania skryptu SQL.")
                End If
            End If
        End If
        Return cZba
    End Function

    Private Sub bt_gen_epp_rozr_Click(sender As Object, e As EventArgs) Handles bt_gen_epp_rozr.Click
        Dim mag1 As DataRow = Nothing
        ' While an operation is running the click is ignored with no message. Every later check
        ' shows a tooltip on the button instead.
        If WTrakcieOperacji Then Exit Sub

        If bgwLogResult_work Then
            tipshowtbc(bt_gen_epp_rozr, "Trwa inna operacja", True)
            Exit Sub
        End If

        If Not bZalogowano Then
            tipshowtbc(bt_gen_epp_rozr, "Nie zalogowano do SQLa", True)
            Exit Sub
        End If

        If cmb_pdm4_eppExport.SelectedIndex = -1 Then
            tipshowtbc(bt_gen_epp_rozr, "Nie jest wybrany podmiot/magazyn", True)
            Exit Sub
        End If

        If String.IsNullOrEmpty(tx_file.Text.Trim()) Then
            tipshowtbc(bt_gen_epp_rozr, "Brak nazwy pliku", True)
            Exit Sub
        End If
        ' If several rows have mag_glowny set, the last one found is used.
        For i As Integer = 0 To magepp.Rows.Count - 1
            If CBool(magepp.Rows(i)("mag_glowny")) Then
                mag1 = magepp.Rows(i)
            End If
        Next

        ' Falls back to the first warehouse row when none is flagged as main. With no rows at all,
        ' mag1 stays Nothing and the error message is shown.
        If mag1 Is Nothing And magepp.Rows.Count > 0 Then
            mag1 = magepp.Rows(0)
        End If

        ' gen_epp_rozrachunkowe declares no return type, so it returns Object and CBool converts
        ' the Boolean inside it.
        If Not mag1 Is Nothing AndAlso CBool(gen_epp_rozrachunkowe(podmioty.Rows(cmb_pdm4_eppExport.SelectedIndex),
                                                             mag1,
                                                             tx_file.Text.Trim(),
                                                             cb_nal.Checked,
                                                             cb_zob.Checked,
                                                             cb_snal.Checked,
                                                             cb_szob.Checked)) Then
            MsgBox("Gotowe....", MsgBoxStyle.Information, Reg_Proj)
            ProgressBar.Value = 100
        Else
            MsgBox("Błąd....", MsgBoxStyle.Information, Reg_Proj)
            ProgressBar.Value = 100
        End If

    End Sub

    ''' <summary>
    ''' The four flags choose which nzf_Typ groups go into the export: Nal adds 39, Zob adds 40,
    ''' SZob adds 42, 18 and 20, and SNal adds 41, 17 and 19. Returns False when the user declines
    ''' to overwrite or either read fails. Otherwise it returns the result of writing the file.
    ''' </summary>
    Private Function gen_epp_rozrachunkowe(rw_podmiot As DataRow, rw_magazyn As DataRow, FileNameEPP As String, Nal As Boolean, Zob As Boolean, SNal As Boolean, SZob As Boolean)

        Dim dt As New DataTable
        Dim dt_Kh As New DataTable
        Dim myconn1 As SqlConnection
        Dim result As Boolean = True

        If System.IO.File.Exists(FileNameEPP) Then
            ' DefaultButton2 makes "No" the default, so pressing Enter keeps the existing file.
            Dim qp = MsgBox("Podany plik " & FileNameEPP & " istnieje. Czy go nadpisać ?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "Pytanie")
            If qp = MsgBoxResult.No Then
                dt.Dispose()
                dt_Kh.Dispose()
                Return False
            End If
        End If


        Dim wersja_baz As Integer = Wspolne_RALSAZA.WersjaGT(rw_podmiot("pd_Wersja").ToString())

        ' Maps the database version onto a collection-handler index. For example, 5200 gives 0,
        ' 5500 gives 1 and 6000 gives 2.
        Dim wersja_baz_nr As Byte = If(wersja_baz >= 5300, If(wersja_baz >= 5900, 2, 1), 0) 'parametr potrzebny do przy szukanie prawidłowego handlera do utworzenia wersji kolekcji

        If True Then
            myconn1 = NewSqlConn(rw_podmiot("pd_licEmail").ToString().Trim(), -1)
            If myconn1.State <> ConnectionState.Open Then myconn1.Open()

            ProgressBar.Value = 0
            ProgressBar.Visible = True

            Dim InsertSQL As String

            InsertSQL = "SELECT K.kh_id, K.kh_symbol, A.adr_NIP, N.*, A.adr_Nazwa, A.adr_NazwaPelna, A.adr_Adres, A.adr_Miejscowosc, A.adr_Kod, A.adr_Telefon, K.kh_Jednorazowy, G.kat_Nazwa, FL.flg_Text FROM dbo.nz__Finanse N " & NewLine(1)
            InsertSQL = InsertSQL & "LEFT JOIN dbo.kh__Kontrahent K ON nzf_IdObiektu=kh_id LEFT JOIN dbo.adr__Ewid A ON A.adr_TypAdresu=1 And K.kh_id=A.adr_IdObiektu " & NewLine(1)
            InsertSQL = InsertSQL & "LEFT JOIN dbo.sl_Kategoria G ON G.kat_id=N.nzf_IdKategorii LEFT JOIN dbo.fl_Wartosc FW ON (FW.flw_IdObiektu=N.nzf_id AND FW.flw_IdGrupyFlag=1) LEFT JOIN dbo.fl__Flagi FL ON FW.flw_IdFlagi=FL.flg_Id " & NewLine(1)
            ' A separator is added only when an earlier group has already written codes. For
            ' example, Zob plus SNal yields "IN (40, 41, 17, 19)".
            InsertSQL = InsertSQL & "WHERE nzf_Typ IN ("
            If Nal Then
                InsertSQL = InsertSQL & "39"
            End If
            If Zob Then
                If Nal Then
                    InsertSQL = InsertSQL & ", "
                End If
                InsertSQL = InsertSQL & "40"
            End If
            If SZob Then
                If Nal Or Zob Then
                    InsertSQL = InsertSQL & ", "
                End If
                InsertSQL = InsertSQL & "42, 18, 20"
            End If
            If SNal Then
                If Nal Or Zob Or SZob Then
                    InsertSQL = InsertSQL & ", "
                End If
                InsertSQL = InsertSQL & "41, 17, 19"
            End If
            ' Keeps rows with object type 1 and a positive value in the base or foreign currency
            ' that are not fully paid (nzf_Wartosc above nzf_Splata). Types 17 to 20 are kept only
            ' when nzf_Zaliczka is non-zero.
            InsertSQL = InsertSQL & ") And nzf_TypObiektu=1 And (nzf_Wartosc>0 Or nzf_WartoscWaluta>0) And nzf_Wartosc>nzf_Splata And Not (nzf_Typ in (17,18,19,20) And nzf_Zaliczka=0)"
            ' SET LANGUAGE is a session setting, so it also applies to later statements on this
            ' connection. Rows are ordered by contractor symbol and then by nzf_Id.
            result = sql_Select(myconn1, result, dt, "SET LANGUAGE ENGLISH " & NewLine(1) & InsertSQL & " ORDER BY kh_symbol, nzf_Id", "Błąd odczytu danych z bazy SQL.")
            ' Reuses the same query as a subquery, so the contractor list holds exactly the
            ' contractors present in dt, sorted the same way.
            result = sql_Select(myconn1, result, dt_Kh, "SELECT DISTINCT kh_id, kh_symbol FROM (" & InsertSQL & ") AS AA ORDER BY kh_symbol", "Błąd odczytu danych z bazy SQL.")
            ProgressBar.Value = 5
            ' On a failed read the connection is closed and the bar hidden before returning, so no
            ' file is written.
            If result = False Then
                myconn1.Close() : myconn1.Dispose()
                ProgressBar.Visible = False
                Return False
            End If

            result = ZapiszEPPRozrachunkowe(FileNameEPP, dt, dt_Kh, wersja_baz_nr, rw_podmiot, rw_magazyn, myconn1, ProgressBar)

            ' The connection is closed here whether or not writing succeeded.
            myconn1.Close() : myconn1.Dispose()

            ProgressBar.Value = 100
            ProgressBar.Visible = False

            Return result
        End If

    End Function

    Private Sub db_usage_Click(sender As Object, e As EventArgs) Handles db_usage.Click
        db_usage_sub(True)
    End Sub

    ''' <summary>
    ''' InfoPytajSieCzyZrobic only controls the final "done" tooltip. The query itself always runs.
    ''' </summary>
    Private Sub db_usage_sub(InfoPytajSieCzyZrobic As Boolean)
        If WTrakcieOperacji Then Exit Sub

        Dim SqlBaza As String = cmb_db_SqlBaza.Text

        Dim SqlPolaczenia As String

        ' Groups the target database's sessions by host, program, Windows user, SQL login and
        ' client IP. It reports the latest login time and the number of connections in each group.
        SqlPolaczenia = "SELECT MAX (S.login_time) as 'Czas ostatniego połączenia', count (*) as 'Ilość połączeń', RTRIM (S.hostname) as 'Nazwa komputera', RTRIM (S.program_name) as 'Nazwa programu',RTRIM (S.nt_username) as 'Nazwa użytkownika', RTRIM (S.loginame) as 'Login SQL', RTRIM (D.client_net_address) as [Adres IP] "
        SqlPolaczenia = SqlPolaczenia & "FROM master.dbo.sysprocesses S INNER JOIN sys.dm_exec_connections D ON S.spid = D.session_id "
        ' The database name is put through str2sqlQuot before being placed inside db_id().
        SqlPolaczenia = SqlPolaczenia & "WHERE dbid=db_id(" & str2sqlQuot(SqlBaza, False) & ") "
        SqlPolaczenia = SqlPolaczenia & "GROUP BY RTRIM (S.hostname), RTRIM (S.program_name), RTRIM (S.nt_username), RTRIM (S.loginame), RTRIM (D.client_net_address)"

        ' Clearing this process's connection pools closes its idle pooled connections, so they do
        ' not show up in the session list.
        System.Data.SqlClient.SqlConnection.ClearAllPools()

        ' Attaches the context menu to the grid that shows the session list.
        DVgrid_log.ContextMenuStrip = CMnuKillSQL

        Dim cZba As Boolean = sql_wykonaj_baza(RodzajRaportowaniaZakonczenia.Brak, RodzajBlokadyBazy.BrakBlokadyBazy, True, db_usage, "master", SqlBaza, SqlPolaczenia, "", "", False, False, False, False)

        If DVgrid_log.Columns.Count > 0 Then
            ' The column names must match the aliases in the SELECT above. A missing column
            ' throws, and the remaining sizing steps are skipped without any message.
            Try
                DVgrid_log.Columns("Czas ostatniego połączenia").Resizable = DataGridViewTriState.NotSet
                DVgrid_log.Columns("Czas ostatniego połączenia").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                DVgrid_log.Columns("Czas ostatniego połączenia").Width = 110

                DVgrid_log.Columns("Ilość połączeń").Resizable = DataGridViewTriState.NotSet
                DVgrid_log.Columns("Ilość połączeń").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                DVgrid_log.Columns("Ilość połączeń").Width = 70

                DVgrid_log.Columns("Nazwa komputera").FillWeight = 100
                DVgrid_log.Columns("Nazwa programu").FillWeight = 150
                DVgrid_log.Columns("Nazwa użytkownika").FillWeight = 150
                DVgrid_log.Columns("Login SQL").FillWeight = 120
            Catch ex As Exception

            End Try
        End If


        If cZba AndAlso InfoPytajSieCzyZrobic Then
            Wspolne_RALSAZA.TipShowUni(DVgrid_log, ToolTip1, "Zrobione...", True, 1.5D)
        End If

    End Sub

#Disable Warning IDE1006 ' style nazewnictwa
    ''' <summary>
    ''' Closes and disposes the shared connection, ignoring any error, and then End stops the
    ''' process at once.
    ''' </summary>
    Private Sub bt_KoniecProgramu_Click(sender As Object, e As EventArgs) Handles bt_KoniecProgramu.Click
        Try

            If myConnection.State = ConnectionState.Open Then
                SqlConnection.ClearAllPools()
                myConnection.Close()
            End If
            myConnection.Dispose()
        Catch ex As Exception

        End Try
        End
    End Sub
#Enable Warning IDE1006 ' style nazewnictwa

    ''' <summary>
    ''' Returns True when other connections to DbSQL are still present and the dialog was not
    ''' confirmed with OK. If ListaPolaczen succeeds, no dialog is shown and the result is False. In
    ''' test mode the method returns False straight away.
    ''' </summary>
    Private Function pracuje_subiekt(SqlMyConn As System.Data.SqlClient.SqlConnection, DbSQL As String, Optional CzyBlokadaKrytyczna As Boolean = True) As Boolean
        Dim subiekt_pracuje As Boolean
        subiekt_pracuje = False

        Dim ZamkniencieSQLProc As New fm_ZamkniencieSQLProc
        If testy Then Return False

        ZamkniencieSQLProc.SQLConn = SqlMyConn
        ZamkniencieSQLProc.SQLDbName = DbSQL
        ZamkniencieSQLProc.SQLBlokadaKrytyczna = CzyBlokadaKrytyczna

        ' The dialog appears only when ListaPolaczen returns False, and the user decides the
        ' outcome there.
        If Not ZamkniencieSQLProc.ListaPolaczen() Then
            ZamkniencieSQLProc.ShowDialog()
            subiekt_pracuje = Not ZamkniencieSQLProc.OK
        End If
        ZamkniencieSQLProc.Close()
        ZamkniencieSQLProc.Dispose()
        Return subiekt_pracuje

    End Function

End Class
