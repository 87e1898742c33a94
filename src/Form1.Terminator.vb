Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' Wywoływane z Form1.Shown
    Private Sub TerminatorInit()
        ' With the current year r, the list holds r-1, r and r+1 as text.
        Dim r As Integer = Date.Today.Year
        cmbM_Rok.Init(lk_term_NumStart, False, "", False, "", False)
        cmbM_Rok.Dodaj({(r - 1).ToString, r.ToString, (r + 1).ToString}, r - 1, r)
        cmbM_TermKhPozostawUsPoz.Init(lk_term_FirmySGT_PozostawUsnPoz, False, "", False, "", False)
        cmbM_TermKhPozostawUsPoz.Dodaj({"Usuń", "Pozostaw"}, 1, 2)
        cmbM_TermTwPozostawUsPoz.Init(lk_term_TowarySGT_PozostawUsunPoz, False, "", False, "", False)
        cmbM_TermTwPozostawUsPoz.Dodaj({"Usuń", "Pozostaw"}, 1, 2)
        cmbM_TermKhPozostawGrupCech.Init(lk_term_FirmySGT_PozostawGrupCech, False, "", False, "", False)
        cmbM_TermKhPozostawGrupCech.Dodaj({"grupy", "cechą"}, 1, 1)
        cmbM_TermTwPozostawGrupCech.Init(lk_term_TowarySGT_PozostawGrupCech, False, "", False, "", False)
        cmbM_TermTwPozostawGrupCech.Dodaj({"grupy", "cechą"}, 1, 1)
        ' Switching between groups and features reloads the matching selector from the database.
        cmbM_TermKhPozostawGrupCech.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf TermKhGCLaduj)
        cmbM_TermTwPozostawGrupCech.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf TermTwGCLaduj)
        ' id = indeks w ProgramyGT
        opc_term_Programy.Init(lk_term_DeklaracjeKsg, "Wybierz Programy", {"Rachmistrz GT", "Rewizor GT", "Gratyfikant GT"}.Select(Function(s, i) New Wybor_Opcji.StrDaneOpcjiPozycje With {.Id = i + 1, .Nazwa = s}).ToArray, True, "Wszystkie")
        ' The link stays disabled until ch_term_DeklaracjeKsg is checked in the PLUS version.
        lk_term_DeklaracjeKsg.Enabled = False
        TermGCLaduj()
    End Sub

    ' Listy grup/cech wybranego podmiotu
    Private Sub TermGCLaduj() Handles cmb_pdm6_terminator.SelectedIndexChanged
        ' The customer list and the product list are both reloaded whenever the selected entity
        ' changes.
        TermKhGCLaduj()
        TermTwGCLaduj()
    End Sub

    Private Sub TermKhGCLaduj()
        ' When WybraneId is 2, the list comes from sl_CechaKh; any other value reads sl_GrupaKh.
        TermGCLaduj(opc_TermKhPozostawGC, lk_term_FirmySGT_PozostawGCWybierz, If(cmbM_TermKhPozostawGrupCech.WybraneId = 2, "SELECT ckh_Id, ckh_Nazwa FROM dbo.sl_CechaKh ORDER BY ckh_Nazwa", "SELECT grk_Id, grk_Nazwa FROM dbo.sl_GrupaKh ORDER BY grk_Nazwa"))
    End Sub

    Private Sub TermTwGCLaduj()
        ' The product lists follow the same rule, reading sl_CechaTw for 2 and sl_GrupaTw
        ' otherwise.
        TermGCLaduj(opc_TermTwPozostawGC, lk_term_TowarySGT_PozostawGCWybierz, If(cmbM_TermTwPozostawGrupCech.WybraneId = 2, "SELECT ctw_Id, ctw_Nazwa FROM dbo.sl_CechaTw ORDER BY ctw_Nazwa", "SELECT grt_Id, grt_Nazwa FROM dbo.sl_GrupaTw ORDER BY grt_Nazwa"))
    End Sub

    ''' <summary>
    ''' opc is ByRef because it is replaced by a new instance, and the caller's field must point to
    ''' the rebuilt selector. The SQL must return the id in column 0 and the name in column 1.
    ''' </summary>
    Private Sub TermGCLaduj(ByRef opc As Wybor_Opcji, lk As LinkLabel, sql As String)
        Dim dt As New DataTable
        ' Without a login or a selected entity, dt stays empty, so the selector is rebuilt with no
        ' items and the previous list is cleared.
        If bZalogowano AndAlso cmb_pdm6_terminator.SelectedIndex >= 0 Then
            Dim cn As SqlClient.SqlConnection = NewSqlConn(podmioty.Rows(cmb_pdm6_terminator.SelectedIndex)("pd_licEmail").ToString.Trim, -1)
            ' If NewSqlConn returns Nothing, nothing is read and dt stays empty.
            If cn IsNot Nothing Then sql_Select(cn, True, dt, sql, "Błąd odczytu grup/cech") : cn.Close() : cn.Dispose()
        End If
        ' The old selector is finished before it is replaced.
        opc.Zakoncz()
        opc = New Wybor_Opcji
        opc.Init(lk, "Wybierz", dt.Rows.Cast(Of DataRow).Select(Function(w) New Wybor_Opcji.StrDaneOpcjiPozycje With {.Id = w(0), .Nazwa = w(1).ToString}).ToArray, False, "")
    End Sub

    ''' <summary>
    ''' Unchecking the box raises CheckedChanged again. On that second pass Checked is False, so
    ''' TermPlus returns True and does not loop.
    ''' </summary>
    Private Function TermPlus(ch As CheckBox) As Boolean
        If ch.Checked AndAlso Not bWersjaPlus Then
            TipShowUni(ch, ToolTip1, "Opcja wymaga CynoZa PLUS", True, 1.5D)
            ch.Checked = False
            Return False
        End If
        Return True
    End Function

    Private Sub ch_term_FirmySGT_CheckedChanged(sender As Object, e As EventArgs) Handles ch_term_FirmySGT.CheckedChanged, ch_term_FirmySGT_Pozostaw.CheckedChanged
        ' Only the "keep" checkbox needs PLUS; the main customer deletion option stays available
        ' without it.
        TermPlus(ch_term_FirmySGT_Pozostaw)
        term_KhPozostawGCZmiana()
    End Sub

    Private Sub ch_term_TowarySGT_CheckedChanged(sender As Object, e As EventArgs) Handles ch_term_TowarySGT.CheckedChanged, ch_term_TowarySGT_Pozostaw.CheckedChanged
        TermPlus(ch_term_TowarySGT_Pozostaw)
        term_TwPozostawGCZmiana()
    End Sub

    Private Sub ch_term_ZK_CheckedChanged(sender As Object, e As EventArgs) Handles ch_term_ZK.CheckedChanged
        TermPlus(ch_term_ZK)
        ' The date follows the final checked state, after TermPlus may have cleared it.
        dt_term_DataZK.Enabled = ch_term_ZK.Checked
    End Sub

    Private Sub ch_term_NumStart_CheckedChanged(sender As Object, e As EventArgs) Handles ch_term_NumStart.CheckedChanged
        lk_term_NumStart.Enabled = ch_term_NumStart.Checked
    End Sub

    ' Obok pola stoi znaczek PLUS (PictureBox2)
    Private Sub ch_term_FZal_CheckedChanged(sender As Object, e As EventArgs) Handles ch_term_FZal.CheckedChanged
        TermPlus(ch_term_FZal)
    End Sub

    Private Sub ch_term_DeklaracjeKsg_CheckedChanged(sender As Object, e As EventArgs) Handles ch_term_DeklaracjeKsg.CheckedChanged
        ' The link is enabled only in the PLUS version with the box checked. When TermPlus
        ' unchecks the box, the re-raised event disables the link.
        lk_term_DeklaracjeKsg.Enabled = TermPlus(ch_term_DeklaracjeKsg) AndAlso ch_term_DeklaracjeKsg.Checked
    End Sub

    Private Sub plus_pb_deklksg_Click(sender As Object, e As EventArgs) Handles plus_pb_deklksg.Click
        tipshowtbc2(ch_term_DeklaracjeKsg, "Opcja" + NewLine(1) + "wymaga" + NewLine(1) + "CynoZa" + NewLine(1) + "PLUS", True)
    End Sub

    Private Sub bt_terminator_wykonaj_Click(sender As Object, e As EventArgs) Handles bt_terminator_wykonaj.Click
        ' A second click during a running operation is ignored without a message.
        If WTrakcieOperacji Then Exit Sub
        If bgwLogResult_work Then
            tipshowtbc2(bt_terminator_wykonaj, "Trwa inna operacja", True)
            Exit Sub
        End If
        If Not bZalogowano Then
            tipshowtbc2(bt_terminator_wykonaj, "Nie zalogowano do SQLa", True)
            Exit Sub
        End If
        If cmb_pdm6_terminator.SelectedIndex = -1 Then
            tipshowtbc2(bt_terminator_wykonaj, "Nie jest wybrany podmiot", True)
            Exit Sub
        End If
        Dim folder As String = tx_term_Folder.Text.Trim
        ' The folder is required only when one of the two exports is checked.
        If (ch_term_rem.Checked OrElse ch_term_nal.Checked) AndAlso Not IO.Directory.Exists(folder) Then
            tipshowtbc2(tx_term_Folder, "Brak folderu na pliki eksportu", True)
            Exit Sub
        End If
        ' The same selection is used for validation here and later as the SQL parameters.
        Dim grupy As Integer() = opc_TermTwPozostawGC.ZaznaczoneID
        If ch_term_TowarySGT.Checked AndAlso ch_term_TowarySGT_Pozostaw.Checked AndAlso grupy.Length = 0 Then
            tipshowtbc2(lk_term_TowarySGT_PozostawGCWybierz, "Wybierz grupy", True)
            Exit Sub
        End If
        Dim rw As DataRow = podmioty.Rows(cmb_pdm6_terminator.SelectedIndex)
        Dim baza As String = rw("pd_licEmail").ToString.Trim
        ' DefaultButton2 makes "No" the default answer, and "No" cancels the run.
        If MsgBox("Wybrane dane podmiotu " & baza & " zostaną nieodwracalnie usunięte." & NewLine(1) & "Czy wykonano archiwizację danych ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, Reg_Proj) = MsgBoxResult.No Then Exit Sub
        Dim cn As SqlClient.SqlConnection = NewSqlConn(baza, -1)
        If cn Is Nothing Then Exit Sub
        ' When pracuje_subiekt returns True, the run stops and the connection is released.
        If pracuje_subiekt(cn, baza, True) Then
            cn.Close() : cn.Dispose()
            Exit Sub
        End If
        ' The busy flag is set only after every check has passed, so the early exits above leave
        ' it unset.
        WTrakcieOperacji = True
        wyniksql_Clear()
        wynikSql.Columns.Add("Wiadomość", GetType(String))
        grid_terminator.DataSource = wynikSql
        Dim ok As Boolean = True
        Dim ro As DataRow
        If ch_term_nal.Checked Then
            ro = wyniksql_DodajInfo("Eksport rozrachunków.....")
            ' The result is converted with CBool, and it decides whether the later steps run.
            ok = CBool(gen_epp_rozrachunkowe(rw, Nothing, IO.Path.Combine(folder, "Rozrachunki.epp"), True, True, True, True))
            ro("Wiadomość") &= If(ok, "......OK", "......Błąd")
        End If
        ' The inventory export runs only if the settlements export succeeded or was not requested.
        If ok AndAlso ch_term_rem.Checked Then
            Dim mag As New DataTable
            ok = sql_Select(cn, True, mag, "SELECT * FROM dbo.sl_Magazyn ORDER BY mag_Symbol", "Błąd odczytu magazynów")
            For Each m As DataRow In mag.Rows
                If Not ok Then Exit For
                ro = wyniksql_DodajInfo("Eksport remanentu magazynu " & m("mag_Symbol").ToString.Trim & ".....")
                ' Characters that are invalid in file names are replaced by underscores. For
                ' example, the symbol "A/B" produces "Remanent_A_B.epp".
                ok = genepp_remanent(rw, m, IO.Path.Combine(folder, "Remanent_" & String.Join("_", m("mag_Symbol").ToString.Trim.Split(IO.Path.GetInvalidFileNameChars)) & ".epp"), True, dt_term_DataRem.Value, False, CInt(num_term_podziel.Value), ch_term_centrala.Checked)
                ro("Wiadomość") &= If(ok, "......OK", "......Błąd")
            Next
        End If

        ' {opis, sql, tabela}; opcje bez tabel w programie są pomijane
        Dim opcje As New List(Of String())
        ' Options without table descriptions are only reported as skipped and delete nothing.
        Dim pominiete As New List(Of String)
        If ch_term_DokSGT.Checked Then
            ' Keeping advance invoices or ZK orders sends the whole document deletion to the
            ' skipped list.
            If ch_term_FZal.Checked OrElse ch_term_ZK.Checked Then
                pominiete.Add("Subiekt GT z pozostawieniem faktur zaliczkowych/ZK")
            Else
                ' One DELETE is added per table in the listed order. All of them share one
                ' description, which groups them for compaction.
                For Each t In {"dok_MagWart", "dok_MagRuch", "dok_Pozycja", "dok_Vat", "dok__DokumentKsef", "dok__Dokument", "nz_RozDekret", "nz_FinanseNota", "nz_Kompensata", "nz_Cesja", "nz_RaportKasowy", "nz_WyciagBankowy", "nz__Finanse"}
                    opcje.Add({"Usuwanie dokumentów i rozrachunków", "DELETE FROM dbo." & t, t})
                Next
                ' Stock rows are kept but their quantities are zeroed.
                opcje.Add({"Usuwanie dokumentów i rozrachunków", "UPDATE dbo.tw_Stan SET st_Stan=0, st_StanRez=0", "tw_Stan"})
            End If
        End If
        If ch_term_NumStart.Checked Then pominiete.Add("Numery początkowe dla roku " & cmbM_Rok.WybraneId)
        If ch_term_urzFiskal.Checked Then opcje.Add({"Usuwanie raportów fiskalnych", "DELETE FROM dbo.rf__RaportyFiskalne", "rf__RaportyFiskalne"})
        If ch_term_TowarySGT.Checked Then
            ' Keeping products by feature is skipped; only keeping by group builds a WHERE clause.
            If ch_term_TowarySGT_Pozostaw.Checked AndAlso cmbM_TermTwPozostawGrupCech.WybraneId = 2 Then
                pominiete.Add("Towary z pozostawieniem wg cech")
            Else
                ' For example, with WybraneId 1 and two selected groups, the clause is "WHERE
                ' ISNULL(tw_IdGrupa, -1) IN (@g0, @g1)"; any other WybraneId inserts NOT before
                ' it. Products without a group compare as -1. When "keep" is unchecked, there is
                ' no WHERE and all products are deleted.
                opcje.Add({"Usuwanie towarów", "DELETE FROM dbo.tw__Towar" & If(ch_term_TowarySGT_Pozostaw.Checked, " WHERE " & If(cmbM_TermTwPozostawUsPoz.WybraneId = 1, "", "NOT ") & "ISNULL(tw_IdGrupa, -1) IN (" & String.Join(", ", grupy.Select(Function(g, i) "@g" & i)) & ")", ""), "tw__Towar"})
                ' This removes stock rows whose product no longer exists after the deletion above.
                opcje.Add({"Usuwanie towarów", "DELETE FROM dbo.tw_Stan WHERE st_TowId NOT IN (SELECT tw_Id FROM dbo.tw__Towar)", "tw_Stan"})
            End If
        End If
        If ch_term_FirmySGT.Checked Then
            If ch_term_FirmySGT_Pozostaw.Checked Then
                pominiete.Add("Kontrahenci z pozostawieniem wg grup/cech")
            Else
                opcje.Add({"Usuwanie kontrahentów", "DELETE FROM dbo.adr__Ewid WHERE adr_TypAdresu=1", "adr__Ewid"})
                opcje.Add({"Usuwanie kontrahentów", "DELETE FROM dbo.kh__Kontrahent", "kh__Kontrahent"})
            End If
        End If
        If ch_term_DeklaracjeKsg.Checked Then pominiete.Add("Deklaracje z programów: " & opc_term_Programy.ZaznaczoneIdSQLStr)
        If ch_term_gestor_szanse.Checked Then pominiete.Add("Gestor GT")
        If ch_term_Gratyf.Checked Then
            ' Employee and contract tables are appended only for the full Gratyfikant deletion.
            For Each t In {"plb_WyplataSkladnik", "plb_ListaPlac", "pl_ListaPlac", "plb_RachunekDoUmowyCP", "pl_RachunekDoUmowyCP"}.Concat(If(rb_term_GGT_Full.Checked, {"plb_UmowaCPHarmonogram", "plb_UmowaCP_Parametry_Zestaw", "plb_UmowaCP", "plb_UmowaZestawSkladnik", "plb_UmowaSkladnik", "plb_Umowa", "pr_Pracownik"}, New String() {}))
                opcje.Add({"Usuwanie danych Gratyfikanta", "DELETE FROM dbo." & t, t})
            Next
            If Not ch_term_GGT_Slowniki.Checked Then pominiete.Add("Słowniki Gratyfikanta")
        End If
        If ch_term_SferaPW.Checked Then pominiete.Add("Dokumenty PW remanentu przez Sferę")
        For Each p As String In pominiete
            wyniksql_DodajInfo("Pominięto (brak opisu tabel): " & p)
        Next

        ' Distinct keeps tables such as tw_Stan, which can come from both documents and products,
        ' to a single entry.
        Dim tabele As String() = opcje.Select(Function(o) o(2)).Distinct.ToArray
        Dim dtTrig As New DataTable, dtConst As New DataTable
        ' With nothing to delete, the trigger handling, compaction and ins_ident update are all
        ' skipped.
        If ok AndAlso tabele.Length > 0 Then
            ro = wyniksql_DodajInfo("Wyłączanie triggerów i więzów.....")
            ' The same dtTrig and dtConst are passed to both calls, disabling here and enabling
            ' after the loop.
            ok = DBConstTrigOnOff(cn, dtTrig, dtConst, tabele, False)
            ro("Wiadomość") &= If(ok, "......OK", "......Błąd")
            If ok Then
                For i As Integer = 0 To opcje.Count - 1
                    ' Only the grouped product deletion contains "@g". Its parameter names come
                    ' from the same index pattern as the names built into the SQL text.
                    If opcje(i)(1).Contains("@g") Then
                        ro = wyniksql_DodajInfo(opcje(i)(0) & " (" & opcje(i)(2) & ")")
                        ok = sql_Exec(cn, True, opcje(i)(1), "Błąd usuwania towarów", Nothing, grupy.Select(Function(g, j) New SqlClient.SqlParameter("@g" & j, g)).ToArray, 18000)
                        ro("Wiadomość") &= If(ok, "......OK", "......Błąd")
                    Else
                        ok = sql_wykonaj_opcja(cn, opcje(i)(0), opcje(i)(1), opcje(i)(2))
                    End If
                    ' The loop stops at the first failure, but triggers and constraints are still
                    ' re-enabled below.
                    If Not ok Then Exit For
                    ' Compaction runs after the last entry of each description group. For example,
                    ' with descriptions A, A, B, it runs after index 1 and after index 2.
                    If ch_term_KompaktujWtrakcie.Checked AndAlso bWersjaPlus AndAlso (i = opcje.Count - 1 OrElse opcje(i + 1)(0) <> opcje(i)(0)) Then sql_term_wykonaj_kompaktowanie(cn, baza)
                Next
                ro = wyniksql_DodajInfo("Włączanie triggerów i więzów.....")
                ' Re-enabling is attempted even after a failed deletion, and its result is
                ' combined into ok.
                Dim wlaczone As Boolean = DBConstTrigOnOff(cn, dtTrig, dtConst, tabele, True)
                ro("Wiadomość") &= If(wlaczone, "......OK", "......Błąd")
                ok = ok AndAlso wlaczone
            End If
        End If
        ' Compaction and the ins_ident reset follow a deletion only.
        If ok AndAlso tabele.Length > 0 Then
            ' This compaction runs whenever deletion succeeded, regardless of PLUS or the
            ' during-run option.
            sql_term_wykonaj_kompaktowanie(cn, baza)
            ' The ins_ident update runs only when ch_term_insident is unchecked.
            If Not ch_term_insident.Checked Then
                ro = wyniksql_DodajInfo("Aktualizacja identyfikatorów (ins_ident).....")
                ProgressBar.Value = 0 : ProgressBar.Visible = True
                ro("Wiadomość") &= If(AktualizacjaInsIdent(cn, Nothing, baza), "......OK", "......Błąd")
                ProgressBar.Visible = False
            End If
        End If
        ' Clearing the pools drops any pooled connection to the database, not just this one, once
        ' the deletions are done.
        SqlClient.SqlConnection.ClearPool(cn)
        cn.Close() : cn.Dispose()
        SqlClient.SqlConnection.ClearAllPools()
        WTrakcieOperacji = False
        ' The final message reflects ok, which is False after the first failed step.
        MsgBox(If(ok, "Gotowe....", "Błąd...."), MsgBoxStyle.Information, Reg_Proj)
    End Sub

End Class
