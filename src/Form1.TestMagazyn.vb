' When the button is clicked, runs three consistency checks in a fixed order against the selected
' entity's database: document links to VAT records, remaining quantities on warehouse movement
' rows, and stock and reservation totals. Each check refills the shared DTGridTest through
' sql_Select, binds any offending rows to grid_test and can pass the same query to proba_naprawy
' with a numbered repair mode (1 to 4). A single connection is opened after the guards, and each
' Return after that point closes it, disposes it and clears the pools. The movement check's
' outcome sets bNaprawac and bkorektaPlus, which choose the third query and its repair mode.
Imports System.Data.SqlClient

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub bt_test_magazyn_Click(sender As Object, e As EventArgs) Handles bt_test_magazyn.Click
        Dim SqlConn As SqlConnection
        Dim zapytanie As String
        Dim zapytanieNP As String
        Dim zapytanieNC As String, zapytanieR As String
        ' bNaprawac starts True so the stock repair is offered by default, and bkorektaPlus starts
        ' False so the third check uses zapytanieR; the movement check can flip both.
        Dim bNaprawac As Boolean = True, bkorektaPlus As Boolean = False
        ' Set whenever any check returns rows, so the closing "no errors" tip appears only when
        ' all three checks come back empty.
        Dim bBlad As Boolean = False

        lb_il_wpisow.Visible = False

        ' Both guards return before any connection exists, so they have nothing to close.
        If Not bZalogowano Then
            TipShowUni(bt_test_magazyn, ToolTip1, "Nie zalogowano do SQLa", True, 1.5D)
            Return
        End If

        If cmb_pdm5_TestDane.SelectedIndex = -1 Then
            TipShowUni(bt_test_magazyn, ToolTip1, "Nie jest wybrany podmiot", True, 1.5D)
            Return
        End If

        ' The grid is unbound and its columns removed so that columns from a previous run do not
        ' remain beside the new result.
        grid_test.DataSource = Nothing
        grid_test.Rows.Clear()
        grid_test.Columns.Clear()
        LicenseCountLabel.Visible = False

        lb_il_wpisow.Visible = False

        ' The LEFT JOIN leaves dok_typ null when a VAT row's document is missing, so orphaned VAT
        ' rows are listed together with rows whose document type is outside the listed set.
        zapytanieNC = "SELECT d.dok_NrPelny as Numer, d.dok_DataWyst as Data, v.vt_dokid as [ID VAT] " &
                            "FROM dbo.dok_vat v " &
                            "LEFT JOIN dbo.dok__dokument d ON v.vt_dokid = d.dok_id " &
                            "WHERE d.dok_typ is null or vt_dokId in (SELECT dok_id FROM dok__dokument WHERE dok_typ NOT IN (1,2,3,4,5,6,14,21,62))"

        ' Expected remaining is mr_Ilosc minus the summed quantities of rows whose mr_doid points
        ' at this row. For example, 10 received with issues of 3 and 2 should leave 5, and a
        ' stored mr_Pozostalo of 4 lists the row. The INNER JOIN on mr_SeriaId drops rows without
        ' a series row from the check.
        zapytanie = "SELECT  M.mag_Symbol+' - '+M.mag_Nazwa as Magazyn, T.tw_Symbol as [Towar Symbol], T.tw_Nazwa as Nazwa, D.dok_NrPelny as Dokument, D.dok_DataWyst as Data, ISNULL (P.ob_DokHanLp,P.ob_DokMagLp) as LP, " & NewLine(1) &
                        "SRP.ob_NumerSeryjny as KodDostawy, " & NewLine(1) &
                 "R.mr_Ilosc-(select ISNULL (sum(ISNULL (rr.mr_ilosc,0)),0) from dok_magruch rr WHERE rr.mr_doid = r.mr_id) AS [POWINNO Pozostalo], r.mr_pozostalo as [JEST BLAD Pozostalo], " & NewLine(1) &
                        "R.mr_Ilosc as Przyjeto, (select ISNULL (sum(ISNULL (rr.mr_ilosc,0)),0) from dok_magruch rr WHERE rr.mr_doid = r.mr_id) as Wydano, R.mr_SeriaId [Id Serii], R.mr_Id [ID Wpisu mr_id] " & NewLine(1) &
                        "FROM dbo.dok_MagRuch r INNER JOIN dbo.dok_MagRuch SR ON R.mr_SeriaId=SR.mr_id INNER JOIN dbo.dok_Pozycja SRP ON SRP.ob_id=SR.mr_PozId " & NewLine(1) &
                        "LEFT JOIN dbo.tw__Towar T on T.tw_id=r.mr_TowId LEFT JOIN dbo.dok_Pozycja P ON R.mr_PozId=P.ob_Id LEFT JOIN dbo.dok__dokument D ON ISNULL (P.ob_DokHanId,P.ob_DokMagId)=D.dok_id " & NewLine(1) &
                        "LEFT JOIN dbo.sl_Magazyn M ON R.mr_MagId=M.mag_id " & NewLine(1) &
                        "WHERE R.mr_MagId IS NOT NULL AND r.mr_Pozostalo<>(R.mr_Ilosc-(select ISNULL (sum(ISNULL (rr.mr_ilosc,0)),0) from dok_magruch rr WHERE rr.mr_doid = r.mr_id)) " & NewLine(1) &
                "ORDER BY d.dok_DataWyst, R.mr_Id"


        ' Compares tw_Stan stock with MG (received minus issued per product and warehouse) and the
        ' reservation with R (type 16 quantities minus linked type 11 quantities). Each CASE shows
        ' values only for the pair that differs and NULL otherwise. DST, the sum of mr_Pozostalo,
        ' is displayed for information only. Only products that have a tw_Stan row can appear.
        zapytanieNP = "SELECT T.tw_symbol as Symbol, T.tw_nazwa as 'Nazwa towaru', M.mag_symbol + ' - '+M.mag_nazwa as Magazyn, " & NewLine(1) &
        "   CASE WHEN ISNULL (S.st_stan,0)<>ISNULL (MG.Stan,0) THEN S.st_stan ELSE NULL END as 'Stan w Subiekcie GT', " & NewLine(1) &
        "   CASE WHEN ISNULL (S.st_stan,0)<>ISNULL (MG.Stan,0) THEN ISNULL (MG.Stan,0) ELSE NULL END as 'Stan z - dostawy/wydania', " & NewLine(1) &
        "   CASE WHEN ISNULL (S.st_stan,0)<>ISNULL (MG.Stan,0) THEN ISNULL (DST.Pozostalo,0) ELSE NULL END as 'Stan z pozostalych dostaw', " & NewLine(1) &
        "   CASE WHEN ISNULL (S.st_StanRez,0)<>ISNULL (R.rst_RezOK,0) THEN ISNULL (S.st_StanRez,0) ELSE NULL END  as 'Stan Rezerwacji', " & NewLine(1) &
        "   CASE WHEN ISNULL (S.st_StanRez,0)<>ISNULL (R.rst_RezOK,0) THEN ISNULL (R.rst_RezOK,0) ELSE NULL END as 'Stan Rezerwacji prawidłowy' " & NewLine(1) &
        "FROM dbo.tw_Stan S INNER JOIN dbo.tw__Towar T ON S.st_TowId=T.tw_Id INNER JOIN dbo.sl_magazyn M ON M.mag_Id=S.st_MagId " & NewLine(1) &
        "LEFT JOIN ( " & NewLine(1) &
        "           SELECT ob_TowId as rst_TowId, ob_MagId as rst_MagId, ISNULL (SUM (R),0) as rst_RezOK FROM ( " & NewLine(1) &
        "                    select ob_TowId, ob_MagId, isnull(ob_iloscmag,0) As R FROM dok_pozycja p JOIN dok__dokument d On p.ob_dokhanid = d.dok_id " & NewLine(1) &
        "                    where d.dok_typ=16 And d.dok_jestruchmag = 1 And p.ob_TowRodzaj<>2 " & NewLine(1) &
        "                    union all select ob_TowId, ob_MagId, -1*isnull(ob_iloscmag,0) As R from dok_pozycja p join dbo.dok__Dokument w On p.ob_DokMagId = w.dok_id " & NewLine(1) &
        "                    join dbo.dok__Dokument z On (w.dok_DoDokId=z.dok_id And z.dok_typ=16 And z.dok_Podtyp=1 And z.dok_JestRuchMag = 1 And z.dok_StatusEx=8) WHERE w.dok_Typ=11 " & NewLine(1) &
        "                               and p.ob_TowRodzaj<>2) As ZR GROUP BY ob_TowId, ob_MagId " & NewLine(1) &
        "          ) AS R ON (R.rst_TowId=S.st_TowId AND R.rst_MagId=S.st_MagId) " & NewLine(1) &
        "LEFT JOIN ( " & NewLine(1) &
        "           SELECT mr_MagId, mr_TowId, SUM (P)-SUM (W) as Stan FROM ( " & NewLine(1) &
        "             SELECT R.mr_TowId, R.mr_MagId, R.mr_Ilosc as P, (select ISNULL (sum(ISNULL (rr.mr_ilosc,0)),0) from dok_magruch rr WHERE rr.mr_doid = r.mr_id) as W " & NewLine(1) &
        "             FROM dbo.dok_MagRuch R WHERE R.mr_MagId IS NOT NULL) ZZ GROUP BY mr_MagId, mr_TowId " & NewLine(1) &
        "          ) AS MG ON (S.st_TowId=MG.mr_Towid AND S.st_MagId=MG.mr_MagId) " & NewLine(1) &
        "LEFT JOIN ( " & NewLine(1) &
        vbTab & "          SELECT rr.mr_TowId, rr.mr_MagId, SUM(ISNULL (rr.mr_Pozostalo ,0)) as Pozostalo FROM dok_MagRuch rr WHERE rr.mr_MagId IS NOT NULL GROUP BY rr.mr_MagId, rr.mr_TowId " & NewLine(1) &
        " " & vbTab & vbTab & "   ) As DST ON (S.st_TowId=DST.mr_Towid AND S.st_MagId=DST.mr_MagId) " & NewLine(1) &
        "WHERE ISNULL (S.st_StanRez,0)<>ISNULL (R.rst_RezOK,0) OR ISNULL (S.st_Stan,0)<>ISNULL (MG.Stan,0) " & NewLine(1) &
        "ORDER BY tw_symbol, mag_symbol"

        ' Builds a variant that compares stock with DST instead of MG. Replace swaps every
        ' matching CASE line, and the match must be exact, including spaces, or the text stays
        ' unchanged without any error.
        zapytanieR = zapytanieNP.Replace("CASE WHEN ISNULL (S.st_stan,0)<>ISNULL (MG.Stan,0)", "CASE WHEN ISNULL (S.st_stan,0)<>ISNULL (DST.Pozostalo,0)").Replace("OR ISNULL (S.st_Stan,0)<>ISNULL (MG.Stan,0) ", "OR ISNULL (S.st_Stan,0)<>ISNULL (DST.Pozostalo,0) ")
        SqlConnection.ClearAllPools()
        ' The connection target comes from the pd_licEmail value of the podmioty row at the combo
        ' box's selected index, so the combo and the table must stay in the same order.
        SqlConn = NewSqlConn(podmioty.Rows(cmb_pdm5_TestDane.SelectedIndex)("pd_licEmail").ToString().Trim(), 0)

        ' If pracuje_subiekt reports other users on the database, the user must confirm. No is the
        ' default button, and answering No closes the connection before any query runs.
        If pracuje_subiekt(SqlConn, CStr(podmioty.Rows(cmb_pdm5_TestDane.SelectedIndex)("pd_licEmail")), True) Then
            If JR.Utils.GUI.Forms.FlexibleMessageBox.Show("<c><b>UWAGA !!!!</b> Na bazie pracują inne osoby. Wyniki testów mogą być niewiarygodne." & NewLine(1) &
                "Testy stanów magazynowych i rezerwacji należy przeprowadzać gdy nikt nie pracuje." & NewLine(1) & NewLine(1) &
                "<b>Czy mimo To chcesz wykonać testy bazy danych ?</b>",
                "OSTRZEŻENIE",
                System.Windows.Forms.MessageBoxButtons.YesNo,
                System.Windows.Forms.MessageBoxIcon.Question,
                System.Windows.Forms.MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.No Then
                SqlConn.Close()
                SqlConn.Dispose()
                SqlConnection.ClearAllPools()
                Return
            End If
        End If

        ' The same DataTable is reused by all three queries and is emptied before the first fill.
        DTGridTest.Clear()
        DTGridTest.Rows.Clear()

        Me.Cursor = Cursors.WaitCursor
        ' A failed query aborts the whole run, so later checks never run on a partly read state.
        If Not sql_Select(SqlConn, True, DTGridTest, zapytanieNC, "Błąd wykonania testu powiązań z VAT", Nothing, 1500, Nothing) Then
            Me.Cursor = Cursors.Default
            SqlConn.Close()
            SqlConn.Dispose()
            SqlConnection.ClearAllPools()
            Return
        End If

        If DTGridTest.Rows.Count > 0 Then
            bBlad = True
            Me.Cursor = Cursors.Default
            grid_test.DataSource = DTGridTest
            grid_test.Refresh()
            ' DoEvents lets the grid paint the bound rows before the modal repair prompt blocks
            ' the UI thread.
            System.Windows.Forms.Application.DoEvents()
            ' The repair prompt receives the detection query itself. A result of 2 ends the run,
            ' and any other result continues to the next check.
            If proba_naprawy(SqlConn, 1, zapytanieNC, "Wykryto błędy w powiązaniach zapisów dokumentów z zapisami VAT. Ilość błędów: " & DTGridTest.Rows.Count.ToString & NewLine(1) & NewLine(1) &
                "Czy wykonać naprawę błędnych wpisów VAT ?") = 2 Then
                SqlConn.Close()
                SqlConn.Dispose()
                SqlConnection.ClearAllPools()
                Return
            End If
        End If

        ' Unbinding before the next sql_Select keeps the grid from showing DTGridTest while it is
        ' being refilled.
        grid_test.DataSource = Nothing
        grid_test.Rows.Clear()
        grid_test.Columns.Clear()

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        If Not sql_Select(SqlConn, True, DTGridTest, zapytanie, "Błąd wykonania testu spójności zapisów w ruchu magazynowym", Nothing, 1500, Nothing) Then
            Me.Cursor = Cursors.Default
            SqlConn.Close()
            SqlConn.Dispose()
            SqlConnection.ClearAllPools()
            Return
        End If

        If DTGridTest.Rows.Count > 0 Then
            bBlad = True
            grid_test.DataSource = DTGridTest
            ' Each lookup uses an alias from zapytanie. Renaming an alias there makes Columns
            ' return Nothing, and the property access then throws.
            grid_test.Columns("Data").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            grid_test.Columns("Data").Resizable = DataGridViewTriState.NotSet
            grid_test.Columns("Data").Width = 70
            grid_test.Columns("Data").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            grid_test.Columns("POWINNO Pozostalo").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            grid_test.Columns("POWINNO Pozostalo").FillWeight = 75
            grid_test.Columns("JEST BLAD Pozostalo").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            grid_test.Columns("JEST BLAD Pozostalo").FillWeight = 75
            grid_test.Columns("Przyjeto").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            grid_test.Columns("Przyjeto").FillWeight = 75
            grid_test.Columns("Wydano").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            grid_test.Columns("Wydano").FillWeight = 75
            grid_test.Columns("LP").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            grid_test.Columns("LP").Resizable = DataGridViewTriState.NotSet
            grid_test.Columns("LP").Width = 50
            grid_test.Columns("LP").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            grid_test.Columns("ID Wpisu mr_id").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            grid_test.Columns("ID Wpisu mr_id").FillWeight = 75
            grid_test.Columns("Id Serii").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            grid_test.Columns("Id Serii").FillWeight = 75

            Me.Cursor = Cursors.Default
            grid_test.Refresh()

            System.Windows.Forms.Application.DoEvents()

            ' Holds the proba_naprawy result: 2 stops the run, 1 switches to the
            ' received-minus-issued stock check, and any other value keeps the defaults.
            Dim CB As Byte
            Dim Odp As String

            Odp = "<c>Wykryto błędy w zapisach ruchów na magazynie (dok_MagRuch). Błędna jest ilość pozostałych na magazynie<cr>towarów z dostawy. Są to tzw. błędy niebieskiego plusa<cr><cr>Bez naprawy tych błędów informacje o prawidłowym stanie magazynowym mogą być nie prawidłowe.<cr>" &
                  "Ilość błędów: " & DTGridTest.Rows.Count.ToString & NewLine(1) & NewLine(1)

            ' Automatic repair of movement rows is offered only when bWersjaPlus is set. Without
            ' it, the user can only continue or stop.
            If bWersjaPlus Then
                CB = proba_naprawy(SqlConn, 2, zapytanie, Odp & "<c><b>Czy dokonać próby automatycznej naprawy błędów tabeli dok_MagRuch (błędy ilości pozostałych dostaw) ?</b>")
                ' With movement rows still wrong, mr_Pozostalo sums cannot be used, so the stock
                ' check switches to zapytanieNP and the stock repair is no longer offered by
                ' default.
                If CB = 1 Then
                    bNaprawac = False
                    bkorektaPlus = True
                End If
                If CB = 2 Then
                    SqlConn.Close()
                    SqlConn.Dispose()
                    SqlConnection.ClearAllPools()
                    Return
                End If
            Else
                If JR.Utils.GUI.Forms.FlexibleMessageBox.Show(Odp &
                  "<c>Automatyczna naprawa błędów dok_MagRuch (błędy Niebieskiego Plusa)<cr>jest możliwa jedynie dla posiadaczy<cr><b>licencji CynoZa Plus</b><cr><cr>" &
                  "Czy kontynuować sprawdzanie danych ?",
                  "Sprawdzanie danych",
                 System.Windows.Forms.MessageBoxButtons.YesNo,
                 System.Windows.Forms.MessageBoxIcon.Question,
                 System.Windows.Forms.MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.No Then
                    SqlConn.Close()
                    SqlConn.Dispose()
                    SqlConnection.ClearAllPools()
                    Return
                Else
                    ' Continuing without repair leaves the same unreliable movement data, so the
                    ' flags are set exactly as in the CB = 1 case.
                    bNaprawac = False
                    bkorektaPlus = True
                End If
            End If
        End If

        grid_test.DataSource = Nothing
        grid_test.Rows.Clear()
        grid_test.Columns.Clear()

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' bkorektaPlus picks the basis for comparing stock: received minus issued (zapytanieNP)
        ' when movement rows are known to be wrong, otherwise remaining deliveries (zapytanieR).
        If Not sql_Select(SqlConn, True, DTGridTest, If(bkorektaPlus, zapytanieNP, zapytanieR), "Błąd wykonania testu stanów magazynowych", Nothing, 1500, Nothing) Then
            Me.Cursor = Cursors.Default
            SqlConn.Close()
            SqlConn.Dispose()
            SqlConnection.ClearAllPools()
            Return
        End If
        Me.Cursor = Cursors.Default
        If DTGridTest.Rows.Count > 0 Then
            bBlad = True
            grid_test.DataSource = DTGridTest


            Me.Cursor = Cursors.Default
            grid_test.Refresh()
            System.Windows.Forms.Application.DoEvents()

            ' The dialog asks whether to abandon the repair, so answering No turns the repair back
            ' on despite the earlier movement errors.
            If Not bNaprawac Then
                If JR.Utils.GUI.Forms.FlexibleMessageBox.Show("<c>Wykryto wcześniejsze błędy w tabeli dok_MagRuch,<cr>które nie zostały naprawione poprawnie. W takim wypadku<cr>stan towarów będzie wyliczany z różnicy między sumą przyjęć a wydań towarów na danym magazynie<cr><cr>" &
                  "Kolumna: Stan z pozostalych dostaw prezentuje informacyjnie<cr>stan z dostaw dostępnych do wydania wyliczony z błędnej tabeli dok_MagRuch<cr><cr>" &
                  "<b>Naprawa błędów stanów magazynowych NIE JEST ZALECANA<b><cr>" &
                  "Czy chcesz zaniechać naprawy stanów magazynowych ?",
                  "Informacja",
                 System.Windows.Forms.MessageBoxButtons.YesNo,
                 System.Windows.Forms.MessageBoxIcon.Question,
                 System.Windows.Forms.MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.No Then
                    bNaprawac = True
                End If
            End If

            If bNaprawac Then
                ' Two renames are needed so that the column now holding DST carries the name "Stan
                ' z - dostawy/wydania" for the repair. The first rename moves the MG column to
                ' "...wydania2". If the order were reversed, both columns would briefly share that
                ' name and then both would be renamed to "...wydania2".
                If Not bkorektaPlus Then
                    zapytanieR = zapytanieR.Replace("Stan z - dostawy/wydania", "Stan z - dostawy/wydania2")
                    zapytanieR = zapytanieR.Replace("Stan z pozostalych dostaw", "Stan z - dostawy/wydania")
                End If
                ' Mode 4 pairs with zapytanieNP and mode 3 with the renamed zapytanieR. The result
                ' is ignored because this is the last step.
                proba_naprawy(SqlConn, CByte(If(bkorektaPlus, 4, 3)), If(bkorektaPlus, zapytanieNP, zapytanieR), "Wykryto błędy w danych stanów magazynowych/rezerwacjach." & NewLine(1) &
                              "<b>Czy chcesz podjąć próbę automatycznej naprawy ?</b>")
            End If
        End If

        ' Normal exit releases the connection the same way as each early Return after it was
        ' created.
        SqlConn.Close()
        SqlConn.Dispose()
        SqlConnection.ClearAllPools()
        If Not bBlad Then
            TipShowUni(bt_test_magazyn, ToolTip1, "Nie wykryto błędów", True, 1.5D)
        End If
    End Sub

End Class
