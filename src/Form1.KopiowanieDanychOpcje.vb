' Drives the copy-permissions tab: a textbox with a drop-down checked list of destination
' entities, the option pickers filled from the source entity, and the enabled and checked state of
' the fixed-asset copy options. The checked list opens on click or Alt+Down and closes through
' chl_cpy_wybrano, which writes a summary of the checked items into the textbox. When the list has
' more than five items, its last five act as bulk selectors over the rows of podmioty. Choosing a
' source in cmb_cpy_pdm_src runs five queries over one connection, rebuilds the six Wybor_Opcji
' pickers from the results, and enables or clears option groups by the source's pd_TypKsiegowosci
' and pd_TypKadr. The CheckedChanged handlers cascade: setting one checkbox raises another
' handler, so the order of assignments decides the final state.
Imports System.Data.SqlClient
Imports Wspolne_RALSAZA
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "KOPIOWANIE UPRAWNIEŃ DLA WIELU PODMIOTÓW"

    ''' <summary>
    ''' Closes the drop-down list and writes a summary into the textbox, but only while the list is
    ''' open, so repeated calls from the many close triggers do nothing. Zero or several checked
    ''' items give the label text, e.g. three checked give "Wybrano: 3"; exactly one checked gives
    ''' that item's own text. Only CheckedItems counts, not the highlighted row.
    ''' </summary>
    Private Sub chl_cpy_wybrano()
        lb_cpy_pdm_dst_wybr.Text = "Wybrano: " + chl_cpy_pdm_dst.CheckedItems.Count().ToString
        If chl_cpy_pdm_dst.Visible = True Then
            If chl_cpy_pdm_dst.CheckedItems.Count > 1 Then
                tx_cpy_pdm_dst.Text = lb_cpy_pdm_dst_wybr.Text
                lb_cpy_pdm_dst_wybr.Visible = True
            Else
                lb_cpy_pdm_dst_wybr.Visible = True
                If chl_cpy_pdm_dst.CheckedItems.Count = 0 Then
                    tx_cpy_pdm_dst.Text = lb_cpy_pdm_dst_wybr.Text
                Else
                    ' The loop reads just the single checked item and leaves at once.
                    For Each SelectedName In chl_cpy_pdm_dst.CheckedItems
                        tx_cpy_pdm_dst.Text = SelectedName.ToString
                        Exit For
                    Next
                End If
            End If
            ' Once the list is hidden, later calls from clicks or lost focus skip this whole
            ' block.
            chl_cpy_pdm_dst.Visible = False
            tx_cpy_pdm_dst.Focus()
        End If
    End Sub

    Private Sub tx_cpy_pdm_dst_lostfocus(sender As Object, e As EventArgs) Handles tx_cpy_pdm_dst.LostFocus
        ' Focus moving into the list itself, as the open paths below do, must not close it; moving
        ' anywhere else closes it.
        If chl_cpy_pdm_dst.Focused = False Then
            chl_cpy_wybrano()
        End If
    End Sub

    Private Sub tx_cpy_pdm_dst_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tx_cpy_pdm_dst.KeyDown
        ' Alt+Down opens the list as a combo box would. chl_cpy_Location places it before it is
        ' shown, and the label is hidden while the list is open.
        If e.KeyCode = Keys.Down And e.Alt = True Then
            chl_cpy_Location()
            lb_cpy_pdm_dst_wybr.Text = "Wybrano: " + chl_cpy_pdm_dst.CheckedItems.Count().ToString
            chl_cpy_pdm_dst.Visible = True
            lb_cpy_pdm_dst_wybr.Visible = False
            chl_cpy_pdm_dst.Focus()
        Else
            ' Plain Up and Down step the highlighted row without opening the list. Each step
            ' raises chl_cpy_pdm_dst_SelectedIndexChanged, which may write the item into the
            ' textbox or run a bulk selection. From no selection (-1), Down goes to the first
            ' item; with 4 items at index 3 it does nothing, and Up stops at 0.
            If e.KeyCode = Keys.Down Then
                If (chl_cpy_pdm_dst.Items.Count - 1 >= chl_cpy_pdm_dst.SelectedIndex + 1) Then
                    chl_cpy_pdm_dst.SelectedIndex += 1
                End If
            End If
            If e.KeyCode = Keys.Up Then
                If (chl_cpy_pdm_dst.SelectedIndex > 0) Then
                    chl_cpy_pdm_dst.SelectedIndex -= 1
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clicks on the option groups and on the tab count as clicks outside the list and close it.
    ''' </summary>
    Private Sub gr_cpy_SrodkiTrwale_Click(sender As Object, e As EventArgs) Handles gr_cpy_SrodkiTrwale.Click
        chl_cpy_wybrano()
    End Sub

    Private Sub gr_cpy_RewizorGT_Click(sender As Object, e As EventArgs) Handles gr_cpy_RewizorGT.Click
        chl_cpy_wybrano()
    End Sub

    Private Sub gr_cpy_Grat_Click(sender As Object, e As EventArgs) Handles gr_cpy_Grat.Click
        chl_cpy_wybrano()
    End Sub

    Private Sub TabKopiowanieDanychRew_Click(sender As Object, e As EventArgs) Handles TabKopiowanieDanychRew.Click
        chl_cpy_wybrano()
    End Sub

    Private Sub chl_cpy_pdm_dst_keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles chl_cpy_pdm_dst.KeyDown
        ' Enter and Escape both close the list the same way; neither undoes checks made while it
        ' was open.
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Escape Then
            chl_cpy_wybrano()
        End If
    End Sub

    Private Sub tx_cpy_pdm_dst_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tx_cpy_pdm_dst.MouseClick
        ' A left click toggles the list: an open list closes with a summary, a closed one opens.
        ' The two Refresh calls repaint the form and the list at once.
        If (e.Button = System.Windows.Forms.MouseButtons.Left) Then
            If chl_cpy_pdm_dst.Visible = True Then
                chl_cpy_wybrano()
            Else
                chl_cpy_Location()
                chl_cpy_pdm_dst.Visible = True
                lb_cpy_pdm_dst_wybr.Visible = False
                chl_cpy_pdm_dst.Focus()
                Me.Refresh()
                chl_cpy_pdm_dst.Refresh()
            End If
        End If
    End Sub

    Private Sub chl_cpy_pdm_dst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chl_cpy_pdm_dst.SelectedIndexChanged
        ' Before login, or when the highlight is cleared, the textbox and label are reset even
        ' though items may still be checked.
        If bZalogowano = False Or chl_cpy_pdm_dst.SelectedIndex = -1 Then
            tx_cpy_pdm_dst.Text = ""
            lb_cpy_pdm_dst_wybr.Text = "Wybrano: 0"
        Else
            ' With more than five items, the last five are commands, not entities. For 12 items,
            ' index 7 checks everything up to itself, index 8 unchecks all, and indexes 9, 10 and
            ' 11 add entities by type. With five or fewer items, every index is an ordinary
            ' entity.
            If (chl_cpy_pdm_dst.SelectedIndex = chl_cpy_pdm_dst.Items.Count - 5 Or chl_cpy_pdm_dst.SelectedIndex = chl_cpy_pdm_dst.Items.Count - 4) And chl_cpy_pdm_dst.Items.Count > 5 Then
                If chl_cpy_pdm_dst.SelectedIndex = chl_cpy_pdm_dst.Items.Count - 5 Then
                    ' The range 0 to Count-5 includes the command item itself. The four items
                    ' after it are unchecked, so no other command stays checked.
                    For i = 0 To chl_cpy_pdm_dst.Items.Count - 5
                        chl_cpy_pdm_dst.SetItemChecked(i, True)
                    Next
                    For i = chl_cpy_pdm_dst.Items.Count - 4 To chl_cpy_pdm_dst.Items.Count - 1
                        chl_cpy_pdm_dst.SetItemChecked(i, False)
                    Next
                Else
                    For i = 0 To chl_cpy_pdm_dst.Items.Count - 1
                        chl_cpy_pdm_dst.SetItemChecked(i, False)
                    Next
                End If
            Else
                ' The offset from the end picks the filter: index 9 of 12 gives -3. Checks are
                ' only added, so earlier checks stay. The textbox and label are not updated here,
                ' only when the list closes.
                If (chl_cpy_pdm_dst.SelectedIndex >= chl_cpy_pdm_dst.Items.Count - 3 And chl_cpy_pdm_dst.SelectedIndex <= chl_cpy_pdm_dst.Items.Count - 1) And chl_cpy_pdm_dst.Items.Count > 5 Then
                    Dim typ_selindex As Integer = chl_cpy_pdm_dst.SelectedIndex - chl_cpy_pdm_dst.Items.Count
                    ' Row i of podmioty maps to item i of the list, so the first items must follow
                    ' the row order. Types 1 or 2 of pd_TypKsiegowosci go with -3, types 3 or 4
                    ' with -2, and pd_TypKadr 2 with -1.
                    For i = 0 To podmioty.Rows.Count - 1
                        If typ_selindex = -3 And (podmioty.Rows(i).Item("pd_TypKsiegowosci") = 1 Or podmioty.Rows(i).Item("pd_TypKsiegowosci") = 2) Then
                            chl_cpy_pdm_dst.SetItemChecked(i, True)
                        End If
                        If typ_selindex = -2 And (podmioty.Rows(i).Item("pd_TypKsiegowosci") = 3 Or podmioty.Rows(i).Item("pd_TypKsiegowosci") = 4) Then
                            chl_cpy_pdm_dst.SetItemChecked(i, True)
                        End If
                        If typ_selindex = -1 And podmioty.Rows(i).Item("pd_TypKadr") = 2 Then
                            chl_cpy_pdm_dst.SetItemChecked(i, True)
                        End If
                    Next
                Else
                    ' An ordinary item shows its own text, and the label counts the checks as they
                    ' stand at this moment.
                    tx_cpy_pdm_dst.Text = chl_cpy_pdm_dst.SelectedItem.ToString
                    lb_cpy_pdm_dst_wybr.Text = "Wybrano: " + chl_cpy_pdm_dst.CheckedItems.Count().ToString
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Takes the field by reference, so the caller's own picker variable is replaced. Errors from
    ''' Zakoncz are swallowed so the replacement still happens. The new picker is never given Init.
    ''' </summary>
    Private Sub cpy_Zwolnij(ByRef opc As Wybor_Opcji)
        If (opc IsNot Nothing) Then
            Try
                opc.Zakoncz()
            Catch ex As Exception
            End Try
        End If
        ' An empty picker holds no IDs, so the copy asks for a choice instead of failing on Nothing.
        opc = New Wybor_Opcji
    End Sub
    Private Sub cmb_cpy_pdm_src_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb_cpy_pdm_src.SelectedIndexChanged
        ' Without login or a chosen source, each picker is shut down and set to Nothing. A failed
        ' read below instead leaves an empty picker in place. Each Zakoncz error is ignored, so
        ' the remaining pickers are still released.
        If bZalogowano = False Or cmb_cpy_pdm_src.SelectedIndex = -1 Then
            If (opc_cpy_ST_kat IsNot Nothing) Then
                Try
                    opc_cpy_ST_kat.Zakoncz()
                Catch ex As Exception
                End Try
                opc_cpy_ST_kat = Nothing
            End If
            If (opc_cpy_SchIm IsNot Nothing) Then
                Try
                    opc_cpy_SchIm.Zakoncz()
                Catch ex As Exception
                End Try
                opc_cpy_SchIm = Nothing
            End If
            If (opc_cpy_Piecz IsNot Nothing) Then
                Try
                    opc_cpy_Piecz.Zakoncz()
                Catch ex As Exception
                End Try
                opc_cpy_Piecz = Nothing
            End If
            If (opc_cpy_Kat IsNot Nothing) Then
                Try
                    opc_cpy_Kat.Zakoncz()
                Catch ex As Exception
                End Try
                opc_cpy_Kat = Nothing
            End If
            If (opc_cpy_GratTr IsNot Nothing) Then
                Try
                    opc_cpy_GratTr.Zakoncz()
                Catch ex As Exception
                End Try
                opc_cpy_GratTr = Nothing
            End If
            If (opc_cpy_GratSP IsNot Nothing) Then
                Try
                    opc_cpy_GratSP.Zakoncz()
                Catch ex As Exception
                End Try
                opc_cpy_GratSP = Nothing
            End If
        Else
            ' The combo's index is used directly as a row index, so cmb_cpy_pdm_src must list
            ' podmioty in the same order.
            Dim row As DataRow = podmioty.Rows.Item(cmb_cpy_pdm_src.SelectedIndex)
            Dim wer = WersjaGT(row.Item("pd_Wersja"))
            ' The connection is built from the selected row's pd_licEmail, so every query below
            ' reads from the source entity's connection.
            Dim cn_tmp As SqlConnection = NewSqlConn(row.Item("pd_licEmail").ToString.Trim, -1)

            ' Each query stands alone. If a read fails, that picker is shut down and replaced by an
            ' empty one, so nothing from the previous source remains. One category table feeds two
            ' pickers.
            If (Wspolne_RALSAZA.sql_Select(cn_tmp, True, DTCpyKat, "SELECT kat_Id, kat_nazwa FROM dbo.sl_Kategoria ORDER BY kat_nazwa", "Błąd odczytu kategorii", Nothing, 1500, Nothing)) Then
                Try
                    If (opc_cpy_ST_kat IsNot Nothing) Then
                        opc_cpy_ST_kat.Zakoncz()
                    End If
                    If (opc_cpy_Kat IsNot Nothing) Then
                        opc_cpy_Kat.Zakoncz()
                    End If
                Catch ex As Exception
                End Try
                ' Both pickers read the same DTCpyKat. The ST picker gets other Init arguments and
                ' no preselection, while opc_cpy_Kat gets ZaznaczID(-1, True) only when its Init
                ' returns True.
                opc_cpy_ST_kat = New Wybor_Opcji
                opc_cpy_ST_kat.Init(Me.lk_cpy_st_kat, "Wybierz kategoire", DTCpyKat, "kat_Id", "kat_nazwa", False, Nothing, True, Me.ToolTip1, False)
                opc_cpy_Kat = New Wybor_Opcji
                If (opc_cpy_Kat.Init(Me.lk_cpy_Kategorie, "Wybierz kategoire", DTCpyKat, "kat_Id", "kat_nazwa", True, "Wszystkie", False, Me.ToolTip1, False)) Then
                    opc_cpy_Kat.ZaznaczID(-1, True)
                End If
            Else
                cpy_Zwolnij(opc_cpy_ST_kat)
                cpy_Zwolnij(opc_cpy_Kat)
            End If

            ' From version 7700, names get a prefix by si_Rodzaj: 2 gives "(OCR) ", 1 gives
            ' "(KSeF) ", and other values none. So at version 7800, a schema of kind 1 named X
            ' lists as "(KSeF) X". Older versions read the plain name. The alias keeps the column
            ' named si_Nazwa for Init in both cases.
            If (Wspolne_RALSAZA.sql_Select(cn_tmp, True, DTCpySch, "SELECT si_id, " & If(wer >= 7700, "CASE WHEN si_Rodzaj=2 THEN '(OCR) ' WHEN si_Rodzaj=1 THEN '(KSeF) ' ELSE '' END+si_Nazwa as si_Nazwa", "si_Nazwa") & " FROM dbo.im_SchematImportu ORDER BY si_nazwa", "Błąd odczytu schematów importu", Nothing, 1500, Nothing)) Then
                Try
                    If (opc_cpy_SchIm IsNot Nothing) Then
                        opc_cpy_SchIm.Zakoncz()
                    End If
                Catch ex As Exception
                End Try
                opc_cpy_SchIm = New Wybor_Opcji
                If (opc_cpy_SchIm.Init(Me.lk_cpy_sch_im, "Wybierz schematy", DTCpySch, "si_id", "si_Nazwa", True, "Wszystkie", False, Me.ToolTip1, False)) Then
                    opc_cpy_SchIm.ZaznaczID(-1, True)
                End If
            Else
                cpy_Zwolnij(opc_cpy_SchIm)
            End If


            If (Wspolne_RALSAZA.sql_Select(cn_tmp, True, DTCpyPiecz, "SELECT dkpk_id, dkpk_Nazwa FROM dbo.dkr_PieczecKsiegowa ORDER BY dkpk_Nazwa", "Błąd odczytu pieczęci księgowych", Nothing, 1500, Nothing)) Then
                Try
                    If (opc_cpy_Piecz IsNot Nothing) Then
                        opc_cpy_Piecz.Zakoncz()
                    End If
                Catch ex As Exception
                End Try
                opc_cpy_Piecz = New Wybor_Opcji
                If (opc_cpy_Piecz.Init(Me.lk_cpy_piecz, "Wybierz pieczęcie", DTCpyPiecz, "dkpk_id", "dkpk_Nazwa", True, "Wszystkie", False, Me.ToolTip1, False)) Then
                    opc_cpy_Piecz.ZaznaczID(-1, True)
                End If
            Else
                cpy_Zwolnij(opc_cpy_Piecz)
            End If

            ' The label joins td_opis with the document type 1 to 7 in brackets, and any other
            ' type gives empty brackets, e.g. "opis ()". Sorting by opis, then by type, keeps
            ' entries with the same description together.
            If (Wspolne_RALSAZA.sql_Select(cn_tmp, True, DTCpyGrTr, "SELECT td_id, td_opis+' ('+CASE WHEN td_TypDokumentu=1  THEN 'dokumenty ewidencja prac.' WHEN td_TypDokumentu=2 THEN 'umowa o pracę' WHEN td_TypDokumentu=3 THEN 'dokumenty do um.o prac.' WHEN td_TypDokumentu=4 THEN 'um.cywilnoprawna' WHEN td_TypDokumentu=5 THEN 'dokumenty do um.cyw.prawnej' WHEN td_TypDokumentu=6 THEN 'rachunek do umowy' WHEN td_TypDokumentu=7 THEN 'dokumenty PPK' ELSE '' END+')' as td_nazwa FROM dbo.sl_GratTrescDok ORDER BY td_opis,td_TypDokumentu", "Błąd odczytu treści dokumentów kadrowych", Nothing, 1500, Nothing)) Then
                Try
                    If (opc_cpy_GratTr IsNot Nothing) Then
                        opc_cpy_GratTr.Zakoncz()
                    End If
                Catch ex As Exception
                End Try
                opc_cpy_GratTr = New Wybor_Opcji
                If (opc_cpy_GratTr.Init(Me.lk_cpy_Grat_Tresci_Poz, "Wybierz Treści", DTCpyGrTr, "td_id", "td_nazwa", True, "Wszystkie", False, Me.ToolTip1, False)) Then
                    ' Both payroll pickers are preselected with -2, not the -1 used for the other
                    ' pickers.
                    opc_cpy_GratTr.ZaznaczID(-2, True)
                End If
            Else
                cpy_Zwolnij(opc_cpy_GratTr)
            End If

            ' Ids below 1000 get the "(s) " prefix and sort after all others. For example, id 50
            ' named A lists as "(s) A" below every id of 1000 or more, and each group is
            ' alphabetical.
            If (Wspolne_RALSAZA.sql_Select(cn_tmp, True, DTCpyGrSP, "SELECT sp_Id, CASE WHEN sp_id<1000 THEN '(s) ' ELSE '' END+sp_Nazwa as sp_Nazwa FROM dbo.plb_Skladnik ORDER BY CASE WHEN sp_id<1000 THEN 1 ELSE 0 END,sp_Nazwa", "Błąd odczytu składników płacowych", Nothing, 1500, Nothing)) Then
                Try
                    If (opc_cpy_GratSP IsNot Nothing) Then
                        opc_cpy_GratSP.Zakoncz()
                    End If
                Catch ex As Exception
                End Try
                opc_cpy_GratSP = New Wybor_Opcji
                If (opc_cpy_GratSP.Init(Me.lk_cpy_Grat_SkladPlac2, "Wybierz Składniki", DTCpyGrSP, "sp_Id", "sp_Nazwa", True, "Wszystkie", False, Me.ToolTip1, False)) Then
                    opc_cpy_GratSP.ZaznaczID(-2, True)
                End If
            Else
                cpy_Zwolnij(opc_cpy_GratSP)
            End If

            ' pd_TypKsiegowosci decides which option groups apply. 0 disables both groups, 1 and 2
            ' keep only the fixed-asset group, and 3 and 4 enable both. A disabled group also has
            ' its checkboxes cleared, so it never keeps a checked option. Any other value leaves
            ' the previous state untouched.
            Select Case row.Item("pd_TypKsiegowosci")
                Case 0
                    gr_cpy_RewizorGT.Enabled = False
                    gr_cpy_SrodkiTrwale.Enabled = False
                    ' Clearing CopyStatusCheckBox raises ch_cpy_st_CheckedChanged if it was
                    ' checked, which disables the dependent fixed-asset controls. Cases 1 and 2
                    ' leave it as is, because that group stays enabled.
                    CopyStatusCheckBox.Checked = False

                    ch_cpy_Rew_AnalCpy.Checked = False
                    ch_cpy_Rew_AnalKh.Checked = False
                    ch_cpy_Rew_EwidVat.Checked = False
                    ch_cpy_Rew_KartWlasne.Checked = False
                    ch_cpy_Rew_PieczecieKsg.Checked = False
                    ch_cpy_Rew_RejKsg.Checked = False
                    ch_cpy_Rew_SchemImp.Checked = False
                    ch_cpy_Rew_SchemImpSynch.Checked = False
                Case 1
                    gr_cpy_RewizorGT.Enabled = False
                    gr_cpy_SrodkiTrwale.Enabled = True
                    ch_cpy_Rew_AnalCpy.Checked = False
                    ch_cpy_Rew_AnalKh.Checked = False
                    ch_cpy_Rew_EwidVat.Checked = False
                    ch_cpy_Rew_KartWlasne.Checked = False
                    ch_cpy_Rew_PieczecieKsg.Checked = False
                    ch_cpy_Rew_RejKsg.Checked = False
                    ch_cpy_Rew_SchemImp.Checked = False
                    ch_cpy_Rew_SchemImpSynch.Checked = False
                Case 2
                    gr_cpy_RewizorGT.Enabled = False
                    gr_cpy_SrodkiTrwale.Enabled = True
                    ch_cpy_Rew_AnalCpy.Checked = False
                    ch_cpy_Rew_AnalKh.Checked = False
                    ch_cpy_Rew_EwidVat.Checked = False
                    ch_cpy_Rew_KartWlasne.Checked = False
                    ch_cpy_Rew_PieczecieKsg.Checked = False
                    ch_cpy_Rew_RejKsg.Checked = False
                    ch_cpy_Rew_SchemImp.Checked = False
                    ch_cpy_Rew_SchemImpSynch.Checked = False
                Case 3
                    gr_cpy_RewizorGT.Enabled = True
                    gr_cpy_SrodkiTrwale.Enabled = True
                Case 4
                    gr_cpy_RewizorGT.Enabled = True
                    gr_cpy_SrodkiTrwale.Enabled = True
            End Select

            ' pd_TypKadr works the same way for the payroll group: only 2 enables it, while 0 and
            ' 1 disable it and clear its three checkboxes.
            Select Case row.Item("pd_TypKadr")
                Case 0
                    gr_cpy_Grat.Enabled = False
                    ch_cpy_Grat_Tresci.Checked = False
                    ch_cpy_Grat_SkladPlac.Checked = False
                    ch_cpy_Grat_ZestPlac.Checked = False
                Case 1
                    gr_cpy_Grat.Enabled = False
                    ch_cpy_Grat_Tresci.Checked = False
                    ch_cpy_Grat_SkladPlac.Checked = False
                    ch_cpy_Grat_ZestPlac.Checked = False
                Case 2
                    gr_cpy_Grat.Enabled = True
            End Select
        End If
    End Sub

#Region "Modyfikacja trybu kopiowania przy kopiowaniu uprawnień ŚT"
    ''' <summary>
    ''' Checking turns on the copy-all mode; unchecking disables and resets every dependent control.
    ''' </summary>
    Private Sub ch_cpy_st_CheckedChanged(sender As Object, e As EventArgs) Handles CopyStatusCheckBox.CheckedChanged
        If CopyStatusCheckBox.Checked Then
            ' Setting ch_cpy_st_all raises its own handler, which sets cmb_cpy_st_status to -1.
            ' The status reset further down must come after this line to end at index 0.
            ch_cpy_st_all.Checked = True
            ch_cpy_st_all.Enabled = True

            CopyStatusCategoryCheckBox.Enabled = False
            CopyStatusCategoryCheckBox.Checked = False
            ch_cpy_st_sql.Enabled = False
            ch_cpy_st_sql.Checked = False
            tx_cpy_st_sql.Enabled = False
            tx_cpy_st_sql.Text = ""

            ch_cpy_st_wnip.Enabled = False
            ch_cpy_st_wnip.Checked = True
            CopyStatusStateCheckBox.Enabled = False
            CopyStatusStateCheckBox.Checked = True

            CopyStatusDateLabel.Enabled = True
            CopyStatusDatePicker.Enabled = True
            CopyStatusFromLabel.Enabled = True
            ' Assigning index 0 raises cmb_cpy_st_ot_SelectedIndexChanged only if the index
            ' changes, and that handler hides and disables the date controls enabled just above.
            ' If the index was already 0, they stay enabled with their current visibility.
            CopyStatusFromComboBox.SelectedIndex = 0
            CopyStatusFromComboBox.Enabled = True
            lk_cpy_st_kat.Enabled = False
            CopyStatusCategoryNameComboBox.Enabled = False
            CopyStatusCategoryNameComboBox.SelectedIndex = 0
            cmb_cpy_st_status.Enabled = False
            cmb_cpy_st_status.SelectedIndex = 0
            lb_cpy_st_status.Enabled = False
        Else
            ' If ch_cpy_st_all was checked, unchecking it raises its handler, which re-enables the
            ' filter controls. The lines after this one disable them again, so they must stay
            ' below it.
            ch_cpy_st_all.Checked = False
            ch_cpy_st_all.Enabled = False
            CopyStatusCategoryCheckBox.Enabled = False
            CopyStatusCategoryCheckBox.Checked = False
            ch_cpy_st_sql.Enabled = False
            tx_cpy_st_sql.Enabled = False
            ch_cpy_st_sql.Checked = False
            ch_cpy_st_wnip.Enabled = False
            ch_cpy_st_wnip.Checked = False
            CopyStatusStateCheckBox.Enabled = False
            CopyStatusStateCheckBox.Checked = False

            CopyStatusDateLabel.Enabled = False
            CopyStatusDatePicker.Enabled = False
            CopyStatusFromLabel.Enabled = False
            CopyStatusFromComboBox.SelectedIndex = 0
            CopyStatusFromComboBox.Enabled = False
            lk_cpy_st_kat.Enabled = False
            CopyStatusCategoryNameComboBox.Enabled = False
            ' Index -1 leaves the category and status combos with no selection while the mode is
            ' off.
            CopyStatusCategoryNameComboBox.SelectedIndex = -1
            cmb_cpy_st_status.Enabled = False
            cmb_cpy_st_status.SelectedIndex = -1
            lb_cpy_st_status.Enabled = False
        End If
    End Sub

    Private Sub ch_cpy_st_all_CheckedChanged(sender As Object, e As EventArgs) Handles ch_cpy_st_all.CheckedChanged
        ' While all assets are copied, the filters do not apply. The category and SQL filters are
        ' locked off, the two state checkboxes are forced checked and locked, and the status has
        ' no selection.
        If ch_cpy_st_all.Checked Then
            CopyStatusCategoryCheckBox.Enabled = False
            CopyStatusCategoryCheckBox.Checked = False
            lk_cpy_st_kat.Enabled = False

            ch_cpy_st_sql.Enabled = False
            tx_cpy_st_sql.Enabled = False
            tx_cpy_st_sql.Text = ""
            ch_cpy_st_sql.Checked = False

            ch_cpy_st_wnip.Enabled = False
            ch_cpy_st_wnip.Checked = True
            CopyStatusStateCheckBox.Enabled = False
            CopyStatusStateCheckBox.Checked = True
            lb_cpy_st_status.Enabled = False
            cmb_cpy_st_status.Enabled = False
            cmb_cpy_st_status.SelectedIndex = -1
        Else
            ' Without the all option, the filters unlock in a neutral state: nothing filtered,
            ' both checkboxes checked, and the status at its first entry. lk_cpy_st_kat stays
            ' disabled here.
            CopyStatusCategoryCheckBox.Enabled = True
            CopyStatusCategoryCheckBox.Checked = False
            lk_cpy_st_kat.Enabled = False

            ch_cpy_st_sql.Enabled = True
            ch_cpy_st_sql.Checked = False
            tx_cpy_st_sql.Enabled = False
            tx_cpy_st_sql.Text = ""

            ch_cpy_st_wnip.Enabled = True
            ch_cpy_st_wnip.Checked = True
            CopyStatusStateCheckBox.Enabled = True
            CopyStatusStateCheckBox.Checked = True
            lb_cpy_st_status.Enabled = True
            cmb_cpy_st_status.Enabled = True
            cmb_cpy_st_status.SelectedIndex = 0
        End If
    End Sub

    Private Sub ch_cpy_st_sql_CheckedChanged(sender As Object, e As EventArgs) Handles ch_cpy_st_sql.CheckedChanged
        ' The SQL text is cleared on both check and uncheck, so an old condition never comes back
        ' when the box is toggled.
        If ch_cpy_st_sql.Checked Then
            tx_cpy_st_sql.Enabled = True
            tx_cpy_st_sql.Text = ""
        Else
            tx_cpy_st_sql.Enabled = False
            tx_cpy_st_sql.Text = ""
        End If
    End Sub

    Private Sub cmb_cpy_st_ot_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CopyStatusFromComboBox.SelectedIndexChanged
        ' Index 0 hides the date; index 1 shows it and switches to per-status mode. Other indexes
        ' change nothing.
        If CopyStatusFromComboBox.SelectedIndex = 0 Then
            CopyStatusDateLabel.Enabled = False
            CopyStatusDateLabel.Visible = False
            CopyStatusDatePicker.Enabled = False
            CopyStatusDatePicker.Visible = False
            'TYLKO DLA ŚRODKÓW W UŻYTKOWINIU BO ŚT WYCOFANE WYMAGAJĄ KOMPLETU PŁAC
        ElseIf CopyStatusFromComboBox.SelectedIndex = 1 Then
            CopyStatusDateLabel.Enabled = True
            CopyStatusDateLabel.Visible = True
            CopyStatusDatePicker.Enabled = True
            CopyStatusDatePicker.Visible = True
            ' Clearing ch_cpy_st_all runs its handler, which sets the status to index 0. The
            ' status index 1 must be assigned after it to stick.
            ch_cpy_st_all.Checked = False
            cmb_cpy_st_status.SelectedIndex = 1

            ' A tooltip on the combo explains the restriction behind the status change above.
            TipShowUni(CopyStatusFromComboBox, ToolTip1, "Kopiowanie ŚT z tworzeniem nowego OT jest tylko dla ŚT w użytkowniu", True, 1.5D)

        End If
    End Sub
#End Region
#End Region

End Class
