''' <summary>
''' Exercises Form1 event handlers by setting its controls directly or by calling members through
''' reflection, then asserting on control and flag state. Each test builds its own Form1 inside a
''' Using block, so state does not carry over between tests. Wywolaj reaches private handlers and
''' protected grid overrides by name. Some tests first wire private fields that the handlers read,
''' such as the analytics picker or the window in _cancelState.
''' </summary>
Public Class Handlers2Tests
    Private Shared Function Wywolaj(f As Object, nazwa As String, ParamArray args() As Object) As Object
        ' Searches public and non-public instance methods, so protected overrides inherited from a
        ' base class are found too. A misspelled name makes GetMethod return Nothing, and the
        ' Invoke call then throws NullReferenceException. Exceptions raised inside the target
        ' arrive wrapped in TargetInvocationException.
        Return f.GetType().GetMethod(nazwa, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).Invoke(f, args)
    End Function

    ' Import Kartotek: zmiana loginu, hasła, zapytania, firmy docelowej i Windows auth rozłącza źródło
    <Fact>
    Public Sub ImportKartotek_ZmianyRozlaczajaZrodlo()
        Using f As New Form1
            ' The combo needs one item so that setting SelectedIndex to 0 in the change list is
            ' valid instead of throwing.
            f.cmb_ikt_pdm.Items.Add("A")
            Dim zmiany As Action() = {Sub() f.tx_ikt_login.Text = "sa", Sub() f.tx_ikt_pass.Text = "x", Sub() f.tx_ikt_sqlSel.Text = "SELECT 1",
                                      Sub() f.cmb_ikt_pdm.SelectedIndex = 0, Sub() f.ch_ikt_winauth.Checked = True}
            ' Before each change the source is marked connected and logged in again, so each
            ' change is checked on its own. The Windows auth change comes last, so the checks
            ' after the loop see its effect.
            For Each zmiana In zmiany
                Wywolaj(f, "IKT_ZrodloDanychPolaczono", True)
                f.IKT_SqlZalogowano = True
                zmiana()
                Assert.False(f.IKT_ZrodloPoloczono)
                Assert.False(f.SendEppButton.Enabled)
            Next
            ' After the Windows auth tick, the login flag stays cleared and both credential boxes
            ' are disabled; unticking it must enable them again.
            Assert.False(f.IKT_SqlZalogowano)
            Assert.False(f.tx_ikt_login.Enabled Or f.tx_ikt_pass.Enabled)
            f.ch_ikt_winauth.Checked = False
            Assert.True(f.tx_ikt_login.Enabled And f.tx_ikt_pass.Enabled)
        End Using
    End Sub

    ' Kopiowanie i Crystal: pola wyboru włączają swoje linki; zdjęcie składników płacowych zdejmuje zestawy, odbiorcy - NIP
    <Fact>
    Public Sub PolaWyboru_WlaczajaLinki()
        Using f As New Form1
            Dim pary As New List(Of Tuple(Of CheckBox, Control())) From {
                Tuple.Create(f.ch_cpy_Grat_SkladPlac, New Control() {f.lk_cpy_Grat_SkladPlac, f.lk_cpy_Grat_SkladPlac2}),
                Tuple.Create(f.ch_cpy_Grat_Tresci, New Control() {f.lk_cpy_Grat_Tresci, f.lk_cpy_Grat_Tresci_Poz}),
                Tuple.Create(f.ch_cpy_Rew_AnalCpy, New Control() {f.lk_cpy_Rew_AnalCpy}),
                Tuple.Create(f.ch_CRX_JPKVAT_towary, New Control() {f.lk_CRX_JPKVAT_towary}),
                Tuple.Create(f.ch_crx_qr_drukowanie_odbiorcy, New Control() {f.ch_crx_qr_NIPOdbiorcy})}
            For Each p In pary
                p.Item1.Checked = True
                Assert.All(p.Item2, Sub(c) Assert.True(c.Enabled))
                p.Item1.Checked = False
                Assert.All(p.Item2, Sub(c) Assert.False(c.Enabled))
            Next
            ' Ticking the set checkbox must also tick the components checkbox, and unticking
            ' components must drop the set again.
            f.ch_cpy_Grat_ZestPlac.Checked = True
            Assert.True(f.ch_cpy_Grat_SkladPlac.Checked)
            f.ch_cpy_Grat_SkladPlac.Checked = False
            Assert.False(f.ch_cpy_Grat_ZestPlac.Checked)
            ' Recipient printing is ticked before the NIP box, matching the pair check above in
            ' which that tick enables it. Unticking recipient printing must then clear the NIP
            ' tick.
            f.ch_crx_qr_drukowanie_odbiorcy.Checked = True
            f.ch_crx_qr_NIPOdbiorcy.Checked = True
            f.ch_crx_qr_drukowanie_odbiorcy.Checked = False
            Assert.False(f.ch_crx_qr_NIPOdbiorcy.Checked)
            ' The copy reads the analytics picker, so unticking "Kopiuj Analityki" clears its choice
            Dim anal As Wybor_Opcji = GetType(Form1).GetField("opc_cpy_anal_wyb", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
            anal.Init(f.lk_cpy_Rew_AnalCpy, "Wybierz Schematy", {New Wybor_Opcji.StrDaneOpcjiPozycje With {.Id = 1, .Nazwa = "Pracownicy"}}, False, "")
            f.ch_cpy_Rew_AnalCpy.Checked = True
            anal.ZaznaczID(1, True)
            f.ch_cpy_Rew_AnalCpy.Checked = False
            Assert.False(anal(1))
        End Using
    End Sub

    ' Bez PLUS "wszystkie bazy" w skryptach wraca do stanu niezaznaczonego
    <Fact>
    Public Sub Skrypty_WszystkieBazyBezPlus()
        Using f As New Form1
            f.bWersjaPlus = False
            f.ch_skrypt_WszystkieBazy.Checked = True
            Assert.False(f.ch_skrypt_WszystkieBazy.Checked)
        End Using
    End Sub

    ' Zaznacz/Odznacz wszystkie: skrypty, InsMail, wzorce do kopiowania (tylko wiersze, które pokazuje filtr gridu)
    <Fact>
    Public Sub MenuZaznaczOdznacz_NaSwoichTabelach()
        Using f As New Form1
            For Each t In {f.SubjectScripts, f.pdm_ins, f.PrintTemplates}
                t.Columns.Add("wzw_id", GetType(Integer))
                t.Columns.Add("Zaznacz", GetType(Boolean))
                ' Each table gets one row with id 1 and one with a null id, giving two rows per
                ' table in the order scripts, mail, templates.
                t.Rows.Add(1, False)
                t.Rows.Add(DBNull.Value, False)
            Next
            f.grid_wz_cp.DataSource = f.PrintTemplates
            ' ISNULL turns the null id into 0, so the filter hides only the template row with id
            ' 1. The expected list is therefore True for the four script and mail rows, False for
            ' the hidden template row and True for the visible one.
            f.PrintTemplates.DefaultView.RowFilter = "ISNULL(wzw_id, 0) <> 1"
            f.MenuItemSkrypt_Zaznacz.PerformClick()
            f.MenuItemInsMail_Zaznacz.PerformClick()
            f.MenuItemInsCpWz_Zaznacz.PerformClick()
            Assert.Equal({True, True, True, True, False, True}, {f.SubjectScripts, f.pdm_ins, f.PrintTemplates}.SelectMany(Function(t) t.Rows.Cast(Of DataRow).Select(Function(r) CBool(r("Zaznacz")))))
            f.MenuItemSkrypt_Odznacz.PerformClick()
            f.MenuItemInsMail_Odznacz.PerformClick()
            f.MenuItemCpWz_Odznacz.PerformClick()
            Assert.DoesNotContain(True, {f.SubjectScripts, f.pdm_ins, f.PrintTemplates}.SelectMany(Function(t) t.Rows.Cast(Of DataRow).Select(Function(r) CBool(r("Zaznacz")))))
        End Using
    End Sub

    ' grid_crx_popraw: klik na Zaznacz (kolumna 0) albo podwójny klik na dalszej kolumnie przełącza wybór
    <Fact>
    Public Sub CrxGrid_KlikPrzelaczaZaznacz()
        Using f As New Form1
            Dim g As DataGridView = f.grid_crx_popraw
            g.Columns.Add("Zaznacz", "")
            g.Columns.Add("wzw_id", "")
            g.Columns.Add("wzw_Nazwa", "")
            g.Rows.Add(False, 5, "FS")
            g.Rows(0).Selected = True
            ' Builds left-button, single-click mouse arguments for row 0 at the given column, so
            ' one lambda serves both click kinds.
            Dim mysz = Function(kol As Integer) New DataGridViewCellMouseEventArgs(kol, 0, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            Wywolaj(g, "OnCellMouseClick", mysz(0))
            Assert.True(CBool(g.Rows(0).Cells("Zaznacz").Value))
            ' A single click outside column 0 must not toggle, so the value stays True; only the
            ' double click on column 2 flips it back to False.
            Wywolaj(g, "OnCellMouseClick", mysz(2))
            Assert.True(CBool(g.Rows(0).Cells("Zaznacz").Value))
            Wywolaj(g, "OnCellMouseDoubleClick", mysz(2))
            Assert.False(CBool(g.Rows(0).Cells("Zaznacz").Value))
        End Using
    End Sub

    ' Import Kartotek (Sfera): z poprawą istniejących nowy kontrahent dostaje symbol z importu
    <Fact>
    Public Sub ImportKontrahentow_NowyZPoprawaMaSymbol()
        Using f As New Form1, r As New result
            r.Show()
            ' The save routine reads the result window from _cancelState, so a shown window is
            ' stored there through reflection before the call.
            GetType(Form1).GetField("_cancelState", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(f, r)
            f.ch_ikt_PoprawIstniejaceRekordy.Checked = True
            Dim sgt As New InsERT.Subiekt
            Wywolaj(f, "IKT_Zapisz_KontrahenciSfera", sgt, Nothing, False, New List(Of Form1.CImportKH) From {New Form1.CImportKH With {.khSymbol = "ABC", .khNazwa = "Firma", .khRodzaj = 0}}, Nothing, False)
            ' The new contractor must be findable by the imported symbol ABC, even with correction
            ' of existing records ticked.
            Assert.True(sgt.KontrahenciManager.IstniejeWg("ABC", InsERT.KontrahentParamWyszukEnum.gtaKontrahentWgSymbolu))
        End Using
    End Sub
End Class
