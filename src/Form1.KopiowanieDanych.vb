' Copies chosen accounting, payroll and HR data from one source entity's database into each
' checked destination entity. The click handler checks the options and the running state, asks the
' user to confirm, and starts the log worker. It then waits until `_cancelState` is assigned and
' reports `InitOK`. Next it opens one connection named by the source entity and calls
' `cpy_kopiuj_dane` once for each checked destination, reading `_cancelState.Przerwij` between
' entities. `SprawdzBazyTabele` checks that given tables have the same column names in two
' databases.
Imports System.Data.SqlClient
Imports System.Threading
Imports System.ComponentModel
Imports CynoZa.JR.Utils.GUI.Forms

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Checks run in a fixed order and each failure shows a tooltip or error and returns before
    ''' anything is changed; only after both confirmations does the copy start, and the `podmioty`
    ''' rows are indexed by both the source combo index and the destination list index, so both
    ''' controls must list entities in the same row order.
    ''' </summary>
    Private Sub bt_cpy_kopiuj_Click(sender As Object, e As EventArgs) Handles CopyButton.Click
        Dim mySqlCon As SqlConnection = Nothing
        Dim lic_dst, lic_src As String
        Dim it As Integer
        Dim its As Integer
        Dim itd As Integer
        Dim msg1 As String
        Dim OneFirma As Boolean
        Dim OneKadry As Boolean
        Dim msg As String = "Raport z kopiowania danych księgowych" & NewLine() & NewLine()

        ' `bgwLogResult_work` stays True while the log worker runs, which blocks a second copy
        ' from starting on top of it.
        If bgwLogResult_work Then
            TipShowUni(CopyButton, ToolTip1, "Trwa inna operacja", True, 1.5)
            Exit Sub
        End If

        If Not bWersjaPlus Then
            TipShowUni(CopyButton, ToolTip1, "Opcja wymaga CynoZa PLUS", True, 1.5)
            Exit Sub
        End If

        If Not bZalogowano Then
            TipShowUni(CopyButton, ToolTip1, "Nie zalogowano Do SQLa", True, 1.5)
            Exit Sub
        End If

        If (chl_cpy_pdm_dst.CheckedItems.Count = 0) Or (cmb_cpy_pdm_src.SelectedIndex = -1) Then
            TipShowUni(CopyButton, ToolTip1, "Nie są wybrane podmioty", True, 1.5)
            Exit Sub
        End If

        ' With the SQL condition option on, at least one of the other fixed-asset options (all,
        ' state, `wnip`) must also be checked, otherwise the copy is refused.
        If ch_cpy_st_sql.Checked Then
            If Not ch_cpy_st_all.Checked Then
                If Not CopyStatusStateCheckBox.Checked Then
                    If Not ch_cpy_st_wnip.Checked Then
                        TipShowUni(CopyStatusStateCheckBox, ToolTip1, "Nie ma co kopiować", True, 1.5)
                        Exit Sub
                    End If
                End If
            End If
        End If

        If ch_cpy_st_sql.Checked Then
            If tx_cpy_st_sql.Text.Trim = "" Then
                TipShowUni(tx_cpy_st_sql, ToolTip1, "Wpisz warunek SQL", True, 1.5)
                Exit Sub
            End If
        End If

        ' Each option list below must have at least one selected ID when its checkbox is on.
        If CopyStatusCategoryCheckBox.Checked Then
            If opc_cpy_ST_kat.ZaznaczoneID.Length = 0 Then
                TipShowUni(lk_cpy_st_kat, ToolTip1, "Wybierz kategorie", True, 1.5)
                Exit Sub
            End If
        End If

        If ch_cpy_Kategorie.Checked Then
            If opc_cpy_Kat.ZaznaczoneID.Length = 0 Then
                TipShowUni(lk_cpy_Kategorie, ToolTip1, "Wybierz kategorie", True, 1.5)
                Exit Sub
            End If
        End If


        If ch_cpy_Rew_PieczecieKsg.Checked Then
            If opc_cpy_Piecz.ZaznaczoneID.Length = 0 Then
                TipShowUni(lk_cpy_piecz, ToolTip1, "Wybierz pieczęcie księgowe", True, 1.5)
                Exit Sub
            End If
        End If
        If ch_cpy_Rew_SchemImp.Checked Then
            If opc_cpy_SchIm.ZaznaczoneID.Length = 0 Then
                TipShowUni(lk_cpy_sch_im, ToolTip1, "Wybierz schematy", True, 1.5)
                Exit Sub
            End If
        End If

        If ch_cpy_Rew_AnalCpy.Checked Then
            If opc_cpy_anal_wyb.ZaznaczoneID.Length = 0 Then
                TipShowUni(lk_cpy_Rew_AnalCpy, ToolTip1, "Wybierz co synchronizować", True, 1.5)
                Exit Sub
            End If
        End If

        If ch_cpy_Grat_SkladPlac.Checked Then
            If opc_cpy_GratSP.ZaznaczoneID.Length = 0 Then
                TipShowUni(lk_cpy_Grat_SkladPlac2, ToolTip1, "Wybierz co synchronizować", True, 1.5)
                Exit Sub
            End If
        End If
        If ch_cpy_Grat_Tresci.Checked Then
            If opc_cpy_GratTr.ZaznaczoneID.Length = 0 Then
                TipShowUni(lk_cpy_Grat_Tresci_Poz, ToolTip1, "Wybierz co synchronizować", True, 1.5)
                Exit Sub
            End If
        End If
        ' Payroll sets are allowed only when payroll components are copied too, in mode 1
        ' (replace) with the "any" choice checked, so every component the sets refer to exists in
        ' the target.
        If ch_cpy_Grat_ZestPlac.Checked Then
            If Not opc_cpy_GratSP.IsDowolneChecked Or Not cmbM_cpt_GratSkl_wyp.WybraneId = 1 Or Not ch_cpy_Grat_SkladPlac.Checked Then
                TipShowUni(ch_cpy_Grat_ZestPlac, ToolTip1, "Kopiowanie Zestawów płacowych możliwe tylko przy kopiowaniu wszystkich składników płacowych", True, 1.5)
                Exit Sub
            End If
        End If

        ' Choice 1 (copying assets as a new OT document) is rejected for "all assets" or status
        ' index 0, since only assets in use qualify.
        If CopyStatusFromComboBox.SelectedIndex = 1 Then
            If ch_cpy_st_all.Checked OrElse cmb_cpy_st_status.SelectedIndex = 0 Then
                blad("Kopiowanie ŚT z tworzeniem nowego OT (do przekształceń firm) ma sens tylko dla środków trwałych będących w użytkowniu")
                Exit Sub
            End If
        End If

        ' Mode 1 replaces components; without also copying payroll sets, the target's sets lose
        ' their added components, so the user must confirm.
        If ch_cpy_Grat_SkladPlac.Checked AndAlso cmbM_cpt_GratSkl_wyp.WybraneId = 1 AndAlso Not ch_cpy_Grat_ZestPlac.Checked Then
            If FlexibleMessageBox.Show("<c><b>Uwaga !</b><cr>Wybrano opcję kopiowania skłądników płacowych, a jednocześnie<cr>nie wybrano opcji kopiowania Zestawów Płacowych.<cr>W takiej sytuacji w Zestawach Płacowych w bazie docelowej<cr>zostaną skasowane wszystkie dodane składniki<cr>Proszę rozważyć dopisywanie składników zamiast kopiowania<cr><cr><b>Czy kontynuować kopiowanie danych ?</b><cr></c>", "Kopiowanie danych Gratyfikanta", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                TipShowUni(CopyButton, ToolTip1, "Anulowano kopiowanie", True, 1.5)
                Exit Sub
            End If
        End If

        ' Mode 2 appends; appending every component, standard ones included, duplicates the
        ' standard entries.
        If ch_cpy_Grat_SkladPlac.Checked AndAlso cmbM_cpt_GratSkl_wyp.WybraneId = 2 AndAlso opc_cpy_GratSP.IsDowolneChecked Then
            If FlexibleMessageBox.Show("<c><b>Uwaga !</b><cr><cr>Wybrano opcję dopisania <b>WSZYSTKICH</b> składników płacowych<cr>W ten sposób zostaną powielone składniki standardowe Insert. Zalecane jest dopisanie tylko własnych skłądników<cr><cr><c><b>Czy kontynuować kopiowanie danych ?</b>", "Kopiowanie danych składników płacowych Gratyfikanta", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                TipShowUni(CopyButton, ToolTip1, "Anulowano kopiowanie", True, 1.5)
                Exit Sub
            End If
        End If

        If ch_cpy_Grat_Tresci.Checked AndAlso cmbM_cpy_GratTr_wyb.WybraneId = 2 AndAlso opc_cpy_GratTr.IsDowolneChecked Then
            If FlexibleMessageBox.Show("<c><b>Uwaga !</b><cr><cr>Wybrano opcję dopisania <b>WSZYSTKICH</b> treści dokumentów kadrowych<cr>W ten sposób zostaną powielone standardowe Insert'owe treści dokumentów. Zalecane jest dopisanie tylko własnych treści<cr><cr><c><b>Czy kontynuować kopiowanie danych ?</b>", "Kopiowanie danych treści dokumentów kadrowych Gratyfikanta", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                TipShowUni(CopyButton, ToolTip1, "Anulowano kopiowanie", True, 1.5)
                Exit Sub
            End If
        End If

        ' The last five destination items are always unchecked, and the copy loop below stops
        ' before them; with 12 items, indices 7 to 11 are cleared and the loop covers 0 to 6.
        For it = chl_cpy_pdm_dst.Items.Count - 5 To chl_cpy_pdm_dst.Items.Count - 1
            chl_cpy_pdm_dst.SetItemChecked(it, False)
        Next

        ' `FlexibleMessageBox` markup tags (`<c>`, `<b>`, `<cr>`, `<d>`) format this text;
        ' append-mode notes for each option are added below.
        msg1 = "<c><b>!!!! UWAGA !!!!</b>" & NewLine() &
                            "Kopiowanie zastępuje dane w bazie docelowej. Dane NIE SĄ DOPISYWANE !!!!" & NewLine()

        If ch_cpy_Kategorie.Checked Then
            If ch_cpy_Kategorie_Dopisz.Checked Then
                msg1 = msg1 & "Kategorie są dopisywane, a nie kasowane" & NewLine()
            End If
        End If
        If ch_cpy_Rew_PieczecieKsg.Checked Then
            If cmbM_cpy_piecz_wyb.WybraneId = 2 Then
                msg1 = msg1 & "Pieczęcie księgowe są dopisywane, a nie kasowane" & NewLine()
            End If
        End If
        If ch_cpy_Rew_SchemImp.Checked Then
            If cmbM_cpy_schim_wyb.WybraneId = 2 Then
                msg1 = msg1 & "Schematy importu są dopisywane, a nie kasowane" & NewLine()
            End If
        End If
        If ch_cpy_Grat_Tresci.Checked Then
            If cmbM_cpy_GratTr_wyb.WybraneId = 2 Then
                msg1 = msg1 & "Treści dokumentów kadrowych są dopisywane, a nie kasowane" & NewLine()
            End If
        End If
        If ch_cpy_Grat_SkladPlac.Checked Then
            If cmbM_cpt_GratSkl_wyp.WybraneId = 2 Then
                msg1 = msg1 & "Składniki płacowe są dopisywane, a nie kasowane" & NewLine()
            End If
        End If

        msg1 = msg1 & NewLine() & "Czy na pewno przekopiować dane do poniższych podmiotów: ? " & NewLine() & "<d>"
        For Each itxx As Object In chl_cpy_pdm_dst.CheckedItems
            msg1 = msg1 & NewLine() & itxx.ToString
        Next

        If FlexibleMessageBox.Show(msg1, "Pytanie", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
            Exit Sub
        End If

        ' Second gate: the user must confirm a backup exists.
        If MsgBox("Czy wykonano archiwizację ?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Pytanie") = MsgBoxResult.No Then
            Exit Sub
        End If
        Me.Refresh()

        ProgressBar.Visible = True
        ProgressBar.Value = 0
        MainStatusStrip.Refresh()
        Application.DoEvents()

        ' `_cancelState` is cleared so that the polling loop waits for the new worker to assign it
        ' and set `InitOK`; the UI thread sleeps in 100 ms steps until then.
        _cancelState = Nothing
        bgwLogResult = New BackgroundWorker
        bgwLogResult.WorkerSupportsCancellation = True
        bgwLogResult_work = True
        bgwLogResult.RunWorkerAsync()

        Do While _cancelState Is Nothing OrElse Not _cancelState.InitOK
            Thread.Sleep(100)
        Loop

        LogResult(msg)
        ' `its` counts only the real entities, excluding the five trailing items unchecked above.
        its = chl_cpy_pdm_dst.Items.Count - 5
        Try
            SqlConnection.ClearAllPools()

            ' The source entity's `pd_licEmail` picks the connection; one open connection is
            ' reused for every destination.
            lic_src = podmioty.Rows(cmb_cpy_pdm_src.SelectedIndex).Item("pd_licEmail").ToString.Trim
            mySqlCon = NewSqlConn(lic_src)
            If mySqlCon.State <> ConnectionState.Open Then mySqlCon.Open()

            For itd = 0 To its - 1
                ' Cancel is checked once per entity, so an entity already being copied finishes
                ' first.
                If _cancelState.Przerwij Then
                    LogResult(NewLine() & NewLine() & "!!! PRZERWANO !!!")
                    Exit For
                End If
                If chl_cpy_pdm_dst.GetItemChecked(itd) Then
                    ' Source and destination share `podmioty` row order, so an equal index means
                    ' the same entity.
                    If itd = cmb_cpy_pdm_src.SelectedIndex Then
                        LogResult(chl_cpy_pdm_dst.Items(itd).ToString & ".........POMINIĘTO - Ten sam podmiot" & NewLine())
                    Else
                        LogResult(chl_cpy_pdm_dst.Items(itd).ToString)
                        chl_cpy_pdm_dst.SelectedIndex = itd
                        Me.Refresh()
                        lic_dst = podmioty.Rows(itd).Item("pd_licEmail")
                        OneFirma = False
                        OneKadry = False
                        ' `OneFirma` is set only for accounting type 3 or 4 and `OneKadry` only
                        ' for HR type 2; `DBNull` leaves both False.
                        If Not IsDBNull(podmioty.Rows(itd).Item("pd_TypKsiegowosci")) Then
                            If podmioty.Rows(itd).Item("pd_TypKsiegowosci") = 3 Or podmioty.Rows(itd).Item("pd_TypKsiegowosci") = 4 Then
                                OneFirma = True
                            End If
                        End If
                        If Not IsDBNull(podmioty.Rows(itd).Item("pd_TypKadr")) Then
                            If podmioty.Rows(itd).Item("pd_TypKadr") = 2 Then
                                OneKadry = True
                            End If
                        End If

                        LogResult(NewLine())
                        ' Source and destination versions are both passed through `WersjaGT`,
                        ' together with the two licence keys and the type flags.
                        cpy_kopiuj_dane(mySqlCon, lic_dst, lic_src, OneFirma, OneKadry, WersjaGT(Me.podmioty.Rows(cmb_cpy_pdm_src.SelectedIndex).Item("pd_Wersja")), WersjaGT(Me.podmioty.Rows(itd).Item("pd_Wersja")))
                        LogResult(NewLine())
                    End If
                End If
                ' Progress is taken before the entity counts as done: with `its` = 7 and `itd` = 3
                ' it gives `Int(42.86)` = 42, the last pass gives 85, and the bar is set to 100
                ' after the loop; with `its` = 0 the loop never runs, so there is no division by
                ' zero.
                ProgressBar.Value = Int(CDbl(itd) / CDbl(its) * 100)
                LogProcent(Int(CDbl(itd) / CDbl(its) * 100))
                MainStatusStrip.Refresh()
            Next

            ' Setting `mySqlCon` to Nothing here means the cleanup block below runs only after an
            ' exception.
            mySqlCon.Close()
            mySqlCon.Dispose()
            mySqlCon = Nothing
        Catch ex As Exception
            ' Any exception ends the copy for all remaining entities; only its message is logged.
            LogResult(NewLine() & "BŁĄD" & NewLine() & "    " & ex.Message & NewLine())
        End Try

        If Not mySqlCon Is Nothing Then
            Try
                If Not mySqlCon.State = ConnectionState.Open Then
                    mySqlCon.Close()
                End If
                mySqlCon.Dispose()
                mySqlCon = Nothing
            Catch ex As Exception
            End Try
        End If

        ' Pools are cleared again so no pooled connection to the databases stays open after the
        ' copy.
        ProgressBar.Value = 100
        MainStatusStrip.Refresh()
        SqlConnection.ClearAllPools()
        Me.Refresh()
        Application.DoEvents()
        Thread.Sleep(500)
        ProgressBar.Visible = False
        Me.Refresh()
        Application.DoEvents()

        ' A full replace of HR document texts (mode 1) needs default contract texts to be set
        ' again in the target.
        If ch_cpy_Grat_Tresci.Checked Then
            If cmbM_cpy_GratTr_wyb.WybraneId = 1 Then
                FlexibleMessageBox.Show("<c><b>UWAGA !!!</b><cr>Wybrano kopiowanie wszystkich treści dokumentów kadrowych do nowej bazy danych.<cr><cr>Proszę ponownie ustawić w nowej bazie domyślne treści dokumentów i rachunków dla wszystkich typów umów cywilnoprawnych<cr>Opcja <b>Administracja->Parametry->Parametry umów cywilnoprawnych</b><cr></c>", "Informacja", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If

        ' The handler waits for the log worker to finish, sleeping 500 ms at a time and pumping
        ' messages every fourth pass (every 2 seconds) so the log window stays responsive.
        LogPrzyciski()
        Dim iloscCykli As Integer = 0
        Do While bgwLogResult_work
            Thread.Sleep(500)
            iloscCykli += 1
            If iloscCykli = 4 Then
                Application.DoEvents()
                iloscCykli = 0
            End If
        Loop
        ' Activate brings the form back to the front after the log window closes.
        Activate()

    End Sub

    ''' <summary>
    ''' Returns True only if each listed table has the same set of column names in both databases;
    ''' stops at the first mismatch, and the optional transaction is passed to each query.
    ''' </summary>
    Private Function SprawdzBazyTabele(ByVal mySqlCon As SqlConnection, ByVal Baza1 As String, ByVal Baza2 As String, ByVal Tabele As String(), Optional ByVal trans As SqlClient.SqlTransaction = Nothing) As Boolean
        Dim Retval As Boolean = True
        Dim dtKolumny1 As New DataTable
        Dim dtKolumny2 As New DataTable

        Dim bKolumnaJest As Boolean
        Dim sNazwaKolumny As String

        For Each TB In Tabele
            ' `WHERE 1=0` returns only the table's schema; a missing table yields one column named
            ' `brak`, so a table missing in both databases compares as equal.
            If sql_Select(mySqlCon, True, dtKolumny1, "if exists (select * from [" & Baza1 & "].dbo.sysobjects where id = object_id('[" & Baza1 & "].[dbo].[" & TB & "]') and xtype = 'U') SELECT * FROM [" & Baza1 & "].dbo.[" & TB & "] WHERE 1=0 else SELECT 'BRAK' As brak", "", trans) Then
                If sql_Select(mySqlCon, True, dtKolumny2, "if exists (select * from [" & Baza2 & "].dbo.sysobjects where id = object_id('[" & Baza2 & "].[dbo].[" & TB & "]') and xtype = 'U') SELECT * FROM [" & Baza2 & "].dbo.[" & TB & "] WHERE 1=0 else SELECT 'BRAK' As brak", "", trans) Then
                    ' Equal counts plus each name of the first found in the second make the name
                    ' sets equal, because a `DataTable` cannot hold two columns with the same
                    ' name.
                    If dtKolumny1.Columns.Count = dtKolumny2.Columns.Count Then
                        For Each DC1 As DataColumn In dtKolumny1.Columns
                            bKolumnaJest = False
                            sNazwaKolumny = DC1.ColumnName
                            For Each DC2 As DataColumn In dtKolumny2.Columns
                                ' `String.Compare` without options is case-sensitive and
                                ' culture-aware, so names differing only in case count as
                                ' different.
                                If String.Compare(DC2.ColumnName, sNazwaKolumny) = 0 Then bKolumnaJest = True : Exit For
                            Next
                            If Not bKolumnaJest Then
                                ' This exits only the column loop; the check after it leaves the
                                ' table loop.
                                Retval = False : Exit For
                            End If
                        Next
                    Else
                        Retval = False
                    End If
                Else
                    Retval = False
                End If
            Else
                Retval = False
            End If
            If Not Retval Then Exit For
        Next

        SprawdzBazyTabele = Retval
    End Function

End Class
