' Deletes a user-defined header or footer from the selected entity's database, and lists custom
' print templates for bulk changes. CRX_refresh_wzorce rebuilds the list whenever the entity
' combo, the operation tab or the type picker changes. It builds two matching queries: one fills
' DTcrxP for the grid, and one feeds the multi-select type picker opc_crx_typ, which is recreated
' on every refresh with its earlier selection carried over. Selection lives in the bit column
' Zaznacz, which the menu handlers set through grid_UstawAll. Operation buttons pass a work-kind
' code, and CrxDodatkoweSprawdzaniaPodmiotow checks the database version for the kinds it knows.
Imports System.Data.SqlClient
Imports System.Math
Imports CRAXDRT

Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' Removes the selected header/footer after a Yes answer. It exits silently when the user is
    ''' not logged in or no entity is chosen in cmb_pdm9.
    ''' </summary>
    Private Sub bt_NaglStopka_Usun_Click(sender As Object, e As EventArgs) Handles bt_NaglStopka_Usun.Click
        If (Not bZalogowano) Or (cmb_pdm9.SelectedIndex = -1) Then Exit Sub
        If grid_NaglStopka.SelectedRows.Count < 1 Then
            Wspolne_RALSAZA.TipShowUni(bt_NaglStopka_Usun, "Wybierz co usunąć", True, 1.5D)
            Exit Sub
        End If
        Dim W As DataGridViewRow = grid_NaglStopka.SelectedRows(0)
        ' Standard rows are refused before any connection is opened, so nothing in the database is
        ' touched for them.
        If W.Cells("wngl_Standardowy").Value Then
            Wspolne_RALSAZA.TipShowUni(bt_NaglStopka_Usun, "Nie można usuwać nagłówków/stopek standardowych", True, 1.5D)
            Exit Sub
        End If
        Dim wngl_Id As Integer = W.Cells("wngl_Id").Value
        Dim wngl_TypNaglowka As Integer = W.Cells("wngl_TypNaglowka").Value
        Dim wngl_Nazwa As String = W.Cells("wngl_Nazwa").Value
        Dim RodzajNazwa As String = W.Cells("Rodzaj").Value
        If MsgBox("Czy na pewno chcesz usunąć " & RodzajNazwa & " " & wngl_Nazwa & " ?" & NewLine(1) & NewLine(1) & "Nagłówki/stopki przypisane do wzorców, zostaną z nich automatycznie usunięte", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Question, "Pytanie") <> MsgBoxResult.Yes Then Exit Sub

        Dim D As DataRow = podmioty.Rows(cmb_pdm9.SelectedIndex)
        Dim sql As String
        Dim cn As SqlConnection
        cn = NewSqlConn(D("pd_licEmail").ToString.Trim, 0)
        If cn.State <> ConnectionState.Open Then cn.Open()
        Dim wzw_xxxCO As String = "BRAK"
        ' The header type picks the template column that may reference this header: 1 to 4 map to
        ' the four columns. Any other value leaves "BRAK" as the column name.
        Select Case wngl_TypNaglowka
            Case 1 : wzw_xxxCO = "wzw_NaglowekRaportuId" : Exit Select
            Case 2 : wzw_xxxCO = "wzw_NaglowekStronyId" : Exit Select
            Case 3 : wzw_xxxCO = "wzw_StopkaStronyId" : Exit Select
            Case 4 : wzw_xxxCO = "wzw_StopkaRaportuId" : Exit Select
        End Select
        ' Placeholders are replaced textually. For example, type 2 with id 15 gives "UPDATE
        ' dbo.wy_Wzorzec SET wzw_NaglowekStronyId=NULL WHERE wzw_NaglowekStronyId=15; DELETE FROM
        ' dbo.wy_Naglowek WHERE wngl_Id=15". Template references are cleared before the row is
        ' deleted.
        sql = "UPDATE dbo.wy_Wzorzec SET wzw_xxxCO=NULL WHERE wzw_xxxCO=YZYZ; DELETE FROM dbo.wy_Naglowek WHERE wngl_Id=YZYZ"
        sql = sql.Replace("wzw_xxxCO", wzw_xxxCO)
        sql = sql.Replace("YZYZ", wngl_Id.ToString)
        Dim bTran As SqlTransaction = Nothing
        Try


            ' Both statements share one transaction. It commits only when sql_Exec reports success
            ' and rolls back otherwise. An exception also rolls back and is reported through blad.
            bTran = cn.BeginTransaction
            If sql_Exec(cn, True, sql, "Błąd usunięcia nagłowka/stopki", bTran, Nothing, 1500) Then
                bTran.Commit()
            Else
                bTran.Rollback()
            End If
        Catch err As Exception
            If (bTran IsNot Nothing) Then bTran.Rollback()
            blad("~Błąd usunięcia nagłówka/stopki.", err, Nothing, Nothing)
        End Try
        ' The connection is closed and pools are cleared whether or not the delete succeeded. The
        ' header/footer list is then reloaded from the database.
        cn.Close()
        cn.Dispose()
        SqlConnection.ClearAllPools()
        NaglowekStopka_Reload()
    End Sub

    Private Sub MenuItemAA_Odznacz_Click(sender As Object, e As EventArgs) Handles MenuItemAA_Odznacz.Click
        ' Clears the selection flag on every row of pdm_aa.
        For Each W As DataRow In pdm_aa.Rows
            W("Zaznacz") = 0
        Next
    End Sub

    Private Sub lk_crx_zaznacz_wzorce_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lk_crx_zaznacz_wzorce.LinkClicked
        Dim L As LinkLabel = sender
        ' Opens the selection menu directly under the link label.
        CMnu_crx_Zaznacz.Show(L, 0, L.Height)
    End Sub

    Private Sub cmb_pdm11_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_pdm11_crx.SelectedIndexChanged
        ' With no entity selected, the template table is emptied and the type picker is shut down,
        ' so no type choices from the previous database remain.
        If cmb_pdm11_crx.SelectedIndex < 0 Then
            DTcrxP.Rows.Clear()
            If opc_crx_typ IsNot Nothing Then
                Try : opc_crx_typ.Zakoncz() : Catch : End Try
                opc_crx_typ = Nothing
            End If
            Exit Sub
        End If

        ' The tab handler refreshes once, keeping picked types. The second call drops the picker
        ' first, so it is rebuilt with an empty carried-over selection and falls back to the
        ' ZaznaczID(-1, True) default.
        tbc_Crx_operacje_SelectedIndexChanged(Nothing, Nothing)
        CRX_PoZmianieBazyDanychTypuWzorcow()
    End Sub

    Private Sub CRX_PoZmianieBazyDanychTypuWzorcow()
        If opc_crx_typ IsNot Nothing Then
            ' Errors from Zakoncz are ignored; the picker reference is always cleared.
            Try : opc_crx_typ.Zakoncz() : Catch : End Try
            opc_crx_typ = Nothing
        End If
        CRX_refresh_wzorce()
    End Sub

    ''' <summary>
    ''' Rebuilds the template grid for the entity in cmb_pdm11_crx. sql returns the grid rows. sqlT
    ''' returns the distinct type ids and names that populate the type picker. Both start limited to
    ''' sources 2 and 3 and file type 0.
    ''' </summary>
    Private Sub CRX_refresh_wzorce()
        If (Not bZalogowano) Or (cmb_pdm11_crx.SelectedIndex = -1) Then Exit Sub

        ' Zaznacz starts as bit 0 so the grid shows a checkbox column. WzDomyslny is true when a
        ' default entry exists with an empty or null computer name. Status shows 'x' for blocked
        ' templates.
        Dim sql As String = "SELECT cast (0 as bit) as Zaznacz, W.wzw_id, W.wzw_Zrodlo, W.wzw_Typ, W.wzw_Jezyk, W.wzw_TypPliku, CASE WHEN W.wzw_zablokowany=1 THEN 'x' ELSE '' END as Status, cast (CASE WHEN wzd_WzorzecId IS NOT NULL THEN 1 ELSE 0 END as bit) AS WzDomyslny, " & NewLine(1)
        sql &= "  T.wtp_Nazwa, W.wzw_Nazwa, CASE WHEN W.wzw_zrodlo=1 THEN 'Standardowy' WHEN W.wzw_zrodlo=2 THEN 'Własny' WHEN W.wzw_zrodlo=3 THEN 'Zewnętrzny' END as wzw_wzorzec " & NewLine(1)
        sql &= "FROM dbo.wy_Wzorzec W INNER JOIN wy_Typ T ON T.wtp_Id=W.wzw_Typ LEFT JOIN wy_WzDomyslny D ON (W.wzw_Id=D.wzd_WzorzecId AND ISNULL(wzd_NazwaKomputera,'')='') WHERE W.wzw_Zrodlo IN (2,3) AND W.wzw_TypPliku=0 " & NewLine(1)
        Dim sqlT As String = "SELECT DISTINCT TOP 1000000 wzw_Typ, wtp_Nazwa FROM dbo.wy_Wzorzec W INNER JOIN wy_Typ T ON T.wtp_Id=W.wzw_Typ WHERE W.wzw_Zrodlo IN (2,3) AND wzw_TypPliku=0 " & NewLine(1)

        ' Each tab adds the same type restriction to both queries, so the picker only offers types
        ' that can appear in the grid.
        If tbc_Crx_operacje.SelectedTab.Name = tab_crx_mpp.Name Then
            sql &= " AND W.wzw_Typ IN (24,106,101,107,117,118,187) " & NewLine(1)
            sqlT &= " AND W.wzw_Typ IN (24,106,101,107,117,118,187) " & NewLine(1)
        End If

        If tbc_Crx_operacje.SelectedTab.Name = tab_crx_PlatOdb.Name Then
            sql &= " AND W.wzw_Typ IN (SELECT wtp_id FROM dbo.wy_Typ WHERE (wtp_GrupaID IN (10,11) OR wtp_GrupaID>101) AND wtp_nazwa NOT LIKE 'Rejestr%' AND wtp_nazwa NOT LIKE 'Cennik%' AND wtp_nazwa NOT LIKE 'Zestawienie%' AND wtp_nazwa NOT LIKE 'Remanent%' AND wtp_nazwa NOT LIKE '%inwentaryzacja%' AND wtp_nazwa NOT LIKE 'Sprzedaż wg%') " & NewLine(1)
            sqlT &= " AND W.wzw_Typ IN (SELECT wtp_id FROM dbo.wy_Typ WHERE (wtp_GrupaID IN (10,11) OR wtp_GrupaID>101) AND wtp_nazwa NOT LIKE 'Rejestr%' AND wtp_nazwa NOT LIKE 'Cennik%' AND wtp_nazwa NOT LIKE 'Zestawienie%' AND wtp_nazwa NOT LIKE 'Remanent%' AND wtp_nazwa NOT LIKE '%inwentaryzacja%' AND wtp_nazwa NOT LIKE 'Sprzedaż wg%') " & NewLine(1)
        End If

        If tbc_Crx_operacje.SelectedTab.Name = tab_crx_Kwadraty.Name Then
            sql &= " AND W.wzw_Typ IN (SELECT wtp_id  FROM dbo.wy_Typ WHERE (wtp_GrupaID IN (10,11,12,24,27,28) OR wtp_GrupaID>101) AND W.wzw_Typ IN (SELECT wtp_id  FROM dbo.wy_Typ WHERE (wtp_GrupaID IN (10,11,12,24,27,28) OR wtp_GrupaID>101) AND wtp_nazwa NOT LIKE 'Rejestr%' AND wtp_nazwa NOT LIKE 'Cennik%' AND wtp_nazwa NOT LIKE 'Zestawienie%' AND wtp_nazwa NOT LIKE 'Remanent%' AND wtp_nazwa NOT LIKE '%inwentaryzacja%' AND wtp_nazwa NOT LIKE 'Sprzedaż wg%' AND wtp_nazwa NOT LIKE 'Zadanie%' AND wtp_nazwa NOT LIKE 'Oferta%')) " & NewLine(1)
            sqlT &= " AND W.wzw_Typ IN (SELECT wtp_id  FROM dbo.wy_Typ WHERE (wtp_GrupaID IN (10,11,12,24,27,28) OR wtp_GrupaID>101) AND W.wzw_Typ IN (SELECT wtp_id  FROM dbo.wy_Typ WHERE (wtp_GrupaID IN (10,11,12,24,27,28) OR wtp_GrupaID>101) AND wtp_nazwa NOT LIKE 'Rejestr%' AND wtp_nazwa NOT LIKE 'Cennik%' AND wtp_nazwa NOT LIKE 'Zestawienie%' AND wtp_nazwa NOT LIKE 'Remanent%' AND wtp_nazwa NOT LIKE '%inwentaryzacja%' AND wtp_nazwa NOT LIKE 'Sprzedaż wg%' AND wtp_nazwa NOT LIKE 'Zadanie%' AND wtp_nazwa NOT LIKE 'Oferta%')) " & NewLine(1)
        End If

        If tbc_Crx_operacje.SelectedTab.Name = tab_crx_JPKVAT.Name Then
            sql &= " AND W.wzw_Typ IN (101,107,117,118,187) " & NewLine(1)
            sqlT &= " AND W.wzw_Typ IN (101,107,117,118,187) " & NewLine(1)
        End If
        If tbc_Crx_operacje.SelectedTab.Name = tab_crx_KSefQR.Name Then
            sql &= " AND W.wzw_Typ IN (101,107,117,118) " & NewLine(1)
            sqlT &= " AND W.wzw_Typ IN (101,107,117,118) " & NewLine(1)
        End If

        ' The grid is detached and emptied before DTcrxP is rebuilt, so the old columns are not
        ' bound while the table changes.
        grid_crx_popraw.DataSource = Nothing
        grid_crx_popraw.Columns.Clear()
        grid_crx_popraw.Rows.Clear()

        Dim D As DataRow = podmioty.Rows(cmb_pdm11_crx.SelectedIndex)
        Dim cn As SqlConnection
        ' The connection is built from the chosen entity row's pd_licEmail value and stays open
        ' until the end, because the picker's Init also reads through it.
        cn = NewSqlConn(D("pd_licEmail").ToString.Trim, -1)
        If cn.State <> ConnectionState.Open Then cn.Open()

        ' The source filter goes into sqlT here, before the picker is built. The same filter is
        ' added to sql later. It applies only when the source picker is initialised, "any" is
        ' unchecked and at least one id is chosen.
        If opc_crx_zrodlo IsNot Nothing AndAlso opc_crx_zrodlo.Zainicjowany AndAlso opc_crx_zrodlo.IsDowolneChecked = False AndAlso opc_crx_zrodlo.ZaznaczoneID.Length > 0 Then
            sqlT &= " AND wzw_zrodlo IN (" & opc_crx_zrodlo.ZaznaczoneIdSQLStr & ") " & NewLine(1)
        End If

        ' Status id 1 keeps unblocked templates (wzw_Zablokowany=0), and any other id keeps
        ' blocked ones. No filter is added while "any" is chosen or nothing is chosen yet.
        If (Not cmbM_crx_Status.WybranaOpcjaDowolny) AndAlso (Not cmbM_crx_Status.CzekaNaWybor) Then
            sql &= " AND wzw_Zablokowany=" & If(cmbM_crx_Status.WybraneId = 1, "0", "1") & NewLine(1)
            sqlT &= " AND wzw_Zablokowany=" & If(cmbM_crx_Status.WybraneId = 1, "0", "1") & NewLine(1)
        End If

        ' The picker is recreated on every refresh. Its checked ids are saved first so they can be
        ' restored into the newly loaded type list. Failures while reading or shutting it down are
        ' ignored.
        Dim WczesniejszeTypy() As Integer = {}
        If opc_crx_typ IsNot Nothing Then
            Try
                WczesniejszeTypy = opc_crx_typ.ZaznaczoneID
                opc_crx_typ.Zakoncz()
            Catch
            End Try
            opc_crx_typ = Nothing
        End If
        If opc_crx_typ Is Nothing Then opc_crx_typ = New Wybor_Opcji

        If Not opc_crx_typ.Zainicjowany Then
            If opc_crx_typ.Init(lk_crx_TypWzorcow, "Wybierz typy", cn, sqlT, True, True, "dowolny", False, ToolTip1, Nothing, False) Then
                ' With nothing saved, the default ZaznaczID(-1, True) is used. The same default
                ' applies when none of the saved ids exist in the new list.
                If WczesniejszeTypy.Length = 0 Then
                    opc_crx_typ.ZaznaczID(-1, True)
                Else
                    opc_crx_typ.ZaznaczID(WczesniejszeTypy)
                    If opc_crx_typ.ZaznaczoneID.Length = 0 Then opc_crx_typ.ZaznaczID(-1, True)
                End If
                ' Clicking in the picker re-runs this method. The grid follows the picked types,
                ' and the picker keeps them through the save-and-restore above.
                opc_crx_typ.DodajUruchomienieProceduryPoKliknieciu(AddressOf CRX_refresh_wzorce)
            End If
        End If

        If opc_crx_zrodlo IsNot Nothing AndAlso opc_crx_zrodlo.Zainicjowany AndAlso opc_crx_zrodlo.IsDowolneChecked = False AndAlso opc_crx_zrodlo.ZaznaczoneID.Length > 0 Then
            sql &= " And wzw_zrodlo In (" & opc_crx_zrodlo.ZaznaczoneIdSQLStr & ") " & NewLine(1)
        End If
        ' The type filter goes only into sql, not sqlT, so the picker keeps listing every type the
        ' other filters allow.
        If opc_crx_typ IsNot Nothing AndAlso opc_crx_typ.Zainicjowany AndAlso opc_crx_typ.IsDowolneChecked = False AndAlso opc_crx_typ.ZaznaczoneID.Length > 0 Then
            sql &= " And wzw_Typ In (" & opc_crx_typ.ZaznaczoneIdSQLStr & ") " & NewLine(1)
        End If
        sql &= "ORDER BY wzw_Typ, wzw_Nazwa"

        ' The filter, rows and columns are all reset so sql_Select fills DTcrxP with exactly the
        ' column set of the current query.
        DTcrxP.DefaultView.RowFilter = ""
        DTcrxP.Rows.Clear()
        DTcrxP.Columns.Clear()
        DTcrxP.Clear()
        If sql_Select(cn, True, DTcrxP, sql, "Błąd odczytu wzorców wydruku", Nothing, 1500, Nothing) Then
            ' The column names below must match the aliases in sql; a renamed alias makes these
            ' lookups fail. For WzDomyslny the last assignment wins, so its header is "Domyślny".
            grid_crx_popraw.DataSource = DTcrxP
            grid_crx_popraw.Columns("wzw_id").Visible = False
            grid_crx_popraw.Columns("wzw_Zrodlo").Visible = False
            grid_crx_popraw.Columns("wzw_TypPliku").Visible = False
            grid_crx_popraw.Columns("wzw_Typ").Visible = False
            grid_crx_popraw.Columns("wzw_Jezyk").Visible = False
            grid_crx_popraw.Columns("Zaznacz").HeaderText = "Zaznacz"
            grid_crx_popraw.Columns("Zaznacz").Resizable = DataGridViewTriState.False
            grid_crx_popraw.Columns("Zaznacz").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            grid_crx_popraw.Columns("Zaznacz").Width = 55
            grid_crx_popraw.Columns("Zaznacz").HeaderText = "Wybierz"
            grid_crx_popraw.Columns("Status").HeaderText = "Status"
            grid_crx_popraw.Columns("Status").Resizable = DataGridViewTriState.False
            grid_crx_popraw.Columns("Status").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            grid_crx_popraw.Columns("Status").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            grid_crx_popraw.Columns("Status").Width = 50
            grid_crx_popraw.Columns("WzDomyslny").HeaderText = "Status"
            grid_crx_popraw.Columns("WzDomyslny").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            grid_crx_popraw.Columns("WzDomyslny").HeaderText = "Status"
            grid_crx_popraw.Columns("WzDomyslny").Resizable = DataGridViewTriState.False
            grid_crx_popraw.Columns("WzDomyslny").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            grid_crx_popraw.Columns("WzDomyslny").Width = 55
            grid_crx_popraw.Columns("WzDomyslny").HeaderText = "Domyślny"
            grid_crx_popraw.Columns("WzDomyslny").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            grid_crx_popraw.Columns("wtp_Nazwa").HeaderText = "Typ wzorca"
            grid_crx_popraw.Columns("wzw_Nazwa").HeaderText = "Nazwa wzorca"
            grid_crx_popraw.Columns("wtp_Nazwa").FillWeight = 100
            grid_crx_popraw.Columns("wzw_Nazwa").FillWeight = 150
            grid_crx_popraw.Columns("wzw_wzorzec").HeaderText = "Źrodło"
            grid_crx_popraw.Columns("wzw_wzorzec").Resizable = DataGridViewTriState.False
            grid_crx_popraw.Columns("wzw_wzorzec").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            grid_crx_popraw.Columns("wzw_wzorzec").Width = 95
            grid_crx_popraw.Columns("wzw_wzorzec").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        End If
        ' The connection is released only after the picker has loaded and the grid is bound.
        cn.Close()
        cn.Dispose()
    End Sub

    Private Sub ch_crx_ZrobKopie_CheckedChanged(sender As Object, e As EventArgs) Handles ch_crx_ZrobKopie.CheckedChanged
        ' The backup folder box and browse button are usable only while the copy checkbox is
        ' ticked.
        tx_crx_kopia_katalog.Enabled = ch_crx_ZrobKopie.Checked
        bt_crx_kopia_przegladaj.Enabled = ch_crx_ZrobKopie.Checked
    End Sub

    Private Sub bt_crx_kopia_przegladaj_Click(sender As Object, e As EventArgs) Handles bt_crx_kopia_przegladaj.Click
        WybierzKatalogTxtBox(tx_crx_kopia_katalog, "Wybierz katalog Do kopii plików", Environment.SpecialFolder.MyComputer)
    End Sub

    Private Sub MenuItemInsCrx_Zaznacz_Click(sender As Object, e As EventArgs) Handles MenuItemInsCrx_Zaznacz.Click
        ' Ticks every template row in the grid.
        grid_UstawAll(False, True, grid_crx_popraw, "wzw_id", "Zaznacz")
    End Sub

    ''' <summary>
    ''' With Odwroc set, each row's flag is flipped; a row whose PoleDoNull cell is DBNull counts as
    ''' unticked and so becomes ticked. Otherwise every row gets Wartosc.
    ''' </summary>
    Private Sub grid_UstawAll(Odwroc As Boolean, Wartosc As Boolean, gridControl As DataGridView, PoleDoNull As String, PoleZaznacz As String)
        Dim Wart As Boolean
        For Each W As DataGridViewRow In gridControl.Rows
            If Odwroc Then
                If IsDBNull(W.Cells(PoleDoNull).Value) Then
                    Wart = False
                Else
                    Wart = W.Cells(PoleZaznacz).Value
                End If
                Wart = Not Wart
            Else
                Wart = Wartosc
            End If
            W.Cells(PoleZaznacz).Value = Wart
        Next
        ' Column 0 is repainted for each row so the new values show at once. In grid_crx_popraw,
        ' column 0 is Zaznacz, the first column of the query.
        For r As Integer = 0 To gridControl.Rows.Count - 1
            gridControl.UpdateCellValue(0, r)
        Next
    End Sub

    Private Sub MenuItemInsCrx_Wybrane_Click(sender As Object, e As EventArgs) Handles MenuItemInsCrx_Wybrane.Click
        dgv_UstawWybrane(grid_crx_popraw, "wzw_id", "Zaznacz", False, True)
    End Sub

    Private Sub tbc_Crx_operacje_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tbc_Crx_operacje.SelectedIndexChanged
        CRX_refresh_wzorce()
    End Sub

    Private Sub MenuItemCrx_Odznacz_Click(sender As Object, e As EventArgs) Handles MenuItemCrx_Odznacz.Click
        ' Unticks every template row in the grid.
        grid_UstawAll(False, False, grid_crx_popraw, "wzw_id", "Zaznacz")
    End Sub

    Private Sub bt_crx_mpp_wykonaj_Click(sender As Object, e As EventArgs) Handles bt_crx_mpp_wykonaj.Click
        ' Passes work kind 1, which CrxDodatkoweSprawdzaniaPodmiotow version-checks, together with
        ' the same type ids used by the MPP tab's grid filter and the option chosen in
        ' cmbM_crx_mpp.
        bt_crx_wykonaj_modyfikacje(bt_crx_mpp_wykonaj, 1, "Dorabianie obsługi funkcji MPP dla wzorców wydruku:", "Czy na pewno dodać funkcję MPP do wybranych wzorców wydruku ?", {24, 106, 101, 107, 117, 118, 187}, "", False, False, False, False, False, cmbM_crx_mpp.WybraneId, 0)
    End Sub

    ''' <summary>
    ''' Returns an empty string when the checks pass, or a message to show. It reads the entity
    ''' selected in cmb_pdm11_crx, so a selection must exist.
    ''' </summary>
    Private Function CrxDodatkoweSprawdzaniaPodmiotow(RodzajPracyCRX As Integer) As String
        Dim RetStr As String = ""

        Select Case RodzajPracyCRX
            Case 1 'poprawa wzorcow MPP
                ' Kind 1 needs WersjaGT of at least 5800, and kind 9 at least 8700. For example, a
                ' result of 5750 for kind 1 returns the message. Any other kind is not checked.
                If Wspolne_RALSAZA.WersjaGT(podmioty.Rows(cmb_pdm11_crx.SelectedIndex).Item("pd_Wersja").ToString) < 5800 Then
                    Return "Zbyt stara wersja bazy danych. Konieczna jest wersja GT 1.58 lub nowsza "
                End If
            Case 9
                If Wspolne_RALSAZA.WersjaGT(podmioty.Rows(cmb_pdm11_crx.SelectedIndex).Item("pd_Wersja").ToString) < 8700 Then
                    Return "Zbyt stara wersja bazy danych. Konieczna jest wersja GT 1.86 lub nowsza "
                End If
        End Select

        Return RetStr
    End Function

End Class
