''' <summary>
''' Adds a server login (ZmianaHasla False) or changes one (True) on myconn, which must be open on
''' master. Hasło "!Zm@en_" in change mode leaves the password as it is.
''' </summary>
Public Class dodajSqlUsr

    Public ZmianaHasla As Boolean = False
    ''' <summary>
    ''' Row of the login being changed, read only in change mode for the r_* role columns and
    ''' IsDisabled.
    ''' </summary>
    Public RwUser As DataRow
    Public myconn As SqlClient.SqlConnection
    Public wynik As Boolean = False
    Public SQLUser As Boolean = True
    ''' <summary>
    ''' PasswordExpiration and PasswordPolicy hold the login's current settings; SqlLoginu compares
    ''' the check boxes with them to decide whether CHECK_* is altered.
    ''' </summary>
    Public PasswordExpiration As Boolean = False
    Public PasswordPolicy As Boolean = False

    Public Sub dodajSqlUsr_Load()
        Dim dt As New DataTable
        cmb_def_db.Items.Clear()
        If sql_Select(myconn, True, dt, "SELECT name FROM master.sys.databases ORDER BY name", "Błąd odczytu baz SQLa", Nothing, 1500, Nothing) Then
            For Each r As DataRow In dt.Rows
                cmb_def_db.Items.Add(r("name").ToString)
            Next
        End If
        cmb_def_db.SelectedItem = "master"
    End Sub

    Private Sub dodajSqlUsr_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' kol(i) names the RwUser column for server role rola(i), so both arrays must keep the
        ' same order and length.
        Dim kol() As String = {"r_sysadm", "r_dbcreat", "r_bulkadm", "r_procadm", "r_servadm", "r_setupadm", "r_secadm"}
        Dim rola() As String = {"sysadmin", "dbcreator", "bulkadmin", "processadmin", "serveradmin", "setupadmin", "securityadmin"}
        If Not ZmianaHasla Then Exit Sub
        ' Lists each role whose column is 1 and skips DBNull; r_sysadm = 1 and r_secadm = 1 give
        ' "sysadmin, securityadmin".
        lb_role.Text = String.Join(", ", rola.Where(Function(x, i) Not IsDBNull(RwUser(kol(i))) AndAlso RwUser(kol(i)) = 1))
    End Sub

    Private Sub rb_sql_CheckedChanged(sender As Object, e As EventArgs) Handles rb_sql.CheckedChanged
        ' Unchecked means a Windows login, which takes no password or password options, so their
        ' controls are disabled.
        SQLUser = rb_sql.Checked
        tx_haslo.Enabled = SQLUser
        tx_haslo2.Enabled = SQLUser
        ch_EnforcePasswordPolicy.Enabled = SQLUser
        ch_PasswordExpiration.Enabled = SQLUser
        ch_password_next_login.Enabled = SQLUser
    End Sub

    ''' <summary>
    ''' One batch; each statement is built in T-SQL from @login, @haslo and @db with QUOTENAME, as
    ''' CREATE/ALTER LOGIN take no variables. Only what differs from RwUser and the Password*
    ''' fields is altered.
    ''' </summary>
    Friend Function SqlLoginu() As String
        Dim w As String = ""
        Dim s As String = "DECLARE @s nvarchar(max)" & NewLine(1)
        ' Current disabled state; it is False when creating, so a new login gets DISABLE only if
        ' rb_stat_disabled is checked.
        Dim wylaczony As Boolean = ZmianaHasla AndAlso Not IsDBNull(RwUser("IsDisabled")) AndAlso RwUser("IsDisabled")
        If SQLUser AndAlso Not (ZmianaHasla AndAlso tx_haslo.Text = "!Zm@en_") Then
            w &= ", PASSWORD = N' + QUOTENAME(@haslo, '''') + N'" & If(ch_password_next_login.Checked, " MUST_CHANGE", "")
        End If
        If Not ZmianaHasla Then w &= ", DEFAULT_DATABASE = ' + QUOTENAME(@db) + N'"
        If SQLUser AndAlso (Not ZmianaHasla OrElse ch_EnforcePasswordPolicy.Checked <> PasswordPolicy OrElse ch_PasswordExpiration.Checked <> PasswordExpiration) Then
            w &= ", CHECK_POLICY = " & If(ch_EnforcePasswordPolicy.Checked, "ON", "OFF") & ", CHECK_EXPIRATION = " & If(ch_PasswordExpiration.Checked, "ON", "OFF")
        End If
        If w <> "" Then
            ' Substring(2) drops the leading ", ". Creating SQL login jan with password x on
            ' master, with policy on and expiration off, runs CREATE LOGIN [jan] WITH PASSWORD =
            ' N'x', DEFAULT_DATABASE = [master], CHECK_POLICY = ON, CHECK_EXPIRATION = OFF.
            s &= "SET @s = N'" & If(ZmianaHasla, "ALTER", "CREATE") & " LOGIN ' + QUOTENAME(@login) + N'" & If(ZmianaHasla OrElse SQLUser, "", " FROM WINDOWS") & " WITH " & w.Substring(2) & "'" & NewLine(1) & "EXEC (@s)" & NewLine(1)
        End If
        ' ENABLE/DISABLE is its own ALTER, since ALTER LOGIN takes it instead of a WITH list; it
        ' runs only when the radio differs from wylaczony.
        If rb_stat_disabled.Checked <> wylaczony Then
            s &= "SET @s = N'ALTER LOGIN ' + QUOTENAME(@login) + N' " & If(rb_stat_disabled.Checked, "DISABLE", "ENABLE") & "'" & NewLine(1) & "EXEC (@s)"
        End If
        Return s
    End Function

    Private Sub bt_ok_Click(sender As Object, e As EventArgs) Handles bt_ok.Click
        If tx_login.Text.Trim = "" Then
            TipShowUni(tx_login, ToolTip1, "Podaj login", True, 1.5D)
            Exit Sub
        End If
        ' Passwords are compared only for SQL logins, as the batch uses no password for Windows
        ' logins.
        If SQLUser AndAlso tx_haslo.Text <> tx_haslo2.Text Then
            TipShowUni(tx_haslo2, ToolTip1, "Hasła nie są zgodne", True, 1.5D)
            Exit Sub
        End If
        ' The login, password and database go as parameters and are quoted inside the batch by
        ' QUOTENAME.
        wynik = sql_Exec(myconn, True, SqlLoginu(), "Błąd zapisu loginu SQL", Nothing,
                         {New SqlClient.SqlParameter("@login", tx_login.Text.Trim), New SqlClient.SqlParameter("@haslo", tx_haslo.Text), New SqlClient.SqlParameter("@db", cmb_def_db.Text)})
        ' On failure the form stays open with wynik False, so the user can correct the input and
        ' retry.
        If wynik Then Me.Close()
    End Sub

    Private Sub bt_anuluj_Click(sender As Object, e As EventArgs) Handles bt_anuluj.Click
        Me.Close()
    End Sub
End Class
