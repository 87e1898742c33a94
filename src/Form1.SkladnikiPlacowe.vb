' Holds the data-copy and interface routines of the main form. DopiszSkladnikiPlacowe and
' DopiszTresciDokumentow each build one T-SQL batch that walks source rows with cursors, gets a
' new id for every row from the destination's spIdentyfikator, and inserts copies whose keys and
' parent links are remapped to those ids. Both batches run on the command the caller supplies, and
' a one-line status is returned. ListaPowtorzonychKategorii turns a counting query into a list of
' repeated category names, and zapisz_log appends lines to a file in the temp folder. The
' remaining handlers toggle controls, map shortcut keys, show warnings and preview an account
' substitution in a grid dialog over a separate connection.
Imports System.Drawing.Drawing2D.GraphicsPath
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Data

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Function DopiszSkladnikiPlacowe(ByVal mySQLConn As System.Data.SqlClient.SqlConnection ,  ByRef sqlda1 As SqlCommand ,  ByVal PodmiotSrc As String,  ByVal PodmiotDst As String,  ByVal operacja As String,  ByVal trans As SqlTransaction ) As String
        ' The column lists are read once, before the batch is built, and are reused for every row
        ' the cursors visit. Each list serves as both the INSERT target and the SELECT source, so
        ' source and destination tables must have the same column layout.
        Dim p_fields   As String = sql_ListaPolDoSQLa(mySQLConn, "plb_Skladnik", trans)
        Dim pspa_fields As String = sql_ListaPolDoSQLa(mySQLConn, "plb_SkladnikAbsencja", trans)
        Dim spd_fields As String = sql_ListaPolDoSQLa(mySQLConn, "plb_SkladnikDefinicja", trans)
        Dim spdk_fields As String = sql_ListaPolDoSQLa(mySQLConn, "plb_SkladnikDefinicjaKlocek", trans)

        Dim mysql      As String
        ' @P1/@PN hold the old and new payroll component id, @PP1/@PPN the old and new id of a
        ' child row, and @SPA1/@SPAN the old and new id of a grandchild row. Keeping separate
        ' pairs lets the nested loops keep their parent's ids intact.
        mysql = "DECLARE @P1 int, @PN Int, @PP1 Int, @PPN Int, @SPA1 Int, @SPAN Int;" & NewLine(1)
        mysql = mysql & "DECLARE cur_Schem CURSOR LOCAL FORWARD_ONLY Static READ_ONLY FOR SELECT sp_Id FROM [" & PodmiotSrc & "].dbo.plb_Skladnik "
        ' Rows are filtered only when "any" is unchecked and at least one id is ticked. An
        ' unchecked "any" with an empty selection therefore copies every row.
        If Not opc_cpy_GratSP.IsDowolneChecked AndAlso opc_cpy_GratSP.ZaznaczoneID.Length > 0 Then
            mysql = mysql & " WHERE sp_Id IN (" & opc_cpy_GratSP.ZaznaczoneIdSQLStr & ")"
        End If
        mysql = mysql & NewLine(1)
        mysql = mysql & "OPEN cur_Schem " & NewLine(1)
        mysql = mysql & "FETCH NEXT FROM cur_Schem INTO @P1 " & NewLine(1)
        mysql = mysql & "WHILE @@FETCH_STATUS = 0 " & NewLine(1)
        mysql = mysql & "BEGIN " & NewLine(1)
        ' A result that is not greater than zero skips the row and its whole subtree, because
        ' every child insert sits inside the IF block.
        mysql = mysql & "  SET @PN=NULL ; EXEC [" & PodmiotDst & "].dbo.spIdentyfikator 'plb_Skladnik', 1, @PN output " & NewLine(1)
        mysql = mysql & "  IF (@PN>0) " & NewLine(1)
        mysql = mysql & "  BEGIN" & NewLine(1)
        ' The id column must come first in the list. For example, "sp_Id,sp_Nazwa" becomes "@PN as
        ' sp_Id,sp_Nazwa", which keeps the source and target column counts equal.
        mysql = mysql & "   INSERT INTO [" & PodmiotDst & "].dbo.plb_Skladnik (" & p_fields & ") SELECT @PN as sp_Id" & p_fields.Replace("sp_Id,", ",") & " FROM [" & PodmiotSrc & "].dbo.plb_Skladnik WHERE sp_Id=@P1 " & NewLine(1)
        ' The cursor is LOCAL and is declared inside the outer loop. It must be closed and
        ' deallocated before the next iteration, or the repeated DECLARE of the same name fails.
        mysql = mysql & "   DECLARE cur_SA CURSOR LOCAL FORWARD_ONLY Static READ_ONLY FOR SELECT spa_Id FROM [" & PodmiotSrc & "].dbo.plb_SkladnikAbsencja WHERE spa_IdSkladnika=@P1 " & NewLine(1)
        mysql = mysql & "   OPEN cur_SA " & NewLine(1)
        mysql = mysql & "   FETCH NEXT FROM cur_SA INTO @PP1 " & NewLine(1)
        mysql = mysql & "   WHILE @@FETCH_STATUS = 0 " & NewLine(1)
        mysql = mysql & "   BEGIN " & NewLine(1)
        mysql = mysql & "     SET @PPN=NULL ; EXEC [" & PodmiotDst & "].dbo.spIdentyfikator 'plb_SkladnikAbsencja', 1, @PPN output " & NewLine(1)
        mysql = mysql & "     IF (@PPN>0)" & NewLine(1)
        mysql = mysql & "     BEGIN" & NewLine(1)
        ' Removing "spa_Id,spa_IdSkladnika" leaves the rest of the list starting with a comma. For
        ' example, "spa_Id,spa_IdSkladnika,spa_X" yields ",spa_X", which is appended after the two
        ' remapped values. The list must therefore begin with exactly these two columns in that
        ' order.
        mysql = mysql & "        INSERT INTO [" & PodmiotDst & "].dbo.plb_SkladnikAbsencja (" & pspa_fields & ") SELECT @PPN as spa_Id,@PN as spa_IdSkladnika" & pspa_fields.Replace("spa_Id,spa_IdSkladnika", "") & " FROM [" & PodmiotSrc & "].dbo.plb_SkladnikAbsencja WHERE spa_Id=@PP1 " & NewLine(1)
        mysql = mysql & "     END " & NewLine(1)
        mysql = mysql & "     FETCH Next FROM cur_SA INTO @PP1 " & NewLine(1)
        mysql = mysql & "   END " & NewLine(1)
        mysql = mysql & "   CLOSE cur_SA ; DEALLOCATE cur_SA" & NewLine(1)

        ' @PP1 is reused here because the absence cursor has already been closed, so the two child
        ' loops never run at the same time.
        mysql = mysql & "   DECLARE cur_SD CURSOR LOCAL FORWARD_ONLY Static READ_ONLY FOR SELECT spd_Id FROM [" & PodmiotSrc & "].dbo.plb_SkladnikDefinicja WHERE spd_IdSkladnika=@P1 " & NewLine(1)
        mysql = mysql & "   OPEN cur_SD " & NewLine(1)
        mysql = mysql & "   FETCH NEXT FROM cur_SD INTO @PP1 " & NewLine(1)
        mysql = mysql & "   WHILE @@FETCH_STATUS = 0 " & NewLine(1)
        mysql = mysql & "   BEGIN " & NewLine(1)
        mysql = mysql & "     SET @PPN=NULL ; EXEC [" & PodmiotDst & "].dbo.spIdentyfikator 'plb_SkladnikDefinicja', 1, @PPN output " & NewLine(1)
        mysql = mysql & "     IF (@PPN>0)" & NewLine(1)
        mysql = mysql & "     BEGIN" & NewLine(1)
        ' The new definition takes @PN as its parent, so it points at the copied component and not
        ' at the source one.
        mysql = mysql & "        INSERT INTO [" & PodmiotDst & "].dbo.plb_SkladnikDefinicja (" & spd_fields & ") SELECT @PPN as spd_Id,@PN as spd_IdSkladnika" & spd_fields.Replace("spd_Id,spd_IdSkladnika", "") & " FROM [" & PodmiotSrc & "].dbo.plb_SkladnikDefinicja WHERE spd_Id=@PP1 " & NewLine(1)

        ' This cursor runs inside the definition loop, so it fetches into @SPA1 rather than @PP1.
        ' Reusing @PP1 would overwrite the definition id that the following FETCH of cur_SD
        ' continues from.
        mysql = mysql & "        DECLARE cur_AA CURSOR LOCAL FORWARD_ONLY Static READ_ONLY FOR SELECT spdk_Id FROM [" & PodmiotSrc & "].dbo.plb_SkladnikDefinicjaKlocek WHERE spdk_IdDefinicji=@PP1 " & NewLine(1)
        mysql = mysql & "        OPEN cur_AA " & NewLine(1)
        mysql = mysql & "        FETCH NEXT FROM cur_AA INTO @SPA1 " & NewLine(1)
        mysql = mysql & "        WHILE @@FETCH_STATUS = 0 " & NewLine(1)
        mysql = mysql & "        BEGIN " & NewLine(1)
        mysql = mysql & "          SET @SPAN=NULL ; EXEC [" & PodmiotDst & "].dbo.spIdentyfikator 'plb_SkladnikDefinicjaKlocek', 1, @SPAN output " & NewLine(1)
        mysql = mysql & "          IF (@SPAN>0) " & NewLine(1)
        mysql = mysql & "          BEGIN " & NewLine(1)
        ' Each block row is attached to @PPN, the id just assigned to its copied definition.
        mysql = mysql & "           INSERT INTO [" & PodmiotDst & "].dbo.plb_SkladnikDefinicjaKlocek (" & spdk_fields & ") SELECT @SPAN as spdk_Id,@PPN as spdk_IdDefinicji" & spdk_fields.Replace("spdk_Id,spdk_IdDefinicji", "") & " FROM [" & PodmiotSrc & "].dbo.plb_SkladnikDefinicjaKlocek WHERE spdk_Id=@SPA1 " & NewLine(1)
        mysql = mysql & "          END " & NewLine(1)
        mysql = mysql & "          FETCH NEXT FROM cur_AA INTO @SPA1 " & NewLine(1)
        mysql = mysql & "        END" & NewLine(1)
        mysql = mysql & "        CLOSE cur_AA ; DEALLOCATE cur_AA" & NewLine(1)

        mysql = mysql & "     END" & NewLine(1)

        mysql = mysql & "     FETCH Next FROM cur_SD INTO @PP1 " & NewLine(1)
        mysql = mysql & "   END " & NewLine(1)
        mysql = mysql & "   CLOSE cur_SD ; DEALLOCATE cur_SD" & NewLine(1)
        ' No line break is needed here, because the next fragment starts with spaces and the
        ' tokens stay separated.
        mysql = mysql & "  END"

        mysql = mysql & "  FETCH NEXT FROM cur_Schem INTO @P1 " & NewLine(1)
        mysql = mysql & "END " & NewLine(1)
        mysql = mysql & "CLOSE cur_Schem ; DEALLOCATE cur_Schem" & NewLine(1)

        ' The whole batch goes to the server in one call. Any SQL error surfaces as an exception
        ' to the caller, because nothing here catches it. The trans argument reaches only the
        ' column-list lookups, so the command itself must already be set up by the caller.
        sqlda1.CommandText = mysql
        sqlda1.ExecuteNonQuery()
        ' The status line is built only after ExecuteNonQuery returns, so it is returned only when
        ' the batch did not throw.
        Return "   " & operacja & "....OK" & NewLine(1)
    End Function

    ''' <summary>
    ''' Works the same way as the payroll component copy, but on a single flat table with no child
    ''' rows, so only the row's own id is remapped.
    ''' </summary>
    Private Function DopiszTresciDokumentow(ByVal mySQLConn As System.Data.SqlClient.SqlConnection ,  ByRef sqlda1 As SqlCommand ,  ByVal PodmiotSrc As String,  ByVal PodmiotDst As String,  ByVal operacja As String,  ByVal trans As SqlTransaction) As String
        Dim p_fields As String = sql_ListaPolDoSQLa(mySQLConn, "sl_GratTrescDok", trans)
        Dim mysql As String

        mysql = "DECLARE @P1 int, @PN Int; " & NewLine(1)
        mysql = mysql & "DECLARE cur_Schem CURSOR LOCAL FORWARD_ONLY Static READ_ONLY FOR SELECT td_Id FROM [" & PodmiotSrc & "].dbo.sl_GratTrescDok "
        ' The same rule applies as for components: with "any" unchecked and nothing ticked, every
        ' document text is copied.
        If Not opc_cpy_GratTr.IsDowolneChecked AndAlso opc_cpy_GratTr.ZaznaczoneID.Length > 0 Then
            mysql = mysql & " WHERE td_Id IN (" & opc_cpy_GratTr.ZaznaczoneIdSQLStr & ")"
        End If
        mysql = mysql & NewLine(1)
        mysql = mysql & "OPEN cur_Schem " & NewLine(1)
        mysql = mysql & "FETCH NEXT FROM cur_Schem INTO @P1 " & NewLine(1)
        mysql = mysql & "WHILE @@FETCH_STATUS = 0 " & NewLine(1)
        mysql = mysql & "BEGIN " & NewLine(1)
        mysql = mysql & "  SET @PN=NULL ; EXEC [" & PodmiotDst & "].dbo.spIdentyfikator 'sl_GratTrescDok', 1, @PN output " & NewLine(1)
        mysql = mysql & "  IF (@PN>0) " & NewLine(1)
        mysql = mysql & "  BEGIN" & NewLine(1)
        ' The td_Id column must be first in the list, so that replacing "td_Id," with "," leaves
        ' the other columns after the new id.
        mysql = mysql & "   INSERT INTO [" & PodmiotDst & "].dbo.sl_GratTrescDok (" & p_fields & ") SELECT @PN as td_Id" & p_fields.Replace("td_Id,", ",") & " FROM [" & PodmiotSrc & "].dbo.sl_GratTrescDok WHERE td_Id=@P1 " & NewLine(1)
        mysql = mysql & "  END " & NewLine(1)

        mysql = mysql & "  FETCH NEXT FROM cur_Schem INTO @P1 " & NewLine(1)
        mysql = mysql & "END " & NewLine(1)
        mysql = mysql & "CLOSE cur_Schem ; DEALLOCATE cur_Schem" & NewLine(1)

        sqlda1.CommandText = mysql
        sqlda1.ExecuteNonQuery()
        Return "   " & operacja & "....OK" & NewLine(1)
    End Function


    ''' <summary>
    ''' Returns an empty string when the query fails or finds nothing. Otherwise it returns a header
    ''' line followed by one indented line per name.
    ''' </summary>
    Private Function ListaPowtorzonychKategorii(ByVal myconn As System.Data.SqlClient.SqlConnection, ByVal SqlQ As String, ByVal SqlPole As String, ByVal trans As SqlTransaction) As String
        Dim ret As String = ""
        Dim DTtmp As New DataTable
        ' The input must contain "SELECT COUNT (*)" and " HAVING " exactly. For example, "SELECT
        ' COUNT (*) FROM T GROUP BY a HAVING COUNT(*)>1" with SqlPole "kat_Nazwa" becomes "SELECT
        ' kat_Nazwa FROM T GROUP BY a, kat_Nazwa HAVING COUNT(*)>1". The outer GROUP BY then
        ' reduces that result to distinct names. SqlPole must yield a column called kat_Nazwa,
        ' because the outer query reads it.
        SqlQ = "SELECT kat_Nazwa FROM (" & SqlQ.Replace("SELECT COUNT (*)", "SELECT " & SqlPole).Replace(" HAVING ", ", " & SqlPole & " HAVING ") & ") A GROUP BY kat_nazwa"
        If sql_Select(myconn, True, DTtmp, SqlQ, "Bład sprawdzania powtórzonych kategorii", trans, 1500, Nothing) Then
            If DTtmp.Rows.Count > 0 Then
                ret = "   Lista powtórzonych kategorii: " & NewLine(1)
                For Each row As DataRow In DTtmp.Rows
                    ret = ret & "    " & row("kat_Nazwa").ToString & NewLine(1)
                Next
            End If
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Appends one line to the named file in the user's temp folder, written in code page 1250.
    ''' When DodajDate is set, the line is prefixed with the short date and time.
    ''' </summary>
    Friend Sub zapisz_log(ByVal log_file As String, ByVal opis As String, Optional ByVal DodajDate As Boolean = False)
        ' Every failure is swallowed, so logging never interrupts the caller, but failed writes
        ' are lost without a trace.
        Try
            Dim log_name As String = Path.Combine(Path.GetTempPath, log_file)
            Dim sw As New StreamWriter(log_name, True, System.Text.Encoding.GetEncoding(1250))
            sw.WriteLine((If(DodajDate, (Date.Today.ToShortDateString & " "), "")) & (If(DodajDate, (DateTime.Now.ToShortTimeString & " "), "")) & opis)
            sw.Close()
            sw.Dispose()
        Catch ex As Exception
        End Try
    End Sub


    Private Sub ch_cpy_st_kat_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyStatusCategoryCheckBox.CheckedChanged
        If CopyStatusCategoryCheckBox.Checked Then
            lk_cpy_st_kat.Enabled = True
            CopyStatusCategoryNameComboBox.Enabled = True
            ' Enabling preselects the first name, so the combo must hold at least one item at this
            ' point. Disabling sets -1 to clear the choice.
            CopyStatusCategoryNameComboBox.SelectedIndex = 0
        Else
            lk_cpy_st_kat.Enabled = False
            CopyStatusCategoryNameComboBox.Enabled = False
            CopyStatusCategoryNameComboBox.SelectedIndex = -1
        End If
    End Sub

    Private Sub chl_cpy_pdm_dst_SelectedValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles chl_cpy_pdm_dst.ItemCheck
        ' The last five entries can never be ticked, whatever the user clicks. For example, with
        ' 12 items, indices 7 to 11 are forced back to unchecked.
        If e.Index >= chl_cpy_pdm_dst.Items.Count - 5 And e.Index <= chl_cpy_pdm_dst.Items.Count - 1 Then
            e.NewValue = CheckState.Unchecked
        End If
    End Sub


    Private Sub plus_wszystkie_bazy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles plus_UK_wszystkie_bazy.Click
        ' Shows a fixed notice on the related list instead of carrying out the option.
        tipshowtbc(chl_UK_WszystkieBazy, "Opcja" & NewLine(1) & "wymaga" & NewLine(1) & "CynoZa" & NewLine(1) & "PLUS", True)
    End Sub

    Private Sub OdznaczWszystkieToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OdznaczWszystkieToolStripMenuItem.Click
        For Each row As System.Data.DataRow In DTGridSQL.Rows
            ' Clears the selection flag on every row of the grid's table, which updates the bound
            ' grid.
            row("Zaznacz") = 0
        Next
    End Sub

    Private Sub plus_pb_epp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles plus_pb_epp.Click
        tipshowtbc2(ch_epp_podziel, "Opcja" & NewLine(1) & "wymaga" & NewLine(1) & "CynoZa" & NewLine(1) & "PLUS", True)
    End Sub

    Private Sub grid_wzorce_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grid_WzorceDomyslne.KeyUp
        ' Insert, Delete and F4 reuse the add, remove and edit button handlers. Those handlers
        ' must accept Nothing for both the sender and the event arguments.
        If e.KeyCode = System.Windows.Forms.Keys.Insert Then bt_wzdodaj_Click(Nothing, Nothing)
        If e.KeyCode = System.Windows.Forms.Keys.Delete Then bt_wzusun_Click(Nothing, Nothing)
        If e.KeyCode = System.Windows.Forms.Keys.F4 Then bt_wzpopraw_Click(Nothing, Nothing)
    End Sub

    Private Sub grid_wzorce_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grid_WzorceDomyslne.CellDoubleClick
        bt_wzpopraw_Click(Nothing, Nothing)
    End Sub

    Private Sub Form1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Alt+1 to Alt+9 select tabs 0 to 8, and Alt+0 selects tab 9.
        If e.Alt AndAlso e.KeyCode = Keys.D1 Then e.SuppressKeyPress = False : tbc.SelectTab(0)
        If e.Alt AndAlso e.KeyCode = Keys.D2 Then e.SuppressKeyPress = False : tbc.SelectTab(1)
        If e.Alt AndAlso e.KeyCode = Keys.D3 Then e.SuppressKeyPress = False : tbc.SelectTab(2)
        If e.Alt AndAlso e.KeyCode = Keys.D4 Then e.SuppressKeyPress = False : tbc.SelectTab(3)
        If e.Alt AndAlso e.KeyCode = Keys.D5 Then e.SuppressKeyPress = False : tbc.SelectTab(4)
        If e.Alt AndAlso e.KeyCode = Keys.D6 Then e.SuppressKeyPress = False : tbc.SelectTab(5)
        If e.Alt AndAlso e.KeyCode = Keys.D7 Then e.SuppressKeyPress = False : tbc.SelectTab(6)
        If e.Alt AndAlso e.KeyCode = Keys.D8 Then e.SuppressKeyPress = False : tbc.SelectTab(7)
        If e.Alt AndAlso e.KeyCode = Keys.D9 Then e.SuppressKeyPress = False : tbc.SelectTab(8)
        If e.Alt AndAlso e.KeyCode = Keys.D0 Then e.SuppressKeyPress = False : tbc.SelectTab(9)
        ' F8 marks the selected items only while the first tab is active. F5 refreshes the
        ' templates only on tab 9 with its inner tab at index 0.
        If tbc.SelectedIndex = 0 AndAlso e.KeyCode = Keys.F8 Then e.SuppressKeyPress = False : ZaznaczWybraneToolStripMenuItem_Click(Nothing, Nothing)
        If tbc.SelectedIndex = 9 AndAlso tbc8.SelectedIndex = 0 AndAlso e.KeyCode = Keys.F5 Then e.SuppressKeyPress = False : CRX_refresh_wzorce()
    End Sub

    Private Sub ch_bo_PodmienKonta_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ch_bo_PodmienKonta.CheckedChanged
        ' All substitution inputs follow the checkbox state. Ticking it also shows the format
        ' warning straight away.
        lb_bo_PodmienKonta1.Enabled = ch_bo_PodmienKonta.Checked
        lb_bo_PodmienKonta2.Enabled = ch_bo_PodmienKonta.Checked
        tx_bo_PodmienKonta1.Enabled = ch_bo_PodmienKonta.Checked
        tx_bo_PodmienKonta2.Enabled = ch_bo_PodmienKonta.Checked
        lk_bo_PodmienKonta_Pokaz.Enabled = ch_bo_PodmienKonta.Checked
        If ch_bo_PodmienKonta.Checked Then pb_bo_zamien_konta_Click(Nothing, Nothing)
    End Sub

    Private Sub lk_bo_PodmienKonta_Pokaz_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lk_bo_PodmienKonta_Pokaz.LinkClicked
        Dim myconn2 As System.Data.SqlClient.SqlConnection = Nothing
        Dim mysql As String
        Dim bRew As Boolean
        Dim dlojLeft As Integer
        Dim dLojRight As Integer
        Dim DTlok As New DataTable
        Dim bzm As String
        Dim sPodmiotSrc As String
        Dim sPodmiotDst As String

        ' The preview is refused while a background job is running or before a SQL login. Each
        ' guard shows a hint on the offending control and returns.
        If bgwLogResult_work Then tipshowtbc3(lk_bo_PodmienKonta_Pokaz, "Trwa inna operacja", True) : Exit Sub
        If Not bZalogowano Then tipshowtbc3(lk_bo_PodmienKonta_Pokaz, "Nie zalogowano Do SQLa", True) : Exit Sub

        If cmb_bo_RewSrc.SelectedIndex = -1 Then tipshowtbc3(cmb_bo_RewSrc, "Nie jest wybrany podmiot", True) : Exit Sub
        If cmb_bo_RewDst.SelectedIndex = -1 Then tipshowtbc3(cmb_bo_RewDst, "Nie jest wybrany podmiot", True) : Exit Sub
        If cmb_bo_RewSrcRok.SelectedIndex = -1 Then tipshowtbc3(cmb_bo_RewSrcRok, "Nie wybrano roku obrotowego", True) : Exit Sub
        If cmb_bo_RewDstRok.SelectedIndex = -1 Then tipshowtbc3(cmb_bo_RewDstRok, "Nie wybrano roku obrotowego", True) : Exit Sub
        If String.IsNullOrEmpty(tx_bo_kontoOd.Text.Trim) Then tipshowtbc3(tx_bo_kontoOd, "Brak konta", True) : Exit Sub
        If String.IsNullOrEmpty(tx_bo_kontoDo.Text.Trim) Then tipshowtbc3(tx_bo_kontoDo, "Brak konta", True) : Exit Sub

        If ch_bo_PodmienKonta.Checked Then
            ' Both patterns must contain "-", which limits REPLACE to a whole account segment. For
            ' example, "200-" matches inside "200-01" but not inside "2001".
            If String.IsNullOrEmpty(tx_bo_PodmienKonta1.Text.Trim) OrElse Not tx_bo_PodmienKonta1.Text.Trim.Contains("-") Then tipshowtbc3(tx_bo_PodmienKonta1, "Brak konta lub nieprawidłowy format. Zobacz info", True) : Exit Sub
            If String.IsNullOrEmpty(tx_bo_PodmienKonta2.Text.Trim) OrElse Not tx_bo_PodmienKonta2.Text.Trim.Contains("-") Then tipshowtbc3(tx_bo_PodmienKonta2, "Brak konta lub nieprawidłowy format. Zobacz info", True) : Exit Sub
        End If

        bzm = st_label.Text
        ' The year ids are read from the data tables at the combo's selected index, so each
        ' table's row order must match its combo's items. A DBNull leaves the id at 0.
        If Not IsDBNull(DTBoSrcLata.Rows(cmb_bo_RewSrcRok.SelectedIndex).Item("robr_id")) Then dlojLeft = DTBoSrcLata.Rows(cmb_bo_RewSrcRok.SelectedIndex).Item("robr_id")
        If Not IsDBNull(DTBoDstLata.Rows(cmb_bo_RewDstRok.SelectedIndex).Item("robr_id")) Then dLojRight = DTBoDstLata.Rows(cmb_bo_RewDstRok.SelectedIndex).Item("robr_id")
        If dLojRight = -1 Or dlojLeft = -1 Then tipshowtbc3(bt_bo_przenies, "Problem z wybranymi latami obotowymi", True) : Exit Sub

        ' Source and destination databases are identified by the pd_licEmail value of the selected
        ' row, and that value is used as the database name in the query.
        sPodmiotSrc = CStr(podmioty.Rows(cmb_bo_RewSrc.SelectedIndex).Item("pd_licEmail"))
        sPodmiotDst = podmioty.Rows(cmb_bo_RewDst.SelectedIndex).Item("pd_licEmail")

        st_label.Text = "Wyliczam konta...."
        MainStatusStrip.Refresh()
        Application.DoEvents()
        Try
            ' A separate connection to the source is opened just for this preview, so it does not
            ' touch the form's main connection or transaction.
            myconn2 = NewSqlConn(sPodmiotSrc, -1)
            If myconn2.State <> System.Data.ConnectionState.Open Then myconn2.Open()

            ' REPLACE substitutes every occurrence of the old pattern. For example, "200-01" with
            ' "200-" changed to "201-01-" becomes "201-01-01".
            mysql = "Select P.dko_Konto As [Konto Stare], REPLACE (P.dko_Konto," & str2sqlQuot(tx_bo_PodmienKonta1.Text.Trim, False) & "," & str2sqlQuot(tx_bo_PodmienKonta2.Text.Trim, False) & ") As [Konto Nowe], " & NewLine(1)
            ' The row is marked as missing a new account when the substituted number is not a leaf
            ' account in the destination's chart for the selected destination year.
            mysql = mysql & "CASE When REPLACE (P.dko_Konto," & str2sqlQuot(tx_bo_PodmienKonta1.Text.Trim, False) & "," & str2sqlQuot(tx_bo_PodmienKonta2.Text.Trim, False) & ") Not In (Select KO.ko_Nr FROM [" & sPodmiotDst & "].dbo.pk_PlanKont KO WHERE KO.ko_IdRokuObrotowego=" & dLojRight.ToString & " And KO.ko_JestLisciem=1) Then 'BRAK NOWEGO KONTA' ELSE 'OK' END AS [Status Podmiany], " & NewLine(1)
            mysql = mysql & "K.ko_Nazwa as Nazwa, P.dko_KwotaWn as Wn, P.dko_KwotaMa as Ma " & NewLine(1)
            ' Only positions of the source year with status 5 are listed, and the account name
            ' comes from the source chart of that same year.
            mysql = mysql & "FROM [" & sPodmiotSrc & "].dbo.dkr_Pozycja P LEFT JOIN [" & sPodmiotSrc & "].dbo.pk_PlanKont K ON (dko_Konto=ko_Nr AND ko_IdRokuObrotowego=" & dlojLeft.ToString & ")  WHERE dko_IdRoku=" & dlojLeft.ToString & " AND dko_Status=5 " & NewLine(1)
            ' With a range from 200 to 200, BETWEEN matches only "200". The two LIKE prefixes add
            ' analytic accounts such as "200-01" that lie outside the plain string range.
            mysql = mysql & "AND (P.dko_Konto BETWEEN " & str2sqlQuot(tx_bo_kontoOd.Text.Trim, False) & " AND " & str2sqlQuot(tx_bo_kontoDo.Text.Trim, False) & " OR P.dko_Konto LIKE " & str2sqlQuot(tx_bo_kontoOd.Text.Trim + "%", False) & " OR P.dko_Konto LIKE " & str2sqlQuot(tx_bo_kontoDo.Text.Trim + "%", False) & ")"
            ' The closing parenthesis above separates the condition from ORDER BY, so no space is
            ' needed here.
            mysql = mysql & "ORDER BY [Konto Stare]" & NewLine(1)
            Me.Cursor = Cursors.WaitCursor
            ' The wait cursor and the earlier status text are restored right after the query,
            ' whether it succeeded or not.
            bRew = sql_Select(myconn2, True, DTlok, mysql, "Błąd sprawdzania wyniku podmiany kont", Nothing, 1500, Nothing)
            Me.Cursor = Cursors.Default
            st_label.Text = bzm
            MainStatusStrip.Refresh()
            Application.DoEvents()

            Try
                ' The connection is released before the dialog opens, so it is not held while the
                ' user reads the result. ClearAllPools then empties every connection pool in the
                ' process, not just this one.
                If Not myconn2 Is Nothing Then myconn2.Close()
                If Not myconn2 Is Nothing Then myconn2.Dispose()
            Catch ex As Exception
            End Try
            System.Data.SqlClient.SqlConnection.ClearAllPools()

            If bRew Then
                With fm_grid_zoom
                    ' The column names below must match the aliases in the query. Each FillWeight
                    ' sets the share of the grid width that a column takes.
                    .grid_log_zoom.DataSource = DTlok
                    .WielkoscOkna = FormWindowState.Normal
                    .grid_log_zoom.Columns("Konto Stare").FillWeight = 70
                    .grid_log_zoom.Columns("Konto Nowe").FillWeight = 70
                    .grid_log_zoom.Columns("Status Podmiany").FillWeight = 90
                    .grid_log_zoom.Columns("Status Podmiany").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    .grid_log_zoom.Columns("Nazwa").FillWeight = 150
                    .grid_log_zoom.Columns("Ma").FillWeight = 60
                    .grid_log_zoom.Columns("Ma").DefaultCellStyle.Format = "###,###,###,###.00"
                    .grid_log_zoom.Columns("Ma").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                    .grid_log_zoom.Columns("WN").DefaultCellStyle.Format = "###,###,###,###.00"
                    .grid_log_zoom.Columns("WN").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    .grid_log_zoom.Columns("WN").FillWeight = 60


                    .Text = "Wynik podmiany kont"
                    ' The dialog is modal. After it closes, the form is closed and disposed.
                    .ShowDialog(Me)
                    .Close()
                    .Dispose()
                End With
            End If
        Catch ex As Exception
            ' The error is reported, and the connection is still released on this path.
            blad("Błąd sprawdzania wyniku podmiany kont", ex, Nothing, Nothing)
            Try
                If Not myconn2 Is Nothing Then myconn2.Close()
                If Not myconn2 Is Nothing Then myconn2.Dispose()
            Catch
            End Try
        End Try

        ' The cursor and the status label are restored again, so they are correct on both the
        ' success path and the error path.
        Cursor = Cursors.Default
        st_label.Text = bzm
    End Sub

    Private Sub ch_bo_KasujRozrachunkiZastane_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ch_bo_KasujRozrachunkiZastane.CheckedChanged
        ' Only switching the option on shows the warning. Switching it off does nothing extra.
        If ch_bo_KasujRozrachunkiZastane.Checked Then pb_bo_kasuj_rozrachunki_Click(Nothing, Nothing)
    End Sub

    Private Sub pb_bo_kasuj_rozrachunki_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pb_bo_kasuj_rozrachunki.Click
        ' The same warning is shown from the button and from the checkbox, because both routes
        ' call this handler.
        blad("UWAGA !!!" & NewLine(1) & "Włączenie kasowania jest niezalecane, poniewąż w przypadku gdy w starym podmiocie mamy kilka firm o tym samym NIP, a w nowym podmiocie tylko jedną, to przy przenoszeniu wszyskie zapisy ze starych firm powinny trafić na jedno nowe konto analityczne." & NewLine(1) & vbNewLine & _
        "Przy włączonej opcji Kasuj zastane rozrachunki, każda nowa firma nie będzie dopisywać danych, tylko kasować zastane wcześniej." & vbNewLine & NewLine(1) & _
        "Efektem tego w BO będą zapisy na wspólnym koncie tylko ostatniej firmy, a nie wszystkich.", Nothing, Nothing, Nothing)
    End Sub

    Private Sub pb_bo_zamien_konta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pb_bo_zamien_konta.Click
        ' The same text is shown on demand from the button and each time substitution is switched
        ' on.
        blad("UWAGA !!!" & NewLine(1) & "Podmieniane konta muszą zawierać zawsze znak - np. 200-  aby uniknąć niejasności jakie konto podmienić. Zalecane jest aby sprawdzić efekty wprowadzonych podmian Klikając >Pokaż podmienione konta<" & vbNewLine & _
       NewLine(1) & "Jeśli do podmiany jest więcej kont należy przenieosić partiami tylko zakres kont, który podmieniamy i dla tego zakresu sprecyzować podmianę" & NewLine(1) & "" & vbNewLine & _
       "Przykład:" & NewLine(1) & "Zakres kont: Od 200 do 200, Podmiana: 200- na 201-01-" & vbNewLine & "Zakres kont: Od 210 do 210, Podmiana: 210- na 202-01-", Nothing, Nothing, Nothing)
    End Sub


End Class
