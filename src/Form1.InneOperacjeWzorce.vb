Imports System.Data.SqlClient

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Import Kartotek"
    ''' <summary>
    ''' Checking Windows authentication disables the login and password boxes, because the
    ''' connection string then carries Integrated Security instead of uid and pwd. Any change clears
    ''' IKT_SqlZalogowano and calls IKT_ZrodloDanychPolaczono with False, so a login made with the
    ''' old credentials is not treated as still valid.
    ''' </summary>
    Private Sub ch_ikt_winauth_CheckedChanged(sender As Object, e As EventArgs) Handles ch_ikt_winauth.CheckedChanged
        tx_ikt_login.Enabled = Not ch_ikt_winauth.Checked
        tx_ikt_pass.Enabled = Not ch_ikt_winauth.Checked
        IKT_SqlZalogowano = False
        IKT_ZrodloDanychPolaczono(False)
    End Sub

    Private Sub cmb_ikt_baza_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_ikt_baza.SelectedIndexChanged
        ' The table list is reloaded only when the source combo is at index 1 and a database is
        ' chosen. cmb_ikt_tabela is cleared first, so a failed read leaves it empty rather than
        ' showing tables from the previous database.
        If cmb_ikt_ZrodloDanych.SelectedIndex = 1 AndAlso cmb_ikt_baza.SelectedIndex >= 0 Then
            Dim dt As New DataTable
            cmb_ikt_tabela.Items.Clear()
            ' The connection string is built from the server name, then either Integrated
            ' Security=SSPI or uid and pwd from the boxes, then a 1500 second timeout and the
            ' chosen database name. Each user-typed part goes through NameConnStr before it is
            ' joined in.
            Using sqlCon As New SqlConnection("server=" & NameConnStr(tx_ikt_nazwa.Text.Trim()) & ";" &
                                              (IIf(ch_ikt_winauth.Checked, "Integrated Security=SSPI", "uid=" & NameConnStr(tx_ikt_login.Text.Trim) & ";pwd=" & NameConnStr(tx_ikt_pass.Text.Trim)) +
                                              ";Connection Timeout=1500;database=") & NameConnStr(cmb_ikt_baza.Text))
                ' In sysobjects, xtype 'U' marks user tables and 'V' marks views, so the combo
                ' lists both, sorted by name. Nothing is added when sql_Select returns False.
                If sql_Select(sqlCon, True, dt, "SELECT name FROM sysobjects WHERE xtype IN ('U','V') ORDER BY name", "~Bład odczytu listy tabel", Nothing, 1500, Nothing) Then
                    For Each r As DataRow In dt.Rows
                        cmb_ikt_tabela.Items.Add(r("name").ToString)
                    Next
                End If
            End Using
            ' ClearAllPools drops pooled connections once the list is read, so no pooled
            ' connection to the chosen database stays open after the Using block.
            SqlConnection.ClearAllPools()
        End If
        ' This is called whether or not the table list was reloaded, so changing the database
        ' always resets the connected state.
        IKT_ZrodloDanychPolaczono(False)
    End Sub
#End Region

#Region "Dane do/z EPP"
    ''' <summary>
    ''' The old picker is ended, a new Wybor_Opcji is created and magepp is emptied before the early
    ''' exits. A warehouse list from the previous podmiot therefore never survives a change to no
    ''' selection or a logged-out state.
    ''' </summary>
    Private Sub cmb_pdm4_eppExport_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_pdm4_eppExport.SelectedIndexChanged
        opc_magazyn_epp_wybor.Zakoncz()
        opc_magazyn_epp_wybor = New Wybor_Opcji
        magepp.Rows.Clear()
        If cmb_pdm4_eppExport.SelectedIndex < 0 OrElse Not bZalogowano Then Exit Sub
        ' The podmioty row is taken by the combo's SelectedIndex, so its rows must follow the
        ' combo order. A Nothing connection ends the handler and leaves the picker uninitialised.
        Dim cn As SqlConnection = NewSqlConn(podmioty.Rows(cmb_pdm4_eppExport.SelectedIndex).Item("pd_licEmail").ToString.Trim, -1)
        If cn Is Nothing Then Exit Sub
        ' Kolumny jak w UstawComboBoxGTMagazyn: mag_symbol, mag_nazwa, mag_opis i mag_analityka idą do nagłówka [INFO].
        If sql_Select(cn, True, magepp, "SELECT mag_id, mag_symbol+' - '+mag_nazwa as Nazwa, mag_nazwa, mag_opis, mag_symbol, mag_analityka, mag_Glowny FROM sl_Magazyn WHERE mag_Status=1 ORDER BY mag_symbol", "Błąd odczytu danych magazynu", Nothing, 1500, Nothing) Then
            ' The picker is keyed by mag_id and shows Nazwa. The loop then pre-ticks each
            ' warehouse whose mag_Glowny is set.
            opc_magazyn_epp_wybor.Init(lb_magazyn_epp, "Wybierz magazyn", magepp, "mag_id", "Nazwa", False, "", False, ToolTip1, False)
            For Each r As DataRow In magepp.Rows
                If CBool(r("mag_glowny")) Then opc_magazyn_epp_wybor.ZaznaczID(CInt(r("mag_id")), True)
            Next
        End If
        ' The connection is closed and disposed whether or not the warehouse read succeeded.
        cn.Close()
        cn.Dispose()
    End Sub

    ''' <summary>
    ''' CheckFileExists is False, so a name for a file that does not exist yet can be typed in. The
    ''' chosen path goes to tx_file, which bt_genepp_Click reads.
    ''' </summary>
    Private Sub bt_EPP_przegladaj_Click(sender As Object, e As EventArgs) Handles bt_EPP_przegladaj.Click
        Using d As New OpenFileDialog With {.Filter = "Pliki epp (*.epp)|*.epp|Wszystkie pliki (*.*)|*.*", .CheckFileExists = False, .Title = "Wybierz plik EDI++ *.epp"}
            If d.ShowDialog() = DialogResult.OK Then tx_file.Text = d.FileName
        End Using
    End Sub

    ''' <summary>
    ''' The guards run in order. A running operation in WTrakcieOperacji exits silently, while each
    ''' later failed check shows a tip on the button and stops.
    ''' </summary>
    Private Sub bt_genepp_Click(sender As Object, e As EventArgs) Handles bt_genepp.Click
        If WTrakcieOperacji Then Exit Sub
        If bgwLogResult_work Then
            tipshowtbc(bt_genepp, "Trwa inna operacja", True)
            Exit Sub
        End If
        If Not bZalogowano Then
            tipshowtbc(bt_genepp, "Nie zalogowano do SQLa", True)
            Exit Sub
        End If
        If cmb_pdm4_eppExport.SelectedIndex = -1 Then
            tipshowtbc(bt_genepp, "Nie jest wybrany podmiot/magazyn", True)
            Exit Sub
        End If
        If String.IsNullOrEmpty(tx_file.Text.Trim()) Then
            tipshowtbc(bt_genepp, "Brak nazwy pliku", True)
            Exit Sub
        End If
        ' The warehouse is the first magepp row, in mag_symbol order, whose mag_id is ticked in
        ' the picker. Zainicjowany is tested first, so an uninitialised picker gives Nothing. When
        ' several are ticked, only that first one is used.
        Dim mag As DataRow = magepp.Rows.Cast(Of DataRow).FirstOrDefault(Function(r) opc_magazyn_epp_wybor.Zainicjowany AndAlso opc_magazyn_epp_wybor(CInt(r("mag_id"))))
        If mag Is Nothing Then
            tipshowtbc(lb_magazyn_epp, "Nie wybrano magazynu", True)
            Exit Sub
        End If
        ' The True or False result of genepp_remanent only picks the message. The progress bar is
        ' set to 100 after either outcome.
        If genepp_remanent(podmioty.Rows(cmb_pdm4_eppExport.SelectedIndex), mag, tx_file.Text.Trim(), rb_pw.Checked, epp_dtr.Value, False, CInt(num_epp_podziel.Value), ch_epp_centrala.Checked) Then
            MsgBox("Gotowe....", MsgBoxStyle.Information, Reg_Proj)
        Else
            MsgBox("Błąd....", MsgBoxStyle.Information, Reg_Proj)
        End If
        ProgressBar.Value = 100
    End Sub
#End Region

#Region "Dodawanie skryptów, InsMail, Kopiowanie"
    ''' <summary>
    ''' Without bWersjaPlus, a check is undone at once and a tip is shown. The unchecking raises
    ''' this handler again, but the inner test then fails, so nothing else runs. With the flag, the
    ''' script database grid is rebuilt on every change.
    ''' </summary>
    Private Sub ch_skrypt_WszystkieBazy_CheckedChanged(sender As Object, e As EventArgs) Handles ch_skrypt_WszystkieBazy.CheckedChanged
        If Not bWersjaPlus Then
            If ch_skrypt_WszystkieBazy.Checked Then
                TipShowUni(ch_skrypt_WszystkieBazy, ToolTip1, "Opcja wymaga CynoZa PLUS", True, 1.5D)
                ch_skrypt_WszystkieBazy.Checked = False
            End If
        Else
            UstawGridSQL_JakieBazySkrypt()
            GridPodmioty(grid_sql_wlasne)
        End If
    End Sub

    ''' <summary>
    ''' Both menu items share this handler. Zaznacz becomes True only when the sender is the Zaznacz
    ''' item, so Odznacz clears every row.
    ''' </summary>
    Private Sub MenuItemSkrypt_Zaznacz_Click(sender As Object, e As EventArgs) Handles MenuItemSkrypt_Zaznacz.Click, MenuItemSkrypt_Odznacz.Click
        For Each row As DataRow In SubjectScripts.Rows
            row("Zaznacz") = sender Is MenuItemSkrypt_Zaznacz
        Next
    End Sub

    ''' <summary>
    ''' This works like the script handler, but sets Zaznacz on every pdm_ins row.
    ''' </summary>
    Private Sub MenuItemInsMail_Zaznacz_Click(sender As Object, e As EventArgs) Handles MenuItemInsMail_Zaznacz.Click, MenuItemInsMail_Odznacz.Click
        For Each row As DataRow In pdm_ins.Rows
            row("Zaznacz") = sender Is MenuItemInsMail_Zaznacz
        Next
    End Sub

    ''' <summary>
    ''' Unchecking salary components also unchecks ZestPlac. Checking it again does not re-check
    ''' ZestPlac.
    ''' </summary>
    Private Sub ch_cpy_Grat_SkladPlac_CheckedChanged(sender As Object, e As EventArgs) Handles ch_cpy_Grat_SkladPlac.CheckedChanged
        lk_cpy_Grat_SkladPlac.Enabled = ch_cpy_Grat_SkladPlac.Checked
        lk_cpy_Grat_SkladPlac2.Enabled = ch_cpy_Grat_SkladPlac.Checked
        ' Zestawy płacowe wymagają składników (Form1.KopiowanieDanych:110).
        If Not ch_cpy_Grat_SkladPlac.Checked Then ch_cpy_Grat_ZestPlac.Checked = False
    End Sub

    ''' <summary>
    ''' Both links are usable only while the contents box is checked.
    ''' </summary>
    Private Sub ch_cpy_Grat_Tresci_CheckedChanged(sender As Object, e As EventArgs) Handles ch_cpy_Grat_Tresci.CheckedChanged
        lk_cpy_Grat_Tresci.Enabled = ch_cpy_Grat_Tresci.Checked
        lk_cpy_Grat_Tresci_Poz.Enabled = ch_cpy_Grat_Tresci.Checked
    End Sub

    Private Sub ch_cpy_Rew_AnalCpy_CheckedChanged(sender As Object, e As EventArgs) Handles ch_cpy_Rew_AnalCpy.CheckedChanged
        lk_cpy_Rew_AnalCpy.Enabled = ch_cpy_Rew_AnalCpy.Checked
        ' The copy (Form1.CpyKopiujDane) reads the picker, not the box.
        If Not ch_cpy_Rew_AnalCpy.Checked AndAlso opc_cpy_anal_wyb.Zainicjowany Then opc_cpy_anal_wyb.ZaznaczID(-1, False)
    End Sub
#End Region

#Region "Kopiowanie wzorców wydruku"
    ''' <summary>
    ''' Passing Height as the y offset opens the menu just below the link, aligned with its left
    ''' edge.
    ''' </summary>
    Private Sub lk_CpWz_zaznacz_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lk_CpWz_zaznacz.LinkClicked
        CMnu_CpWz_Zaznacz.Show(lk_CpWz_zaznacz, 0, lk_CpWz_zaznacz.Height)
    End Sub

    ''' <summary>
    ''' Both items share this handler. grid_UstawAll is given True as the fifth argument only for
    ''' the Zaznacz item, so Odznacz unticks the Zaznacz column of grid_wz_cp.
    ''' </summary>
    Private Sub MenuItemInsCpWz_Zaznacz_Click(sender As Object, e As EventArgs) Handles MenuItemInsCpWz_Zaznacz.Click, MenuItemCpWz_Odznacz.Click
        grid_UstawAll(False, sender Is MenuItemInsCpWz_Zaznacz, grid_wz_cp, "wzw_id", "Zaznacz")
    End Sub
#End Region

#Region "Zbiorcza poprawa wzorców wydruku"
    ''' <summary>
    ''' Each template button passes itself, an operation number, a log heading, a confirmation
    ''' question and an integer array to bt_crx_wykonaj_modyfikacje. The undo and square operations
    ''' pass an empty array and no optional arguments.
    ''' </summary>
    Private Sub bt_crx_PlaOdb_Cofnij_Click(sender As Object, e As EventArgs) Handles bt_crx_PlaOdb_Cofnij.Click
        bt_crx_wykonaj_modyfikacje(bt_crx_PlaOdb_Cofnij, 4, "Usuwanie obsługi drukowania odbiorcy TYLKO gdy inny niż płatnik:", "Czy na pewno usunąć funkcję warunkowego drukowania odbiorcy z wybranych wzorców wydruku ?", New Integer() {})
    End Sub

    Private Sub bt_crx_kwadraty_przerob_Click(sender As Object, e As EventArgs) Handles bt_crx_kwadraty_przerob.Click
        bt_crx_wykonaj_modyfikacje(bt_crx_kwadraty_przerob, 5, "Usuwanie kwadratów na podpisy:", "Czy na pewno usunąć kwadraty na podpisy z wybranych wzorców wydruku ?", New Integer() {})
    End Sub

    Private Sub bt_crx_kwadraty_cofnij_Click(sender As Object, e As EventArgs) Handles bt_crx_kwadraty_cofnij.Click
        bt_crx_wykonaj_modyfikacje(bt_crx_kwadraty_cofnij, 6, "Przywracanie kwadratów na podpisy:", "Czy na pewno przywrócić kwadraty na podpisy w wybranych wzorcach wydruku ?", New Integer() {})
    End Sub

    Private Sub bt_CRX_JPKVAT_przerob_Click(sender As Object, e As EventArgs) Handles bt_CRX_JPKVAT_przerob.Click
        ' Unlike the simpler operations, this call passes an empty path, the two JPK checkbox
        ' states, three False flags, the id chosen in cmbM_crx_jpk and 0.
        bt_crx_wykonaj_modyfikacje(bt_CRX_JPKVAT_przerob, 7, "Dorabianie obsługi znaczników JPK_VAT dla wzorców wydruku:", "Czy na pewno dodać znaczniki JPK_VAT do wybranych wzorców wydruku ?", {101, 107, 117, 118, 187}, "", ch_CRX_JPKVAT_podsumowanie.Checked, ch_CRX_JPKVAT_towary.Checked, False, False, False, cmbM_crx_jpk.WybraneId, 0)
    End Sub

    Private Sub bt_CRX_JPKVAT_cofnij_Click(sender As Object, e As EventArgs) Handles bt_CRX_JPKVAT_cofnij.Click
        bt_crx_wykonaj_modyfikacje(bt_CRX_JPKVAT_cofnij, 8, "Usuwanie obsługi znaczników JPK_VAT z wzorców wydruku:", "Czy na pewno usunąć znaczniki JPK_VAT z wybranych wzorców wydruku ?", New Integer() {})
    End Sub

    ''' <summary>
    ''' This call passes the program folder as the path, then five checkbox states and two zeros.
    ''' </summary>
    Private Sub bt_crx_qr_wykonaj_Click(sender As Object, e As EventArgs) Handles bt_crx_qr_wykonaj.Click
        ' Pliki KSeFSection*.rpt leżą w katalogu programu.
        bt_crx_wykonaj_modyfikacje(bt_crx_qr_wykonaj, 9, "Dorabianie obsługi kodów QR i numerów KSeF dla wzorców wydruku:", "Czy na pewno dodać kody QR KSeF do wybranych wzorców wydruku ?", {101, 107, 117, 118}, Application.StartupPath, ch_crx_qr_drukowanie_odbiorcy.Checked, ch_crx_qr_NIPOdbiorcy.Checked, ch_crx_usun_kwadraty_podpisy.Checked, ch_crx_qr_male.Checked, ch_crx_qr_male_importuj_ponownie.Checked, 0, 0)
    End Sub

    ''' <summary>
    ''' The recipient NIP option is usable only while recipient printing is checked, and unchecking
    ''' clears it. Through this form, the QR call therefore never gets the NIP flag without the
    ''' recipient flag.
    ''' </summary>
    Private Sub ch_crx_qr_drukowanie_odbiorcy_CheckedChanged(sender As Object, e As EventArgs) Handles ch_crx_qr_drukowanie_odbiorcy.CheckedChanged
        ch_crx_qr_NIPOdbiorcy.Enabled = ch_crx_qr_drukowanie_odbiorcy.Checked
        If Not ch_crx_qr_drukowanie_odbiorcy.Checked Then ch_crx_qr_NIPOdbiorcy.Checked = False
    End Sub

    Private Sub ch_CRX_JPKVAT_towary_CheckedChanged(sender As Object, e As EventArgs) Handles ch_CRX_JPKVAT_towary.CheckedChanged
        lk_CRX_JPKVAT_towary.Enabled = ch_CRX_JPKVAT_towary.Checked
    End Sub

    ' Zaznacz jest kolumną 0 (CRX_refresh_wzorce): klik na niej albo podwójny klik na dalszej przełącza wybór.
    Private Sub grid_crx_popraw_CellClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles grid_crx_popraw.CellMouseClick
        ' RowIndex >= 0 skips the header row. Rows with a null wzw_id cannot be toggled.
        If e.RowIndex >= 0 AndAlso e.ColumnIndex = 0 Then
            If Not IsDBNull(grid_crx_popraw.Rows(e.RowIndex).Cells("wzw_id").Value) Then
                dgv_UstawWybrane(grid_crx_popraw, "wzw_id", "Zaznacz", True, True)
            End If
        End If
    End Sub

    Private Sub grid_crx_popraw_DblClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles grid_crx_popraw.CellMouseDoubleClick
        ' A double click toggles only outside column 0, so it does not add to the single-click
        ' toggle there.
        If e.RowIndex >= 0 AndAlso e.ColumnIndex > 0 Then
            If Not IsDBNull(grid_crx_popraw.Rows(e.RowIndex).Cells("wzw_id").Value) Then
                dgv_UstawWybrane(grid_crx_popraw, "wzw_id", "Zaznacz", True, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Space toggles the current selection through dgv_UstawWybrane without the null wzw_id check
    ''' that the mouse handlers make.
    ''' </summary>
    Private Sub grid_crx_popraw_KeyDown(sender As Object, e As KeyEventArgs) Handles grid_crx_popraw.KeyDown
        If e.KeyCode = Keys.Space Then
            dgv_UstawWybrane(grid_crx_popraw, "wzw_id", "Zaznacz", True, True)
        End If
    End Sub
#End Region

#Region "Serwisowanie Nagłówków"
    ' Popraw zmienia nazwę wiersza wy_Naglowek, Powiel wstawia jego kopię pod nowym id i nazwą.
    Private Sub bt_NaglStopka_Popraw_Click(sender As Object, e As EventArgs) Handles bt_NaglStopka_Popraw.Click, grid_NaglStopka.CellDoubleClick, bt_NaglStopka_Powiel.Click
        ' One handler serves both buttons and a grid double click. Powiel is True only for the
        ' copy button, so a double click acts as Popraw.
        Dim Powiel As Boolean = sender Is bt_NaglStopka_Powiel
        Dim bt As Button = If(Powiel, bt_NaglStopka_Powiel, bt_NaglStopka_Popraw)
        If (Not bZalogowano) Or (cmb_pdm9.SelectedIndex = -1) Then Exit Sub
        If grid_NaglStopka.SelectedRows.Count < 1 Then
            Wspolne_RALSAZA.TipShowUni(bt, "Wybierz nagłówek/stopkę", True, 1.5D)
            Exit Sub
        End If
        Dim W As DataGridViewRow = grid_NaglStopka.SelectedRows(0)
        ' Standard rows cannot be renamed, but they can still be copied.
        If Not Powiel AndAlso W.Cells("wngl_Standardowy").Value Then
            Wspolne_RALSAZA.TipShowUni(bt, "Nie można poprawiać nagłówków/stopek standardowych", True, 1.5D)
            Exit Sub
        End If
        ' The suggested name is the current one, with " - kopia" added when copying. Cancel
        ' returns an empty string, and that or a blank entry aborts before any connection is
        ' opened.
        Dim Nazwa As String = InputBox(W.Cells("Rodzaj").Value & " - nazwa:", If(Powiel, "Powiel", "Popraw"), W.Cells("wngl_Nazwa").Value & If(Powiel, " - kopia", "")).Trim
        If Nazwa = "" Then Exit Sub

        Dim cn As SqlConnection = NewSqlConn(podmioty.Rows(cmb_pdm9.SelectedIndex)("pd_licEmail").ToString.Trim, -1)
        If cn Is Nothing Then Exit Sub
        ' @id picks the row to rename, or the source row to copy. @nazwa is the new name in both
        ' cases.
        Dim p As New List(Of SqlParameter) From {New SqlParameter("@id", W.Cells("wngl_Id").Value), New SqlParameter("@nazwa", Nazwa)}
        Dim sql As String = "UPDATE dbo.wy_Naglowek SET wngl_Nazwa=@nazwa WHERE wngl_Id=@id"
        ' A new id is fetched only when copying. For a rename, Nowy stays 0 and is not used.
        Dim Nowy As Integer = If(Powiel, tbl_insIdent_max_id(cn, "wy_naglowek", 1, Nothing), 0)
        If Powiel Then
            p.Add(New SqlParameter("@nowy", SqlDbType.Int) With {.Value = Nowy})
            ' The column list is split on commas. Each column is copied as is, except wngl_Id,
            ' wngl_Nazwa and wngl_Standardowy, which are matched regardless of case. For example,
            ' columns wngl_Id,wngl_Nazwa,x give INSERT INTO dbo.wy_Naglowek (wngl_Id, wngl_Nazwa,
            ' x) SELECT @nowy, @nazwa, x FROM dbo.wy_Naglowek WHERE wngl_Id=@id.
            Dim pola As String() = sql_ListaPolDoSQLa(cn, "wy_Naglowek", Nothing).Split(","c)
            ' Kopia dostaje nowe id i nazwę; nie jest standardowa, więc można ją poprawiać i usuwać.
            sql = "INSERT INTO dbo.wy_Naglowek (" & String.Join(", ", pola) & ") SELECT " &
                String.Join(", ", pola.Select(Function(c) If(c.ToLower = "wngl_id", "@nowy", If(c.ToLower = "wngl_nazwa", "@nazwa", If(c.ToLower = "wngl_standardowy", "0", c))))) &
                " FROM dbo.wy_Naglowek WHERE wngl_Id=@id"
        End If
        ' The copy is executed only when Nowy is above 0, while a rename always runs. Pools are
        ' then cleared and the list is reloaded in both cases.
        If Not Powiel OrElse Nowy > 0 Then sql_Exec(cn, True, sql, "Błąd zapisu nagłówka/stopki", Nothing, p.ToArray, 1500)
        cn.Close()
        cn.Dispose()
        SqlConnection.ClearAllPools()
        NaglowekStopka_Reload()
    End Sub
#End Region

#Region "Skutki Magazynowe"
    ' Wybrany dokument handlowy z jego dokumentami magazynowymi (dok_DoDokId), albo dokument
    ' magazynowy z jego fakturą; po wierszu na dokument magazynowy.
    Private Sub bt_sm_Dokum_Click(sender As Object, e As EventArgs) Handles bt_sm_Dokum.Click
        ' The same three guards as the EPP export run here, each with a tip on the button.
        If bgwLogResult_work Then
            TipShowUni(bt_sm_Dokum, ToolTip1, "Trwa inna operacja", True, 1.5D)
            Exit Sub
        End If
        If Not bZalogowano Then
            TipShowUni(bt_sm_Dokum, ToolTip1, "Nie zalogowano Do SQLa", True, 1.5D)
            Exit Sub
        End If
        If cmb_sm_pdm.SelectedIndex = -1 Then
            TipShowUni(bt_sm_Dokum, ToolTip1, "Nie jest wybrany podmiot", True, 1.5D)
            Exit Sub
        End If
        Dim Nr As String = InputBox("Pełny numer dokumentu:", "Wybierz dokument").Trim
        If Nr = "" Then Exit Sub

        ' The grid is unbound and both action buttons are disabled before the query, so they stay
        ' disabled when the connection fails, the read fails or no document is found.
        grid_sm.DataSource = Nothing
        bt_sm_odloz.Enabled = False
        bt_sm_wywolaj.Enabled = False
        Dim cn As SqlConnection = NewSqlConn(podmioty.Rows(cmb_sm_pdm.SelectedIndex)("pd_licEmail").ToString.Trim, -1)
        If cn Is Nothing Then Exit Sub
        ' D is the document with the given number. When D is a stock document, M is D itself and F
        ' is its dok_DoDokId document, but only if that has dok_Typ 2. Otherwise F is D and M is
        ' each stock document pointing to D. A commercial document with no stock documents still
        ' gives one row, with null M columns. Ksie is 1 when either side has dok_StatusKsieg 3,
        ' and Skutek and MMTylko always start at 0.
        Dim sql As String = "SELECT 0 as Poziom, F.dok_Id as FSId, F.dok_NrPelny as FSNr, F.dok_DataWyst as FSData, F.dok_Typ as FSTyp, F.dok_Podtyp as FSPTyp, " &
            "M.dok_Id as MagId, M.dok_NrPelny as MagNr, M.dok_DataWyst as MagData, " &
            "cast (CASE WHEN ISNULL(F.dok_StatusKsieg,0)=3 OR ISNULL(M.dok_StatusKsieg,0)=3 THEN 1 ELSE 0 END as bit) as Ksie, cast (0 as bit) as Skutek, cast (0 as bit) as MMTylko " & NewLine(1) &
            "FROM dbo.dok__Dokument D " &
            "LEFT JOIN dbo.dok__Dokument F ON (D.dok_JestRuchMag=0 AND F.dok_Id=D.dok_Id) OR (D.dok_JestRuchMag=1 AND F.dok_Id=D.dok_DoDokId AND F.dok_Typ=2) " &
            "LEFT JOIN dbo.dok__Dokument M ON (D.dok_JestRuchMag=1 AND M.dok_Id=D.dok_Id) OR (D.dok_JestRuchMag=0 AND M.dok_DoDokId=D.dok_Id AND M.dok_JestRuchMag=1) " &
            "WHERE D.dok_NrPelny=@nr ORDER BY M.dok_DataWyst, M.dok_Id"
        ' The number is passed as the @nr parameter. The result fills the shared DTSMPoz table,
        ' which is bound to the grid only when it has rows.
        If sql_Select(cn, True, DTSMPoz, sql, "Błąd odczytu dokumentu", Nothing, 1500, {New SqlParameter("@nr", Nr)}) Then
            If DTSMPoz.Rows.Count = 0 Then
                TipShowUni(bt_sm_Dokum, ToolTip1, "Nie znaleziono dokumentu", True, 1.5D)
            Else
                grid_sm.DataSource = DTSMPoz
                lb_sm_Dokum.Text = "Wybrany dokument: " & Nr
                bt_sm_odloz.Enabled = True
                bt_sm_wywolaj.Enabled = True
            End If
        End If
        cn.Close()
        cn.Dispose()
    End Sub

    ''' <summary>
    ''' This only shows a tip and performs no operation.
    ''' </summary>
    Private Sub plus_skutekMag_Click(sender As Object, e As EventArgs) Handles plus_skutekMag.Click
        TipShowUni(plus_skutekMag, "Opcja wymaga CynoZa PLUS", True, 1.5D)
    End Sub

    ''' <summary>
    ''' A tip on the grid is shown only when copying to the clipboard fails.
    ''' </summary>
    Private Sub sm_KopiujWynikToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles sm_KopiujWynikToolStripMenuItem.Click
        If Not (kopiuj_grid_do_schowka(grid_sm, False)) Then
            tipshowtbc2(grid_sm, "Błąd kopiowania do schowka", True)
        End If
    End Sub
#End Region
End Class
