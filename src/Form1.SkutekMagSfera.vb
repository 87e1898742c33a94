' Form event handlers and helpers covering several areas of the program. Checkbox and radio
' handlers keep the copy options consistent with each other, and one shared routine,
' dgv_UstawWybrane, toggles the "Zaznacz" mark for four database grids. A bitmask routine checks
' entries in the database list whose row in podmioty matches the programs chosen, and the stock
' tab resets itself when a different database is picked. SM_StartSfera and SM_StopSfera open and
' close a session, its SQL connection and the bgwLogResult worker, and must be called as a pair,
' with bgwLogResult_work as the shared busy flag. SM_UstawParametryKh is likewise called twice,
' first to save and zero the contractor limit settings and then to restore them from the saved
' table.
Option Explicit On
Option Infer Off
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Net.Mail
Imports CynoZa.JR.Utils.GUI.Forms

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Rewizor/Gratyfikant"

#Region "Kopiowanie kartotek"
    ''' <summary>
    ''' Choosing the full option disables and clears the dictionaries checkbox, and
    ''' rb_term_GGT_Kadry_CheckedChanged enables and checks it again, so the checkbox state follows
    ''' whichever radio button is on.
    ''' </summary>
    Private Sub rb_term_GGT_Full_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rb_term_GGT_Full.CheckedChanged
        If rb_term_GGT_Full.Checked Then
            ch_term_GGT_Slowniki.Enabled = False
            ch_term_GGT_Slowniki.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Both dependent controls follow the checkbox, so they can only be used while category copying
    ''' is checked.
    ''' </summary>
    Private Sub ch_cpy_Rew_Kategorie_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ch_cpy_Kategorie.CheckedChanged
        ch_cpy_Kategorie_Dopisz.Enabled = ch_cpy_Kategorie.Checked
        lk_cpy_Kategorie.Enabled = ch_cpy_Kategorie.Checked
    End Sub

    ''' <summary>
    ''' Handles clicks on both the label and the picture next to it, and shows one long help text in
    ''' a FlexibleMessageBox.
    ''' </summary>
    Private Sub lb_cpy_info_Click(sender As System.Object, e As System.EventArgs) Handles lb_cpy_info.Click, pic_cpy_info.Click
        Dim l As String = ""
        l = "<b><c>Informacja jak używać kopiowanie kartotek</b><cr><cr>" & _
            "<d>Najlepszą praktyką jest aby w bazie docelowej <b>nie było żadnych danych.</b><cr><cr>" & _
            "Kopiowanie kartotek <b>zawsze czyści</b> kartoteki w bazie docelowej." & _
            "Wiele kartotek jest zależnych od siebie. Np. Dokumenty posiadają przypisane kategorie.<cr>" & _
            "Więc kopiując kategorię z innego podmiotu, jeśli bazie docelowej są dokumenty, to takie kopiowanie pewnie się nie uda, bo wcześniej musimy<cr>" & _
            "skasować kategorie, które są już przypisane. Podobnie jest z treściami dokumentów Grat GT, analitykami i inne....<cr>" & _
            "Kopiowanie danych między podmiotami powinno się zawsze odbywać pomiędzy tymi samymi wersjami Insert GT np. 1.45=>1.45.<cr>" & _
            "Kopiowanie między różnymi wersjami może prowadzić do błędów.<cr><cr>" & _
            "W przypadku: <cr>" & _
            "- <b>Subiekta</b>, ważne jest aby nie było dokumentów obrotowych, finansowych.<cr><cr>" & _
            "- <b>Rewizora</b> - najlepiej, aby nie było żadnego roku obrotowego, a jeśli już został założony, to aby nie było planu kont<cr>" & _
            "  Kopiowanie Środków Trwałych zawsze kasuje zastane środki trwałe w bazie docelowej.<cr>" & _
            "  Przy kopiowaniu środków trwałych zalecane jest skopiowanie Kategorii dokumentów.<cr>" & _
            "  Aby móc skopiować środki trwałe, synchronizować analityki konieczne jest aby kartoteki <b>nie były podpięte</b> pod plan kont.<cr>" & _
            "  Dlatego najlepiej jest aby w bazie docelowej nie było żadnego planu kont.<cr>" & _
            "  Aby skopiować Rejestry księgowe zaleca się równoczesne skopiowanie Rejestrów VAT (z powodu wzajemnych zależności).<cr>" & _
        "  Aby skopiować Pieczęcie księgowe lub Schematy importu zaleca się równoczesne skopiowanie Rejestrów VAT/Rejestrów księgowych (z powodu wzajemnych zależności).<cr>" & _
            "  <b>ZALECA SIĘ</b> po skopiowaniu kartotek, w bazie docelowej utworzenie roku obrotowego, na którym chcemy pracować<cr>" & _
            "  z wykorzystaniem planu kont z bazy źródłowej.<cr><cr>" & _
            "- <b>Rachmistrz</b> - najlepiej aby nie było żadnych danych.<cr>" & _
            "  Kopiowanie Środków Trwałych zawsze kasuje zastane środki trwałe w bazie docelowej<cr><cr>" & _
            "  Przy kopiowaniu środków trwałych zalecane jest skopiowanie Kategorii dokumentów.<cr>" & _
            "- <b>Gratyfikanta</b> - ważne aby nie było umów o pracę, umów CP i wypłat<cr><cr>" & _
            "<cr><c><b>Po każdej operacji kopiowania kartotek WYMAGA SIĘ użycia opcji KONTROLA DANYCH z programu serwisowego Insert</b>"
        FlexibleMessageBox.Show(l, "Informacja jak używać kopiowanie kartotek", MessageBoxButtons.OK)
    End Sub

    ''' <summary>
    ''' Checking this option also forces the component checkbox on and presets the two option
    ''' controls. Each control is touched only when it exists and reports Zainicjowany, so the
    ''' handler can run before they are built or initialised. Unchecking changes nothing else.
    ''' </summary>
    Private Sub ch_cpy_Grat_ZestPlac_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ch_cpy_Grat_ZestPlac.CheckedChanged
        If ch_cpy_Grat_ZestPlac.Checked Then
            ch_cpy_Grat_SkladPlac.Checked = True
            If cmbM_cpt_GratSkl_wyp IsNot Nothing Then
                If cmbM_cpt_GratSkl_wyp.Zainicjowany Then
                    cmbM_cpt_GratSkl_wyp.WybierzOpcjeID(1)
                End If
            End If
            If opc_cpy_GratSP IsNot Nothing Then
                If opc_cpy_GratSP.Zainicjowany Then
                    opc_cpy_GratSP.ZaznaczID(-1, True)
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Works only on the grid's SelectedRows, and rows whose id cell is DBNull are skipped. With
    ''' Odwroc set, each row is flipped on its own rather than all rows getting one common value;
    ''' otherwise every row gets Wartosc, which is ignored when Odwroc is True. Example with Odwroc:
    ''' rows marked True, DBNull and False become False, True and True.
    ''' </summary>
    Friend Shared Sub dgv_UstawWybrane(dgvdok As DataGridView, kolumnaId As String, kolumnaZaznacz As String, Odwroc As Boolean, Wartosc As Boolean)
        Dim x As Boolean
        For Each o As DataGridViewRow In dgvdok.SelectedRows
            If o.Selected Then
                If Not IsDBNull(o.Cells(kolumnaId).Value) Then
                    If Odwroc Then
                        ' A DBNull mark counts as unchecked, so toggling it gives True.
                        If IsDBNull(o.Cells(kolumnaZaznacz).Value) Then
                            x = False
                        Else
                            x = CBool(o.Cells(kolumnaZaznacz).Value)
                        End If
                        x = Not x
                    Else
                        x = Wartosc
                    End If
                    o.Cells(kolumnaZaznacz).Value = x
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Double click toggles only from column index 2 onward, while a single click toggles only on
    ''' column 1. Column 0 and the header row (RowIndex -1) do nothing. The clicked row must have a
    ''' nazwa_podmiotu value, but the toggle then applies to all selected rows.
    ''' </summary>
    Private Sub grid_sql_DblClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grid_sql.CellMouseDoubleClick
        If e.RowIndex >= 0 Then
            If e.ColumnIndex > 1 Then
                If Not IsDBNull(grid_sql.Rows(e.RowIndex).Cells("nazwa_podmiotu").Value) Then
                    dgv_UstawWybrane(grid_sql, "nazwa_podmiotu", "Zaznacz", True, True)
                End If
            End If
        End If
    End Sub

    Private Sub grid_sql_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grid_sql.CellMouseClick
        If e.RowIndex >= 0 Then
            If e.ColumnIndex = 1 Then
                If Not IsDBNull(grid_sql.Rows(e.RowIndex).Cells("nazwa_podmiotu").Value) Then
                    dgv_UstawWybrane(grid_sql, "nazwa_podmiotu", "Zaznacz", True, True)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Space toggles every selected row. There is no id check here, because dgv_UstawWybrane
    ''' already skips rows without a nazwa_podmiotu value.
    ''' </summary>
    Private Sub grid_sql_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles grid_sql.KeyDown
        If e.KeyCode = Keys.Space Then
            dgv_UstawWybrane(grid_sql, "nazwa_podmiotu", "Zaznacz", True, True)
        End If
    End Sub

    ''' <summary>
    ''' Same click, double-click and Space scheme as grid_sql, applied to grid_sql_wlasne.
    ''' </summary>
    Private Sub grid_sql_wlasne_DblClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grid_sql_wlasne.CellMouseDoubleClick
        If e.RowIndex >= 0 Then
            If e.ColumnIndex > 1 Then
                If Not IsDBNull(grid_sql_wlasne.Rows(e.RowIndex).Cells("nazwa_podmiotu").Value) Then
                    dgv_UstawWybrane(grid_sql_wlasne, "nazwa_podmiotu", "Zaznacz", True, True)
                End If
            End If
        End If
    End Sub
    Private Sub grid_sql_wlasne_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grid_sql_wlasne.CellMouseClick
        If e.RowIndex >= 0 Then
            If e.ColumnIndex = 1 Then
                If Not IsDBNull(grid_sql_wlasne.Rows(e.RowIndex).Cells("nazwa_podmiotu").Value) Then
                    dgv_UstawWybrane(grid_sql_wlasne, "nazwa_podmiotu", "Zaznacz", True, True)
                End If
            End If
        End If
    End Sub
    Private Sub grid_sql_wlasne_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles grid_sql_wlasne.KeyDown
        If e.KeyCode = Keys.Space Then
            dgv_UstawWybrane(grid_sql_wlasne, "nazwa_podmiotu", "Zaznacz", True, True)
        End If
    End Sub

    ''' <summary>
    ''' Same selection scheme as grid_sql, applied to grid_insmail.
    ''' </summary>
    Private Sub grid_insmail_DblClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grid_insmail.CellMouseDoubleClick
        If e.RowIndex >= 0 Then
            If e.ColumnIndex > 1 Then
                If Not IsDBNull(grid_insmail.Rows(e.RowIndex).Cells("nazwa_podmiotu").Value) Then
                    dgv_UstawWybrane(grid_insmail, "nazwa_podmiotu", "Zaznacz", True, True)
                End If
            End If
        End If
    End Sub

    Private Sub grid_insmail_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grid_insmail.CellMouseClick
        If e.RowIndex >= 0 Then
            If e.ColumnIndex = 1 Then
                If Not IsDBNull(grid_insmail.Rows(e.RowIndex).Cells("nazwa_podmiotu").Value) Then
                    dgv_UstawWybrane(grid_insmail, "nazwa_podmiotu", "Zaznacz", True, True)
                End If
            End If
        End If
    End Sub
    Private Sub grid_insmail_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles grid_insmail.KeyDown
        If e.KeyCode = Keys.Space Then
            dgv_UstawWybrane(grid_insmail, "nazwa_podmiotu", "Zaznacz", True, True)
        End If
    End Sub

    ''' <summary>
    ''' Same selection scheme as grid_sql, applied to grid_aa.
    ''' </summary>
    Private Sub grid_aa_DblClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grid_aa.CellMouseDoubleClick
        If e.RowIndex >= 0 Then
            If e.ColumnIndex > 1 Then
                If Not IsDBNull(grid_aa.Rows(e.RowIndex).Cells("nazwa_podmiotu").Value) Then
                    dgv_UstawWybrane(grid_aa, "nazwa_podmiotu", "Zaznacz", True, True)
                End If
            End If
        End If
    End Sub

    Private Sub grid_aa_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grid_aa.CellMouseClick
        If e.RowIndex >= 0 Then
            If e.ColumnIndex = 1 Then
                If Not IsDBNull(grid_aa.Rows(e.RowIndex).Cells("nazwa_podmiotu").Value) Then
                    dgv_UstawWybrane(grid_aa, "nazwa_podmiotu", "Zaznacz", True, True)
                End If
            End If
        End If
    End Sub
    Private Sub grid_aa_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles grid_aa.KeyDown
        If e.KeyCode = Keys.Space Then
            dgv_UstawWybrane(grid_aa, "nazwa_podmiotu", "Zaznacz", True, True)
        End If
    End Sub

    ''' <summary>
    ''' Counterpart of rb_term_GGT_Full_CheckedChanged: it re-enables the dictionaries checkbox and
    ''' checks it.
    ''' </summary>
    Private Sub rb_term_GGT_Kadry_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rb_term_GGT_Kadry.CheckedChanged
        If rb_term_GGT_Kadry.Checked Then
            ch_term_GGT_Slowniki.Enabled = True
            ch_term_GGT_Slowniki.Checked = True
        End If
    End Sub

    Private Sub plus_bo_Click(sender As System.Object, e As System.EventArgs) Handles plus_bo.Click
        tipshowtbc3(plus_bo, "Opcja wymaga CynoZa PLUS", True)
    End Sub

    ''' <summary>
    ''' The menu is shown at offset (0, Height) from the link label, so it opens just below the
    ''' label's bottom edge.
    ''' </summary>
    Private Sub lk_ZaznaczDok_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lk_UK_ZaznaczDok.LinkClicked
        Dim _LinkLabel As LinkLabel = DirectCast(sender, LinkLabel)
        Me.CMnu_Zaznacz.Show(_LinkLabel, 0, _LinkLabel.Height)
    End Sub

    ''' <summary>
    ''' Clears the mark on every row of DTGridSQL, whatever the grid selection or sort.
    ''' CMenu_ZaznaczPoz_Click does the opposite and sets 1.
    ''' </summary>
    Private Sub CMenu_ZaznaczOd_Click(sender As Object, e As System.EventArgs) Handles CMenu_ZaznaczOd.Click
        For Each dtrow As DataRow In Me.DTGridSQL.Rows
            dtrow("Zaznacz") = 0
        Next
    End Sub

#End Region

#End Region

#Region "Licencje"

    ''' <summary>
    ''' The loop stops at Count - 8, so the last seven list items are never unchecked. With 20
    ''' items, indexes 0 to 12 are cleared and 13 to 19 keep their state. The text box then gets the
    ''' selected item's text, or an empty string when nothing is selected, and the label shows the
    ''' number still checked.
    ''' </summary>
    Private Sub lk_lic_odznacz_wszystkie_LinkClicked(sender As Object, e As System.EventArgs) Handles lk_lic_odznacz_wszystkie.LinkClicked, OdznaczWszystkoToolStripMenuItem.Click
        For i As Integer = 0 To cmb_pdm2_list.Items.Count - 8
            cmb_pdm2_list.SetItemChecked(i, False)
        Next
        Application.DoEvents()
        cmb_pdm2_licDst_txt.Text = If(cmb_pdm2_list.SelectedIndex >= 0, cmb_pdm2_list.SelectedItem.ToString(), "")
        cmb_pdm2_lb.Text = "Wybrano: " & cmb_pdm2_list.CheckedItems.Count.ToString()
    End Sub

    Private Sub CMenu_ZaznaczPoz_Click(sender As Object, e As System.EventArgs) Handles CMenu_ZaznaczPoz.Click
        For Each dtrow As DataRow In DTGridSQL.Rows
            dtrow("Zaznacz") = 1
        Next
    End Sub

    ''' <summary>
    ''' Checks database list entries whose program set matches the programs chosen in
    ''' opc_programyGT. Entries are only ever checked here, never unchecked, so results add up
    ''' across runs until lk_lic_odznacz_wszystkie clears them.
    ''' </summary>
    Private Sub bt_lic_zaznacz_Click(sender As System.Object, e As System.EventArgs) Handles bt_lic_zaznacz.Click
        If bgwLogResult_work Then
            TipShowUni(bt_lic_zaznacz, ToolTip1, "Trwa inna operacja", True, 1.5D)
            Return
        End If
        If Not bZalogowano Then
            TipShowUni(bt_lic_zaznacz, ToolTip1, "Nie zalogowano do SQLa", True, 1.5D)
            Return
        End If
        If Me.opc_programyGT.ZaznaczoneID.Length = 0 Then
            TipShowUni(Me.lk_lic_prg, "Wybierz programy", True, 1.5D)
            Return
        End If
        Dim b_wybor_lic As Integer = 0
        ' Each chosen option ID n sets bit n. For example, IDs 0 and 2 give 1 + 4 = 5. Option IDs
        ' must therefore line up with the bit positions built from the podmioty columns below.
        For Each id As Integer In opc_programyGT.ZaznaczoneID
            b_wybor_lic += 2 ^ id
        Next

        Dim dts_src_row As DataRow
        Dim bit_dst As Integer
        ' List index i is read as podmioty row i, so the list must be filled in the same order as
        ' podmioty. As in the unchecking loop, the last seven items are skipped.
        For i As Integer = 0 To cmb_pdm2_list.Items.Count - 8
            dts_src_row = podmioty.Rows(i)
            bit_dst = 0
            If dts_src_row("pd_sgt") > 0 Then bit_dst += 1  ' Bit0
            If dts_src_row("pd_TypKsiegowosci") = 1 Or dts_src_row("pd_TypKsiegowosci") = 2 Then bit_dst += 2 ' Bit1
            If dts_src_row("pd_TypKsiegowosci") = 3 Or dts_src_row("pd_TypKsiegowosci") = 4 Then bit_dst += 4 ' Bit2
            If dts_src_row("pd_TypKadr") = 2 Then bit_dst += 8 ' Bit3
            If CBool(dts_src_row("pd_crm")) Then bit_dst += 16 ' Bit4

            ' In mode 1 a database matches when it has at least all the chosen bits; in the other
            ' mode its bits must be exactly equal. Example: chosen 5 and row 7 give (7 And 5) = 5,
            ' which matches in mode 1, but 7 <> 5, so it does not match in the other mode.
            If cmbM_lic_dopasowanie.WybraneId = 1 Then
                If (bit_dst And b_wybor_lic) = b_wybor_lic Then
                    cmb_pdm2_list.SetItemChecked(i, True)
                End If
            ElseIf bit_dst = b_wybor_lic Then
                cmb_pdm2_list.SetItemChecked(i, True)
            End If
            Me.cmb_pdm2_lb.Text = "Wybrano: " & cmb_pdm2_list.CheckedItems.Count.ToString()
        Next
    End Sub
#End Region

#Region "Serwer SQL"
    ''' <summary>
    ''' This handler and the next two only show the "requires PLUS" tip. The tip is anchored on the
    ''' matching real button, not on the clicked picture.
    ''' </summary>
    Private Sub plus_pb_sql_Backup_Click(sender As System.Object, e As System.EventArgs) Handles plus_pb_sql_Backup.Click
        TipShowUni(bt_db_backup, ToolTip1, "Opcja" & NewLine(1) & "wymaga" & NewLine(1) & "CynoZa" & NewLine(1) & "PLUS", True, 1.5D)
    End Sub

    Private Sub plus_pb_sql_restore_Click(sender As System.Object, e As System.EventArgs) Handles plus_pb_sql_restore.Click
        TipShowUni(bt_db_restore, ToolTip1, "Opcja" & NewLine(1) & "wymaga" & NewLine(1) & "CynoZa" & NewLine(1) & "PLUS", True, 1.5D)
    End Sub

    Private Sub plus_pb_sql_attach_Click(sender As System.Object, e As System.EventArgs) Handles plus_pb_sql_attach.Click
        TipShowUni(bt_db_attach, ToolTip1, "Opcja" & NewLine(1) & "wymaga" & NewLine(1) & "CynoZa" & NewLine(1) & "PLUS", True, 1.5D)
    End Sub

    ''' <summary>
    ''' Only raises the DBPrzerwijProces flag. Stopping depends on the running loop reading that
    ''' flag, so nothing halts at once.
    ''' </summary>
    Private Sub bt_db_przerwij_Click(sender As System.Object, e As System.EventArgs) Handles AbortButton.Click
        DBPrzerwijProces = True
    End Sub


#End Region

#Region "Stan Magazynowy"
    ''' <summary>
    ''' Resets the stock tab whenever a different database is selected. The DataSource is detached
    ''' first, because a bound DataGridView does not allow Rows.Clear, and DTSMPoz loses its rows
    ''' and columns so the next load can rebuild the schema.
    ''' </summary>
    Private Sub cmb_sm_pdm_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmb_sm_pdm.SelectedIndexChanged

        grid_sm.DataSource = Nothing
        grid_sm.Columns.Clear()
        grid_sm.Rows.Clear()

        DTSMPoz.Clear()
        DTSMPoz.Rows.Clear()
        DTSMPoz.Columns.Clear()

        Me.bt_sm_odloz.Enabled = False
        Me.bt_sm_wywolaj.Enabled = False
        lb_sm_Dokum.Text = "Wybrany dokument: "

        SqlConnection.ClearAllPools()
        lb_sm_uwaga.Visible = False
        ' Refresh and DoEvents repaint the cleared tab before the blocking SQL check below runs on
        ' the UI thread.
        tbc2.Refresh()
        Application.DoEvents()
        If cmb_sm_pdm.SelectedIndex >= 0 Then
            Dim myCon As SqlConnection = NewSqlConn(podmioty.Rows(cmb_sm_pdm.SelectedIndex)("pd_licEmail").ToString.Trim, 0)
            ' When pracuje_subiekt reports other users, the warning box is shown and the
            ' lb_sm_uwaga label stays visible. The operation itself is not blocked.
            If pracuje_subiekt(myCon, CStr(podmioty.Rows(cmb_sm_pdm.SelectedIndex)("pd_licEmail")), False) Then
                blad("Uwaga !!! Baza jest używana przez innych użytkowników. Nie jest zalecane wykonywanie operacji magazynowych gdy ktoś inny pracuje na bazie.", Nothing, Nothing, Nothing)
                lb_sm_uwaga.Visible = True
            End If
            ' The connection is only used for this check. Its pool is cleared and it is closed and
            ' disposed straight away, so no open connection stays in the pool.
            SqlConnection.ClearPool(myCon)
            myCon.Close()
            SqlConnection.ClearAllPools()
            myCon.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Closes the session objects from SM_StartSfera, then the connection, ignoring any close
    ''' errors, and sets the progress display to finished. It then waits for bgwLogResult_work to be
    ''' cleared elsewhere, so it does not return while the log worker is still marked busy.
    ''' </summary>
    Private Sub SM_StopSfera(ByRef MyConn As SqlConnection, ByRef oSGT As InsERT.Subiekt, ByRef oNav As InsERT.Navireo, CzyNavireo As Boolean)
        ZamknijSferaSubGTNav(oNav, oSGT, CzyNavireo)
        Try
            If MyConn IsNot Nothing Then
                SqlConnection.ClearPool(MyConn)
                MyConn.Close()
                MyConn.Dispose()
            End If
        Catch ex As Exception
        End Try
        SqlConnection.ClearAllPools()
        ProgressBar.Visible = False
        ProgressBar.Value = 100
        LogProcent(100)
        LogPrzyciski()

        ' The flag is polled every 500 ms, and p makes DoEvents run every fourth pass, that is
        ' about every 2 seconds, so queued UI messages get handled while waiting.
        Dim p As Integer = 0
        While bgwLogResult_work
            System.Threading.Thread.Sleep(500)
            p += 1
            If p = 4 Then
                Application.DoEvents()
                p = 0
            End If
        End While
    End Sub

    ''' <summary>
    ''' Returns True only after every guard passes and the session starts, and hands the connection,
    ''' session objects and the Navireo flag back ByRef for SM_StopSfera. Guards run in this order:
    ''' busy, no PLUS, not logged in, no database chosen, empty grid. Each one shows a tip on
    ''' bt_info and returns False.
    ''' </summary>
    Private Function SM_StartSfera(bt_info As Button, ByRef MyConn As SqlConnection, ByRef oGT As InsERT.GT, ByRef oSGT As InsERT.Subiekt, ByRef oNav As InsERT.Navireo, ByRef CzyNavireo As Boolean) As Boolean
        SM_StartSfera = True
        Dim bl As String = ""
        If bgwLogResult_work Then
            TipShowUni(bt_info, ToolTip1, "Trwa inna operacja", True, 1.5D)
            SM_StartSfera = False
            Exit Function
        End If

        If Not bWersjaPlus Then
            TipShowUni(bt_info, ToolTip1, "Opcja wymaga CynoZa PLUS", True, 1.5D)
            SM_StartSfera = False
            Exit Function
        End If

        If Not bZalogowano Then
            TipShowUni(bt_info, ToolTip1, "Nie zalogowano Do SQLa", True, 1.5D)
            SM_StartSfera = False
            Exit Function
        End If

        If cmb_sm_pdm.SelectedIndex = -1 Then
            TipShowUni(bt_info, ToolTip1, "Nie jest wybrany podmiot", True, 1.5D)
            SM_StartSfera = False
            Exit Function
        End If

        If grid_sm.Rows.Count = 0 Then
            TipShowUni(bt_info, ToolTip1, "Nie ma co robić", True, 1.5D)
            SM_StartSfera = False
            Exit Function
        End If

        Try
            MyConn = NewSqlConn(podmioty.Rows(cmb_sm_pdm.SelectedIndex)("pd_licEmail").ToString.Trim, -1)
            If Not UstawSQL(MyConn) Then
                TipShowUni(bt_info, ToolTip1, "Błąd połączenia z SQL GT", True, 1.5D)
                SM_StartSfera = False
                Exit Function
            End If
        Catch ex As Exception
            TipShowUni(bt_info, ToolTip1, "Błąd połączenia z SQL GT", True, 1.5D)
            SM_StartSfera = False
            Exit Function
        End Try

        ' The pd_Navireo column of the chosen database decides whether the Navireo variant starts.
        ' If starting fails, the session objects and the connection are closed, any errors are
        ' ignored, and False is returned.
        CzyNavireo = CBool(podmioty.Rows(cmb_sm_pdm.SelectedIndex)("pd_Navireo"))
        If Not StartSferaSubGTNav(MyConn, oGT, oSGT, oNav, CzyNavireo, bl, "Wybierz użytkownika do zalogowania się do Navireo") Then
            Try
                ZamknijSferaSubGTNav(oNav, oSGT, CzyNavireo)
            Catch ex As Exception
            End Try
            Try
                If MyConn IsNot Nothing Then
                    MyConn.Close()
                    MyConn.Dispose()
                End If
            Catch ex As Exception
            End Try
            SqlConnection.ClearAllPools()
            SM_StartSfera = False
        End If

        ' A fresh BackgroundWorker is created on each start, and bgwLogResult_work is set before
        ' RunWorkerAsync, so other handlers see the busy state at once.
        If SM_StartSfera Then
            _cancelState = Nothing
            bgwLogResult = New System.ComponentModel.BackgroundWorker()
            bgwLogResult.WorkerSupportsCancellation = True
            bgwLogResult_work = True
            bgwLogResult.RunWorkerAsync()
            ' Waits in steps of 100 ms, with no timeout and no DoEvents, until _cancelState has
            ' been set and reports InitOK. Resetting it to Nothing above ensures an earlier run's
            ' state cannot end the wait.
            While _cancelState Is Nothing OrElse Not _cancelState.InitOK
                System.Threading.Thread.Sleep(100)
            End While

            ' Text gathered in bl while the session started is logged only after the worker is
            ' ready.
            LogResult(bl + NewLine(1) + NewLine(1))
        End If

    End Function

    ''' <summary>
    ''' Result starts as 1 Jan 1900, and the caller gets that date unless sql_Select_Value replaces
    ''' it with bl_BlokadaSubiekt from row bl_id = 1 of pd_Blokada.
    ''' </summary>
    Private Function DataBlokadySGT(SQLConn As SqlConnection) As DateTime
        Dim wynik As DateTime = New DateTime(1900, 1, 1)
        sql_Select_Value(SQLConn, True, wynik, "SELECT bl_id, bl_BlokadaSubiekt FROM dbo.pd_Blokada WHERE bl_id=1", "bl_BlokadaSubiekt", "Błąd odczytu daty blokady Subiekta", Nothing, 1500, Nothing)
        DataBlokadySGT = wynik
    End Function

    ''' <summary>
    ''' With Kasuj set, it reads the four khp_Akcja settings of row khp_Id = 1 into KhParam and then
    ''' sets them to zero. Without it, the values saved in KhParam.Rows(0) are written back. The
    ''' restoring call therefore needs a KhParam filled by an earlier call with Kasuj set. Reading
    ''' anything other than exactly one row returns False and updates nothing.
    ''' </summary>
    Private Function SM_UstawParametryKh(SQLConn As SqlConnection, ByRef KhParam As DataTable, Kasuj As Boolean) As Boolean
        SM_UstawParametryKh = True
        Dim sSQLcmd As String = ""
        Dim parametry As SqlParameter() = Nothing
        If Kasuj Then
            If sql_Select(SQLConn, True, KhParam, "SELECT khp_AkcjaLiczba, khp_AkcjaJeden, khp_AkcjaWszystkie, khp_AkcjaSpoznienie FROM [dbo].[kh_Parametr] WHERE khp_Id=1", "Błąd odczytu parametrów kontrahentów", Nothing, 1500, Nothing) Then
                If KhParam.Rows.Count = 1 Then
                    sSQLcmd = "UPDATE [dbo].[kh_Parametr] SET khp_AkcjaLiczba=0, khp_AkcjaJeden=0, khp_AkcjaWszystkie=0, khp_AkcjaSpoznienie=0 WHERE khp_Id=1"
                Else
                    SM_UstawParametryKh = False
                End If
            Else
                SM_UstawParametryKh = False
            End If
            ' This message is logged even when the read failed and nothing will be changed.
            LogResult("Tymczasowo wyłączam ograniczenia dotyczące limitów płatności kontrahentów" & NewLine(1))
        Else
            sSQLcmd = "UPDATE [dbo].[kh_Parametr] SET khp_AkcjaLiczba=@AkcjaLiczba" & _
                                                ", khp_AkcjaJeden=@AkcjaJeden" & _
                                                ", khp_AkcjaWszystkie=@AkcjaWszystkie" & _
                                                ", khp_AkcjaSpoznienie=@AkcjaSpoznienie" & _
                                            " WHERE khp_Id=1"
            parametry = New SqlParameter() { _
                New SqlParameter("@AkcjaLiczba", KhParam.Rows(0)("khp_AkcjaLiczba")), _
                New SqlParameter("@AkcjaJeden", KhParam.Rows(0)("khp_AkcjaJeden")), _
                New SqlParameter("@AkcjaWszystkie", KhParam.Rows(0)("khp_AkcjaWszystkie")), _
                New SqlParameter("@AkcjaSpoznienie", KhParam.Rows(0)("khp_AkcjaSpoznienie"))}
            LogResult("Przywracam ustawienia ograniczeń dotyczące limitów płatności kontrahentów" & NewLine(1))
        End If

        ' The UPDATE runs only while the result is still True, so a failed read never executes the
        ' empty command. The final result is whatever sql_Exec returns.
        If SM_UstawParametryKh Then SM_UstawParametryKh = sql_Exec(SQLConn, True, sSQLcmd, "Błąd ustawienia parametrów kontrahentów", Nothing, parametry, 1500)
    End Function

#End Region

End Class
