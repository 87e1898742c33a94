' Handles logging in to a SQL server and then rebuilds the form's subject pickers, grids and role
' table from the shared tables podmioty, bazy and sqlrole. Button_zaloguj_Click calls
' Button_login, which locks the inputs, loads subjects through podmiot_list, sets bZalogowano and
' bZalogowanoSQL together, and then calls ustaw_pelne_grid. ustaw_pelne_grid first empties every
' control and then refills it according to those flags. UstawGridSQL_JakieBazy and
' UstawGridSQL_JakieBazySkrypt build grid tables from a copy of podmioty, adding rows for
' databases that match no subject. GridPodmioty must run after a grid is bound, and the F8 panel
' ticks rows of DTGridSQL that match a text filter.
Partial Public Class Form1
    Inherits Form

#Region " Funkcje globalne "
    ''' <summary>
    ''' Every column is first made read-only and hidden, and then exactly four are shown again. The
    ''' grid must already be bound, because each named column is looked up and changed directly, and
    ''' a name missing from the bound table has no column to set.
    ''' </summary>
    Private Sub GridPodmioty(ByVal Grid As DataGridView)
        For Each dk As DataGridViewColumn In Grid.Columns
            dk.ReadOnly = True
            dk.Visible = False
        Next
        Application.DoEvents()

        Grid.Columns("Zaznacz").Visible = True
        Grid.Columns("nazwa_podmiotu").Visible = True
        Grid.Columns("adr_NazwaPelna").Visible = True
        Grid.Columns("pd_Wersja").Visible = True

        ' The two fixed-width columns are outside any fill sizing. If the grid fills its width,
        ' the two name columns share the rest in a 100:160 ratio, so 520 spare pixels give 200 and
        ' 320.
        Grid.Columns("pd_Wersja").Resizable = DataGridViewTriState.NotSet
        Grid.Columns("pd_Wersja").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        Grid.Columns("pd_Wersja").Width = 99
        Grid.Columns("pd_Wersja").HeaderText = "Wersja bazy"

        Grid.Columns("Zaznacz").Visible = True
        Grid.Columns("Zaznacz").Resizable = DataGridViewTriState.NotSet
        Grid.Columns("Zaznacz").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        Grid.Columns("Zaznacz").Width = 60
        Grid.Columns("Zaznacz").HeaderText = "Wybierz"

        Grid.Columns("nazwa_podmiotu").FillWeight = 100
        Grid.Columns("nazwa_podmiotu").HeaderText = "Nazwa podmiotu"
        Grid.Columns("adr_NazwaPelna").FillWeight = 160
        Grid.Columns("adr_NazwaPelna").HeaderText = "Pełna nazwa podmiotu"
    End Sub

    ''' <summary>
    ''' Resets every subject-related control to an empty state and only then refills it. A failed
    ''' login therefore leaves nothing from the previous server: database lists are filled when
    ''' bZalogowanoSQL is set, subject lists when bZalogowano is set, and sizes and the role table
    ''' when either is set.
    ''' </summary>
    Private Sub ustaw_pelne_grid()
        Dim i As Int16
        Dim roww As DataRow
        Dim tx As Int16

        ' grid_insmail and grid_aa get their own copies, so ticks made in one grid do not reach
        ' podmioty or the other grid.
        pdm_ins = podmioty.Copy
        pdm_aa = podmioty.Copy

        cmb_pdm1_UsrPasswd.Items.Clear()
        ' These handlers are called with Nothing arguments right after their lists are emptied, so
        ' whatever they derive from the selection is recomputed against the empty list.
        cmb_pdm1_SelectedIndexChanged(Nothing, Nothing)
        cmb_pdm2_list.Items.Clear()
        cmb_pdm3_licSrc.Items.Clear()
        cmb_pdm4_eppExport.Items.Clear()
        cmb_pdm5_TestDane.Items.Clear()
        cmb_pdm6_terminator.Items.Clear()
        cmb_pdm7.Items.Clear()
        cmb_pdm8_skrypty.Items.Clear()
        cmb_pdm9.Items.Clear()
        cmb_pdm10_extProp.Items.Clear()
        cmb_pdm10_SelectedIndexChanged(Nothing, Nothing)
        cmb_pdm11_crx.Items.Clear()
        cmb_pdm11_SelectedIndexChanged(Nothing, Nothing)
        cmb_sm_pdm.Items.Clear()
        cmb_ikt_pdm.Items.Clear()
        cmb_cpy_pdm_src.Items.Clear()
        chl_cpy_pdm_dst.Items.Clear()
        cmb_RokObrotowy.SelectedIndex = -1
        cmb_RokObrotowy.Items.Clear()
        cmb_CpWz_pdm_dst_list.Items.Clear()
        _templateSourceComboBox.Items.Clear()
        cmb_pdm_odksiegowanie.Items.Clear()
        cmb_db_SqlBaza.Items.Clear()
        SqlDatabaseComboBox.Items.Clear()
        cmb_bo_RewSrc.Items.Clear()
        cmb_bo_RewDst.Items.Clear()
        cmb_bo_PK_Rejestr.Items.Clear()
        cmb_bo_RewSrcRok.Items.Clear()
        cmb_bo_RewDstRok.Items.Clear()
        tx_bo_PK_konto.Text = ""


        If Not opc_magazyn_epp_wybor Is Nothing Then opc_magazyn_epp_wybor.Zakoncz()
        cmb_usr.Items.Clear()

        cmb_pdm1_UsrPasswd.SelectedIndex = -1
        cmb_pdm2_list.SelectedIndex = -1
        cmb_pdm2_licDst_txt.Text = ""
        cmb_CpWz_pdm_dst_txt.Text = ""
        cmb_pdm2_lb.Text = "Wybrano: 0"
        cmb_pdm3_licSrc.SelectedIndex = -1
        cmb_pdm4_eppExport.SelectedIndex = -1
        cmb_pdm5_TestDane.SelectedIndex = -1
        cmb_pdm6_terminator.SelectedIndex = -1
        cmb_pdm7.SelectedIndex = -1
        cmb_pdm8_skrypty.SelectedIndex = -1
        cmb_pdm9.SelectedIndex = -1
        cmb_pdm10_extProp.SelectedIndex = -1
        cmb_pdm11_crx.SelectedIndex = -1
        cmb_sm_pdm.SelectedIndex = -1
        cmb_cpy_pdm_src.SelectedIndex = -1
        chl_cpy_pdm_dst.SelectedIndex = -1
        tx_cpy_pdm_dst.Text = ""
        lb_cpy_pdm_dst_wybr.Text = "Wybrano: 0"
        cmb_ikt_pdm.SelectedIndex = -1
        cmb_CpWz_pdm_dst_list.SelectedIndex = -1
        _templateSourceComboBox.SelectedIndex = -1
        cmb_pdm_odksiegowanie.SelectedIndex = -1
        cmb_db_SqlBaza.SelectedIndex = -1
        SqlDatabaseComboBox.SelectedIndex = -1
        ' These two are set to fixed indexes rather than -1, so cmb_epp_sfera must already hold at
        ' least three items and ReconcileAccountsComboBox at least one, or the assignment throws.
        cmb_epp_sfera.SelectedIndex = 2
        cmb_bo_RewSrc.SelectedIndex = -1
        cmb_bo_RewDst.SelectedIndex = -1
        cmb_bo_PK_Rejestr.SelectedIndex = -1
        cmb_bo_RewSrcRok.SelectedIndex = -1
        cmb_bo_RewDstRok.SelectedIndex = -1
        ReconcileAccountsComboBox.SelectedIndex = 0

        tx_ExtProp_wer.Text = ""
        tx_ExtProp_nwer.Text = ""
        tx_ExtProp_Nazwa.Text = ""
        tx_ExtProp_Baza.Text = ""
        lb_ExtProp_navireo.Visible = False
        tx_ExtProp_nwer.Enabled = True

        tx_usrszef.Text = ""

        ' The grid is unbound before sqlroledbusr is rebuilt, and only the database-name column is
        ' recreated, so no stale role columns stay visible when the role block below is skipped.
        grid_db_roles.DataSource = Nothing
        sqlroledbusr.Clear()
        sqlroledbusr.Columns.Clear()
        sqlroledbusr.Rows.Clear()
        sqlroledbusr.Columns.Add("Nazwa Bazy", Type.GetType("System.String"))

        lb_db_Status.Text = "Status bazy:"
        lb_db_RozmiarBazy.Text = "Rozmiar bazy:"
        lb_db_AutoClose.Text = "Autoclose:"
        lb_db_RecoveryModel.Text = "Recovery model:"
        lb_db_CompLevel.Text = "Comp.Level:"

        p1_sgt.Text = "" : p1_kdr.Text = "" : p1_ksg.Text = "" : p1_wer.Text = "" : p1_crm.Text = ""
        p2_Sgt.Text = "" : p2_kdr.Text = "" : p2_ksg.Text = "" : p2_wer.Text = "" : p2_crm.Text = ""
        p2_Sgt.BackColor = Color.WhiteSmoke : p2_kdr.BackColor = Color.WhiteSmoke : p2_ksg.BackColor = Color.WhiteSmoke : p2_wer.BackColor = Color.WhiteSmoke : p2_crm.BackColor = Color.WhiteSmoke
        p1_sgt.BackColor = Color.WhiteSmoke : p1_kdr.BackColor = Color.WhiteSmoke : p1_ksg.BackColor = Color.WhiteSmoke : p1_wer.BackColor = Color.WhiteSmoke : p1_crm.BackColor = Color.WhiteSmoke

        chl_uprawnienia.Items.Clear()

        ' The first column of each bazy row is the database name. When a database named InsBiuroGT
        ' exists, its entry is added to cmb_pdm1_UsrPasswd before any subject, which shifts that
        ' list's subject indexes one above their podmioty row index.
        If bZalogowanoSQL Then
            bBiuroGTJest = False
            BiuroGTWybrane = False
            For i = 0 To bazy.Rows.Count - 1
                cmb_db_SqlBaza.Items.Add(bazy.Rows(i).Item(0).ToString.Trim)
                SqlDatabaseComboBox.Items.Add(bazy.Rows(i).Item(0).ToString.Trim)
                If bazy.Rows(i).Item(0).ToString.Trim = "InsBiuroGT" Then
                    bBiuroGTJest = True
                    cmb_pdm1_UsrPasswd.Items.Add("Insert Biuro GT")
                End If
            Next
        End If

        If bZalogowano Then

            ' Each grid is bound before GridPodmioty runs because GridPodmioty looks up the bound
            ' columns by name.
            UstawGridSQL_JakieBazy()
            GridPodmioty(grid_sql)
            ' This runs after GridPodmioty so that the header it sets overrides the generic
            ' "Wybierz" label.
            If rb_UK_odlacz.Checked Then grid_sql.Columns("Zaznacz").HeaderText = "Odłącz" Else grid_sql.Columns("Zaznacz").HeaderText = "Usuń"
            UstawGridSQL_JakieBazySkrypt()
            GridPodmioty(grid_sql_wlasne)
            grid_insmail.DataSource = pdm_ins
            GridPodmioty(grid_insmail)
            grid_aa.DataSource = pdm_aa
            GridPodmioty(grid_aa)

            For i = 0 To podmioty.Rows.Count - 1
                roww = podmioty.Rows(i)
                cmb_pdm1_UsrPasswd.Items.Add(roww("nazwa_podmiotu"))
                ' Some lists show the subject name followed by the text from podaj_programy, and
                ' others show the bare name, so their item text differs even though both follow
                ' podmioty row order.
                cmb_pdm2_list.Items.Add((roww("nazwa_podmiotu")) + podaj_programy(roww))
                cmb_cpy_pdm_src.Items.Add((roww("nazwa_podmiotu")) + podaj_programy(roww))
                chl_cpy_pdm_dst.Items.Add((roww("nazwa_podmiotu")) + podaj_programy(roww))
                cmb_pdm3_licSrc.Items.Add((roww("nazwa_podmiotu")) + podaj_programy(roww))
                cmb_pdm4_eppExport.Items.Add(roww("nazwa_podmiotu"))
                cmb_pdm5_TestDane.Items.Add(roww("nazwa_podmiotu"))
                cmb_pdm6_terminator.Items.Add(roww("nazwa_podmiotu"))
                cmb_pdm7.Items.Add(roww("nazwa_podmiotu"))
                cmb_pdm8_skrypty.Items.Add(roww("nazwa_podmiotu"))
                cmb_pdm9.Items.Add(roww("nazwa_podmiotu"))
                cmb_pdm10_extProp.Items.Add(roww("nazwa_podmiotu"))
                cmb_pdm11_crx.Items.Add(roww("nazwa_podmiotu"))
                cmb_sm_pdm.Items.Add(roww("nazwa_podmiotu"))
                cmb_ikt_pdm.Items.Add(roww("nazwa_podmiotu"))
                _templateSourceComboBox.Items.Add(roww("nazwa_podmiotu"))
                cmb_CpWz_pdm_dst_list.Items.Add(roww("nazwa_podmiotu"))
                cmb_pdm_odksiegowanie.Items.Add(roww("nazwa_podmiotu"))

                ' Subjects whose pd_TypKsiegowosci is neither 3 nor 4 get a "---" prefix. For
                ' example, type 3 shows "Firma" and type 1 shows "---Firma".
                cmb_bo_RewSrc.Items.Add(If(roww("pd_TypKsiegowosci") = 3 Or roww("pd_TypKsiegowosci") = 4, "", "---") + roww("nazwa_podmiotu"))
                cmb_bo_RewDst.Items.Add(If(roww("pd_TypKsiegowosci") = 3 Or roww("pd_TypKsiegowosci") = 4, "", "---") + roww("nazwa_podmiotu"))
            Next


            ' The command entries are appended after the subjects, so indexes 0 to n-1 still match
            ' podmioty rows and the commands take the indexes from n onward.
            chl_cpy_pdm_dst.Items.Add("(+++Zaznacz wszystko+++)")
            chl_cpy_pdm_dst.Items.Add("(---Odznacz wszystko---)")
            chl_cpy_pdm_dst.Items.Add("(Zaznacz Rachmistrz")
            chl_cpy_pdm_dst.Items.Add("(Zaznacz Rewizor)")
            chl_cpy_pdm_dst.Items.Add("(Zaznacz Gratyfikant)")

            cmb_pdm2_list.Items.Add("(+++Zaznacz wszystko+++)")
            cmb_pdm2_list.Items.Add("(---Odznacz wszystko---)")
            cmb_pdm2_list.Items.Add("(Zaznacz Subiekt)")
            cmb_pdm2_list.Items.Add("(Zaznacz Rachmistrz)")
            cmb_pdm2_list.Items.Add("(Zaznacz Rewizor)")
            cmb_pdm2_list.Items.Add("(Zaznacz Gratyfikant)")
            cmb_pdm2_list.Items.Add("(Zaznacz Gestor)")

            cmb_CpWz_pdm_dst_list.Items.Add("(+++Zaznacz wszystko+++)")
            cmb_CpWz_pdm_dst_list.Items.Add("(---Odznacz wszystko---)")
        Else
            ' On failure the bound tables are emptied and the grids unbound, so no rows from an
            ' earlier login remain visible.
            DTGridSQL.Rows.Clear() : SubjectScripts.Rows.Clear()
            pdm_ins.Rows.Clear() : pdm_aa.Rows.Clear()
            grid_aa.DataSource = Nothing : grid_insmail.DataSource = Nothing
            grid_sql_wlasne.DataSource = Nothing : grid_sql.DataSource = Nothing
        End If


        If bZalogowanoSQL Or bZalogowano Then
            ' The height allows 16 pixels per item, capped at 200, and is computed from
            ' cmb_pdm2_list alone before being applied to all three lists. For example, 5 subjects
            ' plus 7 commands give 192, while 10 plus 7 give 272, which is capped to 200.
            tx = cmb_pdm2_list.Items.Count * 16
            If tx > 200 Then tx = 200
            cmb_pdm2_list.Size = New Size(cmb_pdm2_licDst_txt.Width + cmb_pdm2_image.Width, tx)
            chl_cpy_pdm_dst.Size = New Size(tx_cpy_pdm_dst.Width + pb_cpy_pdm_dst.Width, tx)
            cmb_CpWz_pdm_dst_list.Size = New Size(269, tx)

            ' The columns are rebuilt as the database name, then one Boolean per sqlrole row in
            ' order, then UserName. The descriptions must stay distinct after "Administrators" is
            ' shortened, because a DataTable rejects duplicate column names.
            sqlroledbusr.Clear()
            sqlroledbusr.Columns.Clear()
            sqlroledbusr.Rows.Clear()
            sqlroledbusr.Columns.Add("Nazwa Bazy", Type.GetType("System.String"))
            For i = 0 To sqlrole.Rows.Count - 1
                sqlroledbusr.Columns.Add(sqlrole.Rows(i)("Description").ToString.Replace("Administrators", "Admin."), Type.GetType("System.Boolean"))
            Next
            sqlroledbusr.Columns.Add("UserName", Type.GetType("System.String"))

            grid_db_roles.DataSource = sqlroledbusr
            grid_db_roles.Columns("Nazwa Bazy").FillWeight = 150
            grid_db_roles.Columns("UserName").FillWeight = 100

            Dim trn As String
            ' The same replacement is applied here to find the column the grid generated for each
            ' role. chl_uprawnienia receives the labels in the same order, so its item i
            ' corresponds to sqlrole row i.
            For i = 0 To sqlrole.Rows.Count - 1
                trn = sqlrole.Rows(i)("Description").ToString.Replace("Administrators", "Admin.")
                grid_db_roles.Columns(trn).Resizable = DataGridViewTriState.NotSet
                grid_db_roles.Columns(trn).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                grid_db_roles.Columns(trn).Width = 60

                chl_uprawnienia.Items.Add(trn, False)
            Next
        End If

    End Sub


#End Region

#Region " Zakładka logowanie do serwerów SQL i lokalizacji plików "

    ''' <summary>
    ''' Ignored while another operation runs. Connection pools are cleared both before and after the
    ''' login, so the attempt opens fresh connections and leaves none pooled afterwards.
    ''' </summary>
    Private Sub Button_zaloguj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_zaloguj.Click
        If WTrakcieOperacji Then Exit Sub
        SqlClient.SqlConnection.ClearAllPools()
        BatchModeCheckBox.Checked = False
        DVgrid_log.DataSource = Nothing : DVgrid_log.Columns.Clear()
        Button_login()
        SqlClient.SqlConnection.ClearAllPools()
    End Sub

    ''' <summary>
    ''' Under Windows authentication the fixed user "winauth" is passed instead of a login.
    ''' Validation requires a server, and also a login when SQL authentication is chosen, but the
    ''' password may be empty.
    ''' </summary>
    Private Sub Button_login()
        Dim usr As String = "winauth"

        If tx_SqlSrv.Text.Trim.Length < 1 Or (tx_SqlLogin.Text.Trim.Length < 1 And Not sqlwin) Then
            TipShowUni(Bt_zaloguj, ToolTip1, "Uzupełnij dane do logowania", True, 1.5D)
            Exit Sub
        End If

        ' The tabs and login inputs are disabled for the duration of the load, and DoEvents
        ' repaints them before the blocking call below.
        tbc.Enabled = False
        Bt_zaloguj.Enabled = False
        tx_SqlLogin.Enabled = False
        tx_SqlPasswd.Enabled = False
        tx_SqlSrv.Enabled = False
        ch_sqlauth.Enabled = False
        Application.DoEvents()
        Cursor = Cursors.WaitCursor

        If Not sqlwin Then usr = tx_SqlLogin.Text.Trim

        podmioty.Clear()
        ' podmiot_list sets both login flags at once. On failure podmioty is cleared again, so no
        ' rows remain from the attempt.
        If podmiot_list(True, tx_SqlSrv.Text.Trim, usr, tx_SqlPasswd.Text.Trim) Then
            bZalogowanoSQL = True : bZalogowano = True
        Else
            podmioty.Clear() : bZalogowano = False : bZalogowanoSQL = False
        End If

        ' Runs on both success and failure, so a failed login empties every picker and grid.
        ustaw_pelne_grid()

        cmb_cpy_pdm_src_SelectedIndexChanged(Nothing, Nothing)

        ProgressBar.Visible = False : ProgressBar.Value = 100 : Update()
        Cursor = Cursors.Default

        sqlwerbottom.Text = ""
        SqlClient.SqlConnection.ClearAllPools()

        tbc.Enabled = True
        Bt_zaloguj.Enabled = True
        ' The login and password boxes are re-enabled only under SQL authentication, which matches
        ' sqlauth_CheckedChanged.
        tx_SqlLogin.Enabled = Not ch_sqlauth.Checked
        tx_SqlPasswd.Enabled = Not ch_sqlauth.Checked
        tx_SqlSrv.Enabled = True
        ch_sqlauth.Enabled = True
        Application.DoEvents()
    End Sub

    Private Sub sqlauth_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ch_sqlauth.CheckedChanged
        tx_SqlLogin.Enabled = Not ch_sqlauth.Checked
        tx_SqlPasswd.Enabled = Not ch_sqlauth.Checked
        ' sqlwin mirrors the checkbox, and Button_login reads it to decide whether to validate and
        ' send the typed login.
        sqlwin = ch_sqlauth.Checked
        pic_SqlPasswordShow.Visible = Not ch_sqlauth.Checked
    End Sub
#End Region

#Region " Zakładka Usuwanie kopii z SQL "

    ''' <summary>
    ''' Toggles the F8 filter panel. Closing it goes through the panel's close handler, so the
    ''' filter text is cleared and focus returns to grid_sql.
    ''' </summary>
    Private Sub ZaznaczWybraneToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZaznaczWybraneToolStripMenuItem.Click

        If pnl_UsunKopieF8.Visible Then
            bt_grid_sql_F8_zamknij_Click(Nothing, Nothing)
        Else
            pnl_UsunKopieF8.Visible = True
            pnl_UsunKopieF8.Enabled = True
            tx_UK_sql_F8_filtr.Focus()
        End If

    End Sub

    Private Sub ZaznaczAutomatemToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZaznaczAutomatemToolStripMenuItem.Click
        bt_UK_Zaznacz_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Matches case-insensitively as a substring against the email, name and full name. An empty
    ''' filter matches every row, because any string contains the empty string. Rows are only ever
    ''' ticked, never unticked, and the tip reports whether at least one row matched.
    ''' </summary>
    Private Sub bt_grid_sql_F8_wybierz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_UK_sql_F8_wybierz.Click
        Dim ok As Boolean = False
        Dim tx As String
        tx = tx_UK_sql_F8_filtr.Text.Trim.ToUpper
        For Each dk As DataRow In DTGridSQL.Rows
            If dk("pd_licEmail").ToString.ToUpper.Contains(tx) Or
                dk("Nazwa_Podmiotu").ToString.ToUpper.Contains(tx) Or
                dk("adr_NazwaPelna").ToString.ToUpper.Contains(tx) Then
                dk("Zaznacz") = 1
                ok = True
            End If
        Next
        tipshowtbc(tx_UK_sql_F8_filtr, If(ok, "Zaznaczono", "Nie znaleziono"), True)
    End Sub

    Private Sub bt_grid_sql_F8_zamknij_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_UK_sql_F8_zamknij.Click
        tx_UK_sql_F8_filtr.Text = ""
        pnl_UsunKopieF8.Visible = False
        pnl_UsunKopieF8.Enabled = False
        grid_sql.Focus()
    End Sub

    Private Sub tx_grid_sql_F8_filtr_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tx_UK_sql_F8_filtr.KeyDown
        ' The two checks are independent: Escape and F8 close the panel, and Enter applies the
        ' filter.
        If e.KeyCode = Keys.Escape Or e.KeyCode = Keys.F8 Then
            bt_grid_sql_F8_zamknij_Click(Nothing, Nothing)
        End If
        If e.KeyCode = Keys.Enter Then
            bt_grid_sql_F8_wybierz_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' DTGridSQL is replaced by a fresh copy of podmioty. When all databases are requested, a row
    ''' is added for every database except master, tempdb, msdb and model and except any whose name
    ''' equals some subject's pd_licEmail. For example, with bazy {master, Firma1, Extra} and one
    ''' subject whose pd_licEmail is Firma1, only Extra is added. String.Compare here is
    ''' case-sensitive.
    ''' </summary>
    Private Sub UstawGridSQL_JakieBazy()
        Dim ok As Boolean
        Dim roww As DataRow
        DTGridSQL.Rows.Clear()
        DTGridSQL = podmioty.Copy
        If chl_UK_WszystkieBazy.Checked Then
            For Each dk As DataRow In bazy.Rows
                ok = True
                If String.Compare(dk("name"), "master") = 0 Then Continue For
                If String.Compare(dk("name"), "tempdb") = 0 Then Continue For
                If String.Compare(dk("name"), "msdb") = 0 Then Continue For
                If String.Compare(dk("name"), "model") = 0 Then Continue For
                For Each dk2 As DataRow In podmioty.Rows
                    If String.Compare(dk2("pd_licEmail"), dk("Name")) = 0 Then
                        ok = False
                        Exit For
                    End If
                Next
                If ok Then
                    roww = DTGridSQL.NewRow
                    roww("pd_licEmail") = dk("Name")
                    roww("Zaznacz") = False
                    roww("Nazwa_Podmiotu") = dk("Name")
                    roww("adr_Nazwa") = ""
                    roww("adr_NazwaPelna") = ""
                    roww("pd_Wersja") = ""
                    DTGridSQL.Rows.Add(roww)
                End If
            Next
        End If
        grid_sql.DataSource = DTGridSQL
        ' The count covers subjects plus added databases, since it is taken after the rows are
        ' appended.
        lb_UK_ilBaz.Text = "Ilość baz: " & DTGridSQL.Rows.Count.ToString
        lb_UK_ilBaz.Visible = True
    End Sub

    ''' <summary>
    ''' Follows the same rules as UstawGridSQL_JakieBazy but skips only tempdb, msdb and model, so
    ''' master is listed. It depends on ch_skrypt_WszystkieBazy and feeds grid_sql_wlasne without a
    ''' count label.
    ''' </summary>
    Private Sub UstawGridSQL_JakieBazySkrypt()
        Dim ok As Boolean
        Dim roww As DataRow
        SubjectScripts.Rows.Clear()
        SubjectScripts = podmioty.Copy
        If ch_skrypt_WszystkieBazy.Checked Then
            For Each dk As DataRow In bazy.Rows
                ok = True
                If String.Compare(dk("name"), "tempdb") = 0 Then Continue For
                If String.Compare(dk("name"), "msdb") = 0 Then Continue For
                If String.Compare(dk("name"), "model") = 0 Then Continue For
                For Each dk2 As DataRow In podmioty.Rows
                    If String.Compare(dk2("pd_licEmail"), dk("Name")) = 0 Then
                        ok = False
                        Exit For
                    End If
                Next
                If ok Then
                    roww = SubjectScripts.NewRow
                    roww("pd_licEmail") = dk("Name")
                    roww("Zaznacz") = False
                    roww("Nazwa_Podmiotu") = dk("Name")
                    roww("adr_Nazwa") = ""
                    roww("adr_NazwaPelna") = ""
                    roww("pd_Wersja") = ""
                    SubjectScripts.Rows.Add(roww)
                End If
            Next
        End If
        grid_sql_wlasne.DataSource = SubjectScripts
    End Sub

    ''' <summary>
    ''' Without bWersjaPlus, ticking shows a tip and unticks the box again. That untick re-raises
    ''' this event with Checked False and passes through without change. With bWersjaPlus, both
    ''' ticking and unticking rebuild grid_sql.
    ''' </summary>
    Private Sub chl_UsunKopie_WszystkieBazy_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chl_UK_WszystkieBazy.CheckedChanged
        If Not bWersjaPlus Then
            If chl_UK_WszystkieBazy.Checked Then
                TipShowUni(chl_UK_WszystkieBazy, ToolTip1, "Opcja wymaga CynoZa PLUS", True, 1.5D)
                chl_UK_WszystkieBazy.Checked = False
                Exit Sub
            End If
        Else
            UstawGridSQL_JakieBazy()
        End If
    End Sub

#End Region

End Class
