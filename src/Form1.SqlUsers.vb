' Manages SQL Server logins and their per-database user mappings, and lists the sessions connected
' to a chosen company database. Each handler checks the login flag and the combo selections, then
' opens a fresh master connection through NewSqlConn. It then runs DDL or role procedures, inside
' a transaction when there is more than one command, and afterwards reloads the shared tables with
' load_users and clears sqlroledbusr. The login name is always read from DTsqlUsers at
' SqlUserComboBox.SelectedIndex, so the code relies on the combo and that table sharing one order.
' Role checkboxes are positional: item i of chl_uprawnienia matches row i of sqlrole.
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports InsERT
Imports System.Xml.Serialization
Imports CynoZa.Wspolne24
Imports CynoZa.Wspolne_RALSAZA
Imports System.ComponentModel


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Drops every database user listed in sqlroledbusr and then the login itself, all on one
    ''' connection and one transaction. A failed mapping drop is reported but does not stop the
    ''' loop. A failed login drop rolls everything back, including mapping drops that already
    ''' succeeded. The user list is reloaded whatever the outcome.
    ''' </summary>
    Private Sub bt_usunUsr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_usunusr.Click
        Dim SqlCmd As New SqlClient.SqlCommand
        Dim str As String = ""
        Dim drUser As DataRow
        Dim tranSql As SqlClient.SqlTransaction = Nothing
        Dim wynik As Boolean
        Dim myconnsql As SqlConnection
        ' wynik gates each later phase. It turns False when connection or transaction setup fails,
        ' or when the login drop fails, which skips the remaining phases and the success tip.
        wynik = True
        If Not bZalogowanoSQL Then
            tipshowtbc(bt_usunusr, "Nie zalogowano" + Wspolne_RALSAZA.NewLine(1) + "do SQLa", True)
            Exit Sub
        End If
        If SqlUserComboBox.SelectedIndex < 0 Then
            tipshowtbc(bt_usunusr, "Nie wybrany użytkownik", True)
            Exit Sub
        End If

        If CynoZa.JR.Utils.GUI.Forms.FlexibleMessageBox.Show("Usuwanie użytkownika/grupy: " + SqlUserComboBox.Text + _
            "<cr><cr>Usuwane będą jednocześnie wszystkie<cr>mapowania użytkownika w bazach danych.<cr><cr>" + _
            "<c><b>Czy na pewno usunąć użytkownika ?</b>", "Pytanie", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then Exit Sub

        myconnsql = NewSqlConn("master", -1)
        Try
            If myconnsql.State <> ConnectionState.Open Then myconnsql.Open()
            SqlCmd.Connection = myconnsql
            SqlCmd.CommandTimeout = 60
            SqlCmd.CommandType = CommandType.Text
            tranSql = myconnsql.BeginTransaction
            SqlCmd.Transaction = tranSql
        Catch ex As Exception
            ' tranSql is still Nothing if Open or BeginTransaction threw before the assignment,
            ' hence the check before rolling back.
            If tranSql IsNot Nothing Then tranSql.Rollback()
            blad("~Błąd usuwania użytkownika SQL. " + ex.Message, Nothing, Nothing, Nothing)
            wynik = False
        End Try

        If wynik Then
            ' Each row is one database the selected login is mapped to, holding the database name
            ' and the database user name, which can differ from the login. USE switches the
            ' connection's current database, so the DROP USER that follows acts in that database.
            For Each drUser In sqlroledbusr.Rows
                Try
                    str = drUser("Nazwa Bazy")
                    ' Closing brackets are doubled so the name stays one quoted identifier, e.g.
                    ' a]b becomes [a]]b].
                    SqlCmd.CommandText = "USE [" + str.Replace("]", "]]") + "]"
                    SqlCmd.ExecuteNonQuery()
                    SqlCmd.CommandText = "DROP USER [" + drUser("UserName").ToString.Replace("]", "]]") + "]"
                    SqlCmd.ExecuteNonQuery()
                Catch ex As Exception
                    blad("~Błąd usuwania mapowania do bazy użytkownika SQL." + NewLine(1) _
                                   + "Baza: " + str + NewLine(1) _
                                   + ex.Message, Nothing, Nothing, Nothing)
                End Try
            Next
        End If

        If wynik Then
            Try
                ' The connection is still in the last database the loop used, and DROP LOGIN is a
                ' server-level statement, so the batch returns to master first.
                SqlCmd.CommandText = "USE [master]"
                SqlCmd.ExecuteNonQuery()
                ' The login name comes from the DTsqlUsers row at the combo index, not from the
                ' combo text.
                SqlCmd.CommandText = "DROP LOGIN [" + DTsqlUsers.Rows(SqlUserComboBox.SelectedIndex).Item("Name").ToString.Replace("]", "]]") + "]"
                SqlCmd.ExecuteNonQuery()
                tranSql.Commit()
            Catch ex As Exception
                tranSql.Rollback()
                blad("~Błąd usuwania użytkownika SQL. " + ex.Message, Nothing, Nothing, Nothing)
                wynik = False
            End Try
        End If

        ' Reloading even after a failure keeps the combo in step with the server. Clearing
        ' sqlroledbusr discards the mappings of the login that was handled.
        load_users(myconnsql)
        sqlroledbusr.Rows.Clear()
        myconnsql.Close()

        If wynik Then
            tipshowtbc(bt_usunusr, "Usunięto...", True)
        End If
    End Sub

    ''' <summary>
    ''' Opens the shared login dialog in add mode, giving it a new detached row built from
    ''' DTsqlUsers' schema and the open master connection. The dialog reports success through its
    ''' wynik field, and only then is the list reloaded.
    ''' </summary>
    Private Sub bt_dodajusr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_dodajusr.Click
        Dim wynik As Boolean
        Dim myconnsql As SqlConnection
        Dim str As String

        If Not bZalogowanoSQL Then
            tipshowtbc(bt_dodajusr, "Nie zalogowano do SQLa", True)
            Exit Sub
        End If
        myconnsql = NewSqlConn("master", -1)
        Try
            If myconnsql.State <> ConnectionState.Open Then myconnsql.Open()
        Catch ex As Exception
            tipshowtbc(bt_dodajusr, "Błąd otwarcia połączenia", True)
            Exit Sub
        End Try

        ' NewRow needs the table's columns, so a table that was never filled by load_users leaves
        ' nothing to build the new row from.
        If DTsqlUsers Is Nothing OrElse DTsqlUsers.Columns.Count < 1 Then
            tipshowtbc(bt_dodajusr, "Nie odczytano użytkowników SQLa", True)
            myconnsql.Close()
            myconnsql.Dispose()
            Exit Sub
        End If
        ' The same dialog class serves the password-change handler, which sets ZmianaHasla True.
        ' Here it is False.
        Dim sqlusr As New dodajSqlUsr With {.ZmianaHasla = False, .RwUser = DTsqlUsers.NewRow, .myconn = myconnsql}
        ' The load routine is called directly, after RwUser and myconn have been set and before
        ' the dialog is shown.
        sqlusr.dodajSqlUsr_Load()
        sqlusr.tx_login.Focus()
        sqlusr.ShowDialog()
        wynik = sqlusr.wynik
        sqlusr.Close()
        sqlusr.Dispose()

        If wynik Then
            ' load_users rebuilds the combo, so the current text is saved and restored afterwards
            ' to reselect the same login when it still exists.
            str = SqlUserComboBox.Text
            load_users(myconnsql)
            sqlroledbusr.Rows.Clear()

            SqlUserComboBox.Text = str
            tipshowtbc(bt_dodajusr, "Zrobione.....", True)
        End If
        myconnsql.Close()
    End Sub

    ''' <summary>
    ''' Reuses the add dialog for an existing login. The login box is read-only, the authentication
    ''' type is locked, and the policy, expiration and disabled flags are copied from the selected
    ''' DTsqlUsers row.
    ''' </summary>
    Private Sub bt_haslozmiana_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_haslozmiana.Click
        Dim wynik As Boolean
        Dim myconnsql As SqlConnection
        Dim WSauth As Short
        Dim str As String
        Dim hasSQLusers As dodajSqlUsr

        If Not bZalogowanoSQL Then
            tipshowtbc(bt_haslozmiana, "Nie zalogowano" + Wspolne_RALSAZA.NewLine(1) + "do SQLa", True)
            Exit Sub
        End If
        If SqlUserComboBox.SelectedIndex < 0 Then
            tipshowtbc(bt_haslozmiana, "Nie wybrany użytkownik", True)
            Exit Sub
        End If

        myconnsql = NewSqlConn("master", -1)
        ' A negative result is treated as a read failure. Below, a positive result selects the
        ' Windows radio and zero selects the SQL radio.
        WSauth = spr_user_rodzaj(myconnsql, DTsqlUsers.Rows(SqlUserComboBox.SelectedIndex).Item("Name").ToString.Trim)
        If WSauth < 0 Then
            tipshowtbc(bt_haslozmiana, "Błąd odczytu", True)
            myconnsql.Close()
            myconnsql.Dispose()
            Exit Sub
        End If
        hasSQLusers = New dodajSqlUsr With {.RwUser = DTsqlUsers.Rows(SqlUserComboBox.SelectedIndex)}
        hasSQLusers.tx_login.Text = SqlUserComboBox.Text.Trim
        hasSQLusers.tx_login.ReadOnly = True
        hasSQLusers.tx_haslo.Focus()
        hasSQLusers.gr_role.Visible = True

        ' A DBNull flag is taken as False so the Boolean property and checkbox always get a value.
        ' The same applies to the policy flag below.
        If IsDBNull(DTsqlUsers.Rows(SqlUserComboBox.SelectedIndex).Item("PasswordExpirationEnabled")) Then
            hasSQLusers.PasswordExpiration = False
        Else
            hasSQLusers.PasswordExpiration = DTsqlUsers.Rows(SqlUserComboBox.SelectedIndex).Item("PasswordExpirationEnabled")
        End If
        If IsDBNull(DTsqlUsers.Rows(SqlUserComboBox.SelectedIndex).Item("PasswordPolicyEnforced")) Then
            hasSQLusers.PasswordPolicy = False
        Else
            hasSQLusers.PasswordPolicy = DTsqlUsers.Rows(SqlUserComboBox.SelectedIndex).Item("PasswordPolicyEnforced")
        End If

        ' A DBNull IsDisabled shows the login as enabled. Otherwise the two radios are set as
        ' opposites from the stored value.
        If IsDBNull(DTsqlUsers.Rows(SqlUserComboBox.SelectedIndex).Item("IsDisabled")) Then
            hasSQLusers.rb_stat_disabled.Checked = False
            hasSQLusers.rb_stat_Enabled.Checked = True
        Else
            hasSQLusers.rb_stat_disabled.Checked = DTsqlUsers.Rows(SqlUserComboBox.SelectedIndex).Item("IsDisabled")
            hasSQLusers.rb_stat_Enabled.Checked = Not DTsqlUsers.Rows(SqlUserComboBox.SelectedIndex).Item("IsDisabled")
        End If

        hasSQLusers.ch_EnforcePasswordPolicy.Checked = hasSQLusers.PasswordPolicy
        hasSQLusers.ch_PasswordExpiration.Checked = hasSQLusers.PasswordExpiration
        hasSQLusers.ch_password_next_login.Checked = False
        hasSQLusers.ZmianaHasla = True
        ' Both password boxes receive the same fixed text, so they start out equal.
        hasSQLusers.tx_haslo.Text = "!Zm@en_"
        hasSQLusers.tx_haslo2.Text = "!Zm@en_"
        ' The default database picker and its label are hidden in this mode.
        hasSQLusers.cmb_def_db.Visible = False
        hasSQLusers.lb_def_db.Visible = False
        hasSQLusers.myconn = myconnsql

        If WSauth > 0 Then
            hasSQLusers.rb_windows.Checked = True
            hasSQLusers.SQLUser = False
        Else
            hasSQLusers.rb_sql.Checked = True
            hasSQLusers.SQLUser = True
        End If
        ' Both radios are disabled, so the authentication type cannot be changed here.
        hasSQLusers.rb_sql.Enabled = False
        hasSQLusers.rb_windows.Enabled = False

        hasSQLusers.ShowDialog()
        wynik = hasSQLusers.wynik
        hasSQLusers.Close()
        hasSQLusers.Dispose()

        If wynik Then
            str = SqlUserComboBox.Text
            load_users(myconnsql)
            sqlroledbusr.Rows.Clear()

            SqlUserComboBox.Text = str
            tipshowtbc(bt_haslozmiana, "Zrobione.....", True)
        End If
        myconnsql.Close()
        myconnsql.Dispose()
    End Sub

    Private Sub grid_zoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grid_zoom.Click
        ' Zooming is ignored while WTrakcieOperacji is set.
        If WTrakcieOperacji Then Exit Sub

        grid_zooming(DVgrid_log)
    End Sub

    ''' <summary>
    ''' Wraps the shared query with its own master connection and a wait cursor. Connection pools
    ''' are cleared before and after. A failure of the first clearing is swallowed by the empty
    ''' Catch. Returns Nothing when the query fails.
    ''' </summary>
    Private Function DtKtoPolaczonyBazaGT(ByVal BazaSQL As String, ByVal Grupuj As Boolean, ByVal hostproces As Integer) As DataTable
        Dim ds As DataTable
        Cursor = Cursors.WaitCursor
        Try
            SqlClient.SqlConnection.ClearAllPools()
        Catch ex As Exception
        End Try
        Dim myconn As SqlConnection = NewSqlConn("master", -1)

        ds = DtKtoPolaczonyBazaGTShared(BazaSQL, Grupuj, hostproces, myconn)

        myconn.Close()
        myconn.Dispose()
        SqlClient.SqlConnection.ClearAllPools()
        Cursor = Cursors.Default
        Return ds
    End Function

    ''' <summary>
    ''' Builds one T-SQL batch listing client sessions in database BazaSQL and runs it on the
    ''' caller's open connection. The SELECT runs only when the database exists and contains both
    ''' pd_Sesja and pd_Uzytkownik, otherwise the batch returns no rows. With Grupuj False, SPID is
    ''' added to both the select list and the final GROUP BY, giving one row per server process
    ''' instead of one per client group. A hostproces above zero excludes that client process ID.
    ''' </summary>
    Friend Shared Function DtKtoPolaczonyBazaGTShared(ByVal BazaSQL As String, ByVal Grupuj As Boolean, ByVal hostproces As Integer, ByVal Lmyconn As SqlConnection) As DataTable
        Dim dsin As DataTable
        Dim mass As String
        dsin = New DataTable
        ' The name is quoted three ways: str2sqlQuot for the DB_ID string argument, bracket
        ' doubling for three-part names, and bracket plus quote doubling where the bracketed name
        ' sits inside the object_id string, e.g. O'B]x becomes '[O''B]]x]...'.
        mass = "IF ((DB_ID (" + str2sqlQuot(BazaSQL, False) + ") IS NOT NULL) AND " _
               + "exists (select * from [" + BazaSQL.Replace("]", "]]") + "].dbo.sysobjects where id = object_id('[" + _
               BazaSQL.Replace("]", "]]").Replace("'", "''") + "].[dbo].[pd_Sesja]') and xtype = 'U') AND " _
               + "exists (select * from [" + BazaSQL.Replace("]", "]]") + "].dbo.sysobjects where id = object_id('[" + BazaSQL.Replace("]", "]]").Replace("'", "''") + "].[dbo].[pd_Uzytkownik]') and xtype = 'U'))" + NewLine(1)
        mass = mass + "SELECT LTRIM (RTRIM (ISNULL (ss_hid,hostname))) as 'Nazwa komputera', LTRIM (RTRIM (client_net_address)) as 'Adres IP', LTRIM (RTRIM (program_name)) as 'Nazwa procesu', RTRIM (uz_Nazwisko+' '+uz_Imie) as 'Użytkownik GT', " + NewLine(1)
        mass = mass + SQLQueryGTProgram() + ", " + NewLine(1)
        mass = mass + "min (login_time) as 'Czas zalogowania', max (last_batch) as 'Ostatnia akcja' , RTRIM (loginame) as 'Nazwa logowania NT', count (*) as 'Ilość uruchomionych programów', hostprocess " + _
               If(Grupuj, "", ", SPID ") + NewLine(1)
        mass = mass + "FROM (SELECT MIN (spid) as spid, ss_hid, ss_uid, ss_apid, client_net_address, MIN (login_time) as login_time, MAX (last_batch) as last_batch, LTRIM (RTRIM (hostname)) as hostname, LTRIM (RTRIM (program_name)) as program_name, hostprocess, loginame " + NewLine(1)
        ' A session row attaches only when spid, host id and program name match and it was written
        ' less than 30 seconds before login_time. This keeps an old row for a reused spid from
        ' attaching to a newer process.
        mass = mass + "FROM master.dbo.sysprocesses INNER JOIN sys.dm_exec_connections ON spid=session_id LEFT JOIN [" + BazaSQL.Replace("]", "]]") + "].dbo.pd_sesja ON (spid=ss_spid and LTRIM (RTRIM (program_name))='InsERT GT' and LTRIM (RTRIM (hostname))=LTRIM(RTRIM(ss_hid)) AND DATEDIFF(second, ss_data, login_time)<30) " + NewLine(1)
        ' Besides restricting to this database, processes from one fixed host name that have no
        ' matching session row are left out. Grouping on hostprocess collapses several server
        ' processes of one client.
        mass = mass + "WHERE dbid=db_id(" + str2sqlQuot(BazaSQL, False) + ") " + If(hostproces > 0, "AND hostprocess<>" + hostproces.ToString, "") + " AND NOT (LTRIM(RTRIM(hostname))='HOST01.example' AND ss_uid IS NULL) GROUP BY hostprocess, ss_hid, ss_uid, ss_apid, client_net_address, loginame, LTRIM (RTRIM (hostname)), LTRIM (RTRIM (program_name)) " + NewLine(1)
        ' The HAVING clause drops a group with no session user when the same client process ID
        ' also appears with a matched session user, so one client is not listed twice. The OR
        ' keeps groups with no host id from other programs.
        mass = mass + "HAVING NOT (ISNULL (ss_uid,-1)=-1 and hostprocess IN " + "(SELECT hostprocess FROM master.dbo.sysprocesses LEFT JOIN [" + _
               BazaSQL.Replace("]", "]]") + "].dbo.pd_sesja ON (spid=ss_spid and LTRIM (RTRIM (program_name))='InsERT GT' and LTRIM (RTRIM (hostname))=LTRIM(RTRIM(ss_hid))) " + _
               "WHERE dbid=db_id(" + str2sqlQuot(BazaSQL, False) + ") and ISNULL (ss_uid,-1)>0)) OR " + _
               "(ISNULL (ss_hid,'__!!__')='__!!__' and LTRIM (RTRIM (program_name))<>'InsERT GT')) as tmp " + _
               "LEFT JOIN [" + BazaSQL.Replace("]", "]]") + "].dbo.pd_Uzytkownik ON ss_uid=uz_id " + NewLine(1)
        mass = mass + "GROUP BY LTRIM (RTRIM (ISNULL (ss_hid,hostname))), hostname, ss_apid, LTRIM (RTRIM (client_net_address)), " + _
               "LTRIM (RTRIM([program_name])), RTRIM (loginame), RTRIM (uz_Nazwisko+' '+uz_Imie), hostprocess" + If(Grupuj, "", ", SPID")


        ' On failure sql_Select reports the given message and dsin becomes Nothing, which callers
        ' test before binding.
        If Not sql_Select(Lmyconn, True, dsin, mass, "Błąd wykonania odczytu danych połączeń", Nothing, 1500, Nothing) Then dsin = Nothing
        Return dsin
    End Function

    ''' <summary>
    ''' Needs bZalogowano, not bZalogowanoSQL, plus a selected entity. The database name is read
    ''' from column pd_licEmail of the selected podmioty row and passed with grouping on and no
    ''' process excluded.
    ''' </summary>
    Private Sub bt_kto_polaczony_gt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_kto_polaczony_gt.Click
        If Not bZalogowano Then
            tipshowtbc(bt_kto_polaczony_gt, "Nie zalogowano do SQLa", True)
            Exit Sub
        End If
        If cmb_pdm5_TestDane.SelectedIndex = -1 Then
            tipshowtbc(bt_kto_polaczony_gt, "Nie jest wybrany podmiot", True)
            Exit Sub
        End If
        LicenseCountLabel.Visible = False
        grid_test.DataSource = Nothing
        ' Old data and grid columns are cleared before rebinding so columns from an earlier result
        ' do not linger.
        If Not DTGridTest Is Nothing Then
            DTGridTest.Clear()
            DTGridTest.Rows.Clear()
            DTGridTest.Columns.Clear()
            grid_test.Columns.Clear()
        End If

        DTGridTest = DtKtoPolaczonyBazaGT(podmioty.Rows(cmb_pdm5_TestDane.SelectedIndex)("pd_licEmail"), True, -1)
        If Not DTGridTest Is Nothing Then
            grid_test.DataSource = DTGridTest
            ' hostprocess is returned only for grouping and is hidden from the user.
            grid_test.Columns("hostprocess").Visible = False
            lb_il_wpisow.Visible = True
            lb_il_wpisow.Text = "Ilość wpisów: " + DTGridTest.Rows.Count.ToString
        Else
            lb_il_wpisow.Visible = False
        End If
        tipshowtbc(bt_kto_polaczony_gt, "Wykonane....", True)

    End Sub

    Private Sub bt_grid_zoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_grid_zoom.Click
        grid_zooming(grid_test)
    End Sub

    ''' <summary>
    ''' Shows a zoom form bound to the same DataSource, copying header text, visibility and
    ''' read-only state per column by name. This relies on the zoom grid generating columns with the
    ''' same names. iCol counts how many of the columns iBlad and Wiadomość are present, from 0 to
    ''' 2.
    ''' </summary>
    Private Sub grid_zooming(grid_org As DataGridView)
        Dim fm As New fm_grid_zoom
        Dim col As DataGridViewColumn
        Dim colname As String
        Dim licz As Integer
        licz = 0
        fm.grid_log_zoom.DataSource = grid_org.DataSource
        fm.grid_log_zoom.AllowUserToAddRows = False
        fm.grid_log_zoom.AllowUserToDeleteRows = False

        fm.grid_log_zoom.AllowUserToResizeColumns = True
        fm.grid_log_zoom.AllowUserToResizeRows = False

        For Each col In grid_org.Columns
            colname = col.Name
            fm.grid_log_zoom.Columns(colname).HeaderText = col.HeaderText
            fm.grid_log_zoom.Columns(colname).Visible = col.Visible
            fm.grid_log_zoom.Columns(colname).ReadOnly = col.ReadOnly
            If colname = "iBlad" OrElse colname = "Wiadomość" Then licz = licz + 1
        Next
        fm.iCol = licz

        fm.ShowDialog()
        fm.Close()
        fm.Dispose()
    End Sub

    ''' <summary>
    ''' Applies the checkbox state to the selected database for the selected login. It first creates
    ''' a database user named after the login when no mapping row exists. It then adds or drops role
    ''' membership only for roles whose box differs from the grid. Everything runs in one
    ''' transaction, so a single failed role call undoes all of them.
    ''' </summary>
    Private Sub bt_zmiany_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_zmiany.Click
        Dim SqlCmd As New SqlClient.SqlCommand
        Dim nazwabazy As String
        Dim i, iselect As Integer
        Dim drr As DataGridViewRow
        Dim myconnsql As SqlConnection
        Dim str1 As String
        Dim state As System.Windows.Forms.CheckState
        Dim tranSql As SqlClient.SqlTransaction = Nothing

        If Not bZalogowanoSQL Then
            tipshowtbc(bt_zmiany, "Nie zalogowano" + Wspolne_RALSAZA.NewLine(1) + "do SQLa", True)
            Exit Sub
        End If
        If SqlUserComboBox.SelectedIndex < 0 Then
            tipshowtbc(bt_zmiany, "Nie wybrany użytkownik", True)
            Exit Sub
        End If
        If SqlDatabaseComboBox.SelectedIndex < 0 Then
            tipshowtbc(bt_zmiany, "Nie wybrana" + Wspolne_RALSAZA.NewLine(1) + "baza do zmian", True)
            Exit Sub
        End If
        nazwabazy = SqlDatabaseComboBox.Text
        drr = Nothing
        ' Locates the grid row for the chosen database. The last match wins, and Nothing means the
        ' login is not yet mapped there.
        For i = 0 To grid_db_roles.Rows.Count - 1
            If grid_db_roles.Rows(i).Cells("Nazwa bazy").Value = nazwabazy Then
                drr = grid_db_roles.Rows(i)
            End If
        Next
        Cursor = Cursors.WaitCursor

        myconnsql = NewSqlConn("master", -1)
        Try
            If myconnsql.State <> ConnectionState.Open Then myconnsql.Open()
            SqlCmd.Connection = myconnsql
            SqlCmd.CommandTimeout = 60
            SqlCmd.CommandType = CommandType.Text
            tranSql = myconnsql.BeginTransaction
            SqlCmd.Transaction = tranSql

            SqlCmd.CommandText = "USE [" + nazwabazy.Replace("]", "]]") + "]"
            SqlCmd.ExecuteNonQuery()

            If drr Is Nothing Then
                ' When no mapping exists, the new user takes the login name. Otherwise str1 is the
                ' existing database user name, which is what the role procedures expect.
                SqlCmd.CommandText = "CREATE USER [" + DTsqlUsers.Rows(SqlUserComboBox.SelectedIndex).Item("Name").ToString.Trim.Replace("]", "]]") + "] FOR LOGIN [" + DTsqlUsers.Rows(SqlUserComboBox.SelectedIndex).Item("Name").ToString.Trim.Replace("]", "]]") + "]"
                SqlCmd.ExecuteNonQuery()

                str1 = DTsqlUsers.Rows(SqlUserComboBox.SelectedIndex).Item("Name").ToString.Trim
            Else
                str1 = drr.Cells("UserName").Value.ToString.Trim
            End If

            For i = 0 To sqlrole.Rows.Count - 1
                state = System.Windows.Forms.CheckState.Unchecked
                If Not (drr Is Nothing) Then
                    ' The grid column is found from the role's Description, with "Administrators"
                    ' shortened to "Admin.". A DBNull cell counts as not a member.
                    If Not (IsDBNull(drr.Cells(sqlrole.Rows(i)("Description").ToString.Replace("Administrators", "Admin.")).Value)) Then
                        If (drr.Cells(sqlrole.Rows(i)("Description").ToString.Replace("Administrators", "Admin.")).Value = True) Then
                            state = Windows.Forms.CheckState.Checked
                        End If
                    End If
                End If

                ' Only differences issue a call. Example: the grid shows Checked and the box is
                ' cleared, so sp_droprolemember runs. The grid shows Unchecked and the box is
                ' ticked, so sp_addrolemember runs.
                If Not (chl_uprawnienia.GetItemCheckState(i) = state) Then
                    If state = Windows.Forms.CheckState.Checked Then
                        SqlCmd.CommandText = "EXEC sp_droprolemember N'" + sqlrole.Rows(i).Item("DbFixedRole") + "', N'" + str1.Replace("'", "''") + "'"
                    Else
                        SqlCmd.CommandText = "EXEC sp_addrolemember N'" + sqlrole.Rows(i).Item("DbFixedRole") + "', N'" + str1.Replace("'", "''") + "'"
                    End If
                    SqlCmd.ExecuteNonQuery()
                End If
            Next
            tranSql.Commit()
        Catch ex As Exception
            If tranSql IsNot Nothing Then tranSql.Rollback()
            blad("Błąd zmiany uprawnień mapowania użytkownika SQL. " + ex.Message, Nothing, Nothing, Nothing)
        End Try
        ' load_users rebuilds the combo, so the index is saved and restored. The grid row is then
        ' found again, and setting it as the current cell fires RowEnter, which refreshes the
        ' checkboxes from the reloaded data.
        iselect = SqlUserComboBox.SelectedIndex
        load_users(myconnsql)
        sqlroledbusr.Rows.Clear()
        myconnsql.Close()
        SqlUserComboBox.SelectedIndex = iselect

        drr = Nothing
        For i = 0 To grid_db_roles.Rows.Count - 1
            If grid_db_roles.Rows(i).Cells("Nazwa bazy").Value = nazwabazy Then
                drr = grid_db_roles.Rows(i)
            End If
        Next
        If Not (drr Is Nothing) Then
            grid_db_roles.CurrentCell = drr.Cells("Nazwa bazy")
        End If
        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Handles RowEnter despite its name. It copies the row's database name into the combo and sets
    ''' each role checkbox from the matching grid column, with DBNull or False giving Unchecked.
    ''' </summary>
    Private Sub grid_db_roles_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grid_db_roles.RowEnter
        Dim i As Integer
        SqlDatabaseComboBox.Text = grid_db_roles.Rows(e.RowIndex).Cells("Nazwa bazy").Value.ToString
        For i = 0 To sqlrole.Rows.Count - 1
            ' Column lookup uses the same Description-to-header rule as the save handler, so both
            ' read the same cells.
            If IsDBNull(grid_db_roles.Rows(e.RowIndex).Cells(sqlrole.Rows(i)("Description").ToString.Replace("Administrators", "Admin.")).Value) Then
                chl_uprawnienia.SetItemCheckState(i, System.Windows.Forms.CheckState.Unchecked)
            Else
                If (grid_db_roles.Rows(e.RowIndex).Cells(sqlrole.Rows(i)("Description").ToString.Replace("Administrators", "Admin.")).Value = True) Then
                    chl_uprawnienia.SetItemCheckState(i, System.Windows.Forms.CheckState.Checked)
                Else
                    chl_uprawnienia.SetItemCheckState(i, System.Windows.Forms.CheckState.Unchecked)
                End If
            End If
        Next
        chl_uprawnienia.Refresh()
    End Sub

    ''' <summary>
    ''' Drops the database user of the current grid row after a confirmation prompt, then reloads
    ''' and reselects the login.
    ''' </summary>
    Private Sub bt_usunmapowanie_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_usunmapowanie.Click
        Dim SqlCmd As New SqlClient.SqlCommand
        Dim nazwabazy As String
        Dim iselect As Integer
        Dim myconnsql As SqlConnection
        Dim tranSql As SqlClient.SqlTransaction = Nothing

        If Not bZalogowanoSQL Then
            tipshowtbc(bt_usunmapowanie, "Nie zalogowano" + Wspolne_RALSAZA.NewLine(1) + "do SQLa", True)
            Exit Sub
        End If
        If SqlUserComboBox.SelectedIndex < 0 Then
            tipshowtbc(bt_usunmapowanie, "Nie wybrany użytkownik", True)
            Exit Sub
        End If
        ' A current cell is required because both the database name and the user name are read
        ' from CurrentRow.
        If grid_db_roles.Rows.Count = 0 Or grid_db_roles.CurrentCellAddress.X = -1 Or grid_db_roles.CurrentCellAddress.Y = -1 Then
            tipshowtbc(bt_usunmapowanie, "Nie wybrane" + Wspolne_RALSAZA.NewLine(1) + "mapowanie", True)
            Exit Sub
        End If

        nazwabazy = grid_db_roles.CurrentRow.Cells("Nazwa bazy").Value

        If MsgBox("Usuwanie mapowania użytkownika/grupy: " + SqlUserComboBox.Text + NewLine(1) _
                  + "do bazy: " + nazwabazy + NewLine(1) _
                  + "Czy na pewno usunąć mapowanie ?", vbYesNo + vbDefaultButton2, Reg_Proj) = vbNo Then Exit Sub

        myconnsql = NewSqlConn("master", -1)
        Try
            If myconnsql.State <> ConnectionState.Open Then myconnsql.Open()
            SqlCmd.Connection = myconnsql
            SqlCmd.CommandTimeout = 60
            SqlCmd.CommandType = CommandType.Text
            tranSql = myconnsql.BeginTransaction
            SqlCmd.Transaction = tranSql

            SqlCmd.CommandText = "USE [" + nazwabazy.Replace("]", "]]") + "]"
            SqlCmd.ExecuteNonQuery()
            ' The user name comes from the grid's UserName column, since it can differ from the
            ' login name.
            SqlCmd.CommandText = "DROP USER [" + grid_db_roles.CurrentRow.Cells("UserName").Value.ToString.Replace("]", "]]") + "]"
            SqlCmd.ExecuteNonQuery()
            tranSql.Commit()
        Catch ex As Exception
            If tranSql IsNot Nothing Then tranSql.Rollback()
            blad("~Błąd usuwania mapowania użytkownika SQL. " + ex.Message, Nothing, Nothing, Nothing)
        End Try

        iselect = SqlUserComboBox.SelectedIndex
        load_users(myconnsql)
        sqlroledbusr.Rows.Clear()
        myconnsql.Close()
        SqlUserComboBox.SelectedIndex = iselect
    End Sub

    ''' <summary>
    ''' Any change of database clears every role box. Because RowEnter sets the combo text before
    ''' filling the boxes, this clearing runs first and the grid values are what remain.
    ''' </summary>
    Private Sub cmb_sqlbaza2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SqlDatabaseComboBox.SelectedIndexChanged
        Dim i As Integer

        For i = 0 To sqlrole.Rows.Count - 1
            chl_uprawnienia.SetItemCheckState(i, System.Windows.Forms.CheckState.Unchecked)
        Next

    End Sub
End Class
