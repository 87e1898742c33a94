' Finds database users whose SID matches no server login, and manages window focus and option
' panels for the InsERT modules. orphan_users goes through each database named in the first column
' of `bazy` and builds a table whose columns fit the grid. bt_mapuser_Click opens one connection
' to master, fills fm_mapuser with that table and with the logins from DTsqlUsers, and passes the
' connection to the dialog. It closes the connection only after the dialog is dismissed. The
' remaining handlers colour module labels and enable checkboxes from the selected company's
' `podmioty` row and from probe queries against its database.
Imports System.Data.SqlClient

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'referencje do podmiotow SQL, baz SQL, uzytkownikow SQL:-----------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------------------------------------------------------------

    Public Function orphan_users(ByVal myconn As SqlConnection) As DataTable
        'odczytuje uzytkownikow bez loginu (podmienione loginy w bazie) z bazy danych

        Dim oUser As DataRow
        Dim newUsers As DataRow
        Dim dane As New DataTable
        Dim db As New DataTable
        Dim SQLcmd As String
        Dim bazaname As String
        ' The right outer join keeps every user of the current database, and `l.sid IS NULL`
        ' leaves only those whose SID has no server login. Roles, application roles and the
        ' built-in principals are excluded. `sys.sysusers` resolves in whatever database is
        ' current, which is why each query is prefixed with USE.
        Dim SQLquery As String = "SELECT u.name as UserName, u.isntgroup, u. isntuser FROM master.sys.syslogins AS l RIGHT OUTER JOIN sys.sysusers AS u ON l.sid = u.sid "
        SQLquery += "WHERE (l.sid IS NULL) AND (u.issqlrole <> 1) AND (u.isapprole <> 1) AND (u.name <> 'INFORMATION_SCHEMA') AND (u.name <> 'guest') AND "
        SQLquery += "(u.name <> 'sys') AND (u.name <> 'dbo') AND (u.name <> 'system_function_schema')"

        ' The WHERE 1=0 query returns no rows, but it gives `db` the five typed columns that the
        ' rows at 34–40 and the grid setup rely on. If it fails, the connection is closed and
        ' Nothing is returned, which the caller treats as an abort.
        If sql_Select(myconn, True, db, "SELECT CONVERT (bit, 0) as Zaznacz, '' as Uzytkownik, '' as BazaSQL,  CONVERT (bit, 0) as NTGroup, CONVERT (bit, 0) NTUser WHERE 1=0", "Błąd odczytu danych użytkowników", Nothing, 1500, Nothing) = False Then
            myconn.Close() : myconn.Dispose() : Return Nothing
        End If

        ' If sql_Select fails for one database, only that database is skipped; the loop continues
        ' with the rest.
        For Each pozycja As DataRow In bazy.Rows
            bazaname = pozycja(0).ToString.Trim
            ' `dane` is reused for every database, so it is cleared first to avoid copying the
            ' previous database's users again.
            dane.Clear()
            ' A `]` inside the name is doubled, so a database named `a]b` becomes `[a]]b]`. USE
            ' switches the context, so the query that follows reads that database's users.
            SQLcmd = "USE [" & bazaname.Replace("]", "]]") & "]" & NewLine(1) & SQLquery
            If sql_Select(myconn, True, dane, SQLcmd, "Błąd odczytu danych użytkowników w bazie: " & bazaname, Nothing, 1500, Nothing) = True Then
                If dane.Rows.Count > 0 Then
                    For Each oUser In dane.Rows
                        ' Each orphan becomes an unticked row tagged with its database. The same
                        ' user name found in two databases therefore yields two rows.
                        newUsers = db.NewRow
                        newUsers("Zaznacz") = False
                        newUsers("Uzytkownik") = oUser("UserName")
                        newUsers("BazaSQL") = bazaname
                        newUsers("NTGroup") = oUser("isntgroup")
                        newUsers("NTUser") = oUser("isntuser")
                        db.Rows.Add(newUsers)
                    Next
                End If
            End If
        Next pozycja
        ' An empty table means no orphans were found, while Nothing means the schema query failed;
        ' the caller handles the two cases differently.
        Return db
    End Function

    ''' <summary>
    ''' Exits with a tooltip unless the user is logged in to SQL and the server logins in DTsqlUsers
    ''' have already been read.
    ''' </summary>
    Private Sub bt_mapuser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_mapuser.Click
        If bZalogowanoSQL = False Then tipshowtbc(bt_mapuser, "Nie zalogowano" & NewLine(1) & "do SQLa", True) : Exit Sub
        If IsNothing(DTsqlUsers) = True OrElse DTsqlUsers.Columns.Count < 1 Then tipshowtbc(bt_mapuser, "Nie odczytano użytkowników SQLa", True) : Exit Sub

        ' The connection targets master and is opened only when it exists and is not already open.
        Dim myconn As SqlConnection = NewSqlConn("master", -1)
        If IsNothing(myconn) = False AndAlso myconn.State <> ConnectionState.Open Then myconn.Open()
        Dim mapuser As New fm_mapuser
        mapuser.db = orphan_users(myconn)
        ' Nothing (read failed) and zero rows (shown as "no faulty users") both dispose the dialog
        ' and the connection before leaving.
        If IsNothing(mapuser.db) = True Then
            mapuser.Dispose()
            myconn.Close() : myconn.Dispose()
            Exit Sub
        ElseIf mapuser.db.Rows.Count = 0 Then
            tipshowtbc(bt_mapuser, "Brak błędnych" & NewLine(1) & "użytkowników", True)
            mapuser.Dispose()
            myconn.Close() : myconn.Dispose()
            Exit Sub
        End If

        mapuser.cmb_sqlusr.Items.Clear()
        ' Logins whose LoginType is greater than 1 are listed as "(G) " followed by the trimmed
        ' name; all others are listed by name alone.
        For i = 0 To DTsqlUsers.Rows.Count - 1
            If DTsqlUsers.Rows(i)("LoginType") > 1 Then
                mapuser.cmb_sqlusr.Items.Add("(G) " & (DTsqlUsers.Rows(i)("Name").ToString.Trim))
            Else
                mapuser.cmb_sqlusr.Items.Add(DTsqlUsers.Rows(i)("Name").ToString.Trim)
            End If
        Next

        ' Binding creates grid columns named after the DataTable columns, so the names used here
        ' must match those created at 23. The tick column has a fixed 65-pixel width; the others
        ' share space by FillWeight (140:150:40:40).
        mapuser.grid_sql_user.DataSource = mapuser.db
        mapuser.grid_sql_user.Columns("Zaznacz").Resizable = DataGridViewTriState.NotSet
        mapuser.grid_sql_user.Columns("Zaznacz").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        mapuser.grid_sql_user.Columns("Zaznacz").Width = 65
        mapuser.grid_sql_user.Columns("Uzytkownik").HeaderText = "Użytkownik SQL"
        mapuser.grid_sql_user.Columns("Uzytkownik").FillWeight = 140
        mapuser.grid_sql_user.Columns("BazaSQL").HeaderText = "Baza SQL"
        mapuser.grid_sql_user.Columns("BazaSQL").FillWeight = 150
        mapuser.grid_sql_user.Columns("NTGroup").HeaderText = "NT Grupa"
        mapuser.grid_sql_user.Columns("NTGroup").FillWeight = 40
        mapuser.grid_sql_user.Columns("NTUser").HeaderText = "NT Użytk."
        mapuser.grid_sql_user.Columns("NTUser").FillWeight = 40

        ' The dialog receives the still-open connection. ShowDialog blocks, so the connection
        ' stays open for the whole time the dialog is shown and is closed here afterwards.
        mapuser.myconn = myconn
        mapuser.ShowDialog()
        mapuser.Dispose()
        myconn.Close() : myconn.Dispose()
    End Sub

    Public Function spr_user_rodzaj(ByVal myconn As SqlConnection, ByVal user As String) As Short
        'funkcja sprawdza rodzaj logowania uzytkownika podanego jako parameter
        'zwraca:
        '   0 = uwierzytelnianie SQL, user nie jest grupa/NT
        '   1 = uwierzytelnianie Windows, user jest user indywidualnym
        '   2 = uwierzytelnianie Windows, user jest grupa
        '  -1 = blad (user nie istnieje/blad bazy danych)
        Dim dane As New DataTable
        ' Starts at 0, which covers SQL authentication; it is raised only by the flags checked
        ' below.
        Dim userType As Byte = 0
        Try
            If myconn.State <> ConnectionState.Open Then myconn.Open()
            ' The trimmed name has its quotes doubled before it is embedded, so `O'Neil` is sent
            ' as `'O''Neil'`. A failed query or a connection exception both return -1.
            If sql_Select(myconn, True, dane, "SELECT name, isntname, isntgroup FROM master.dbo.syslogins WHERE name='" & user.Trim.Replace("'", "''") & "'", "Błąd odczytu danych użytkownika", Nothing, 1500, Nothing) = False Then Return -1
        Catch ex As Exception
            blad("Błąd połączenia z bazą danych", ex, Nothing, Nothing)
            Return -1
        End Try
        ' Exactly one matching login is required; zero rows return -1 before any column is read.
        If dane.Rows.Count <> 1 Then
            Return -1
        ElseIf dane.Rows(0)("isntname") = 1 Then
            userType = 1
        End If

        ' The group flag overrides the NT-name flag. For example, isntname=1 with isntgroup=1
        ' returns 2, not 1.
        If dane.Rows(0)("isntgroup") = 1 Then
            userType = 2
        End If
        Return userType
    End Function

    ''' <summary>
    ''' Brings a window to the foreground and returns True at once if it already is. Otherwise the
    ''' input queue of the current foreground window's thread is attached to the target window's
    ''' thread for the duration of SetForegroundWindow and detached immediately after. The window is
    ''' then restored if minimized or shown otherwise. The return value is the SetForegroundWindow
    ''' result. ProcessID receives both process ids but is never read; only the thread ids are used.
    ''' </summary>
    Public Function ForceForegroundWindow(ByVal hWnd As IntPtr) As Boolean
        ' Set foreground window without SendKeys.
        Dim ThreadID_AppAtv As IntPtr
        Dim ThreadID_MyApp As IntPtr
        Dim ProcessID As IntPtr
        Dim CurrWin As IntPtr = GetForegroundWindow()
        If hWnd = CurrWin Then
            Return True
        End If

        ThreadID_AppAtv = GetWindowThreadProcessId(CurrWin, ProcessID)
        ThreadID_MyApp = GetWindowThreadProcessId(hWnd, ProcessID)
        AttachThreadInput(ThreadID_AppAtv, ThreadID_MyApp, True)
        ' Set foreground window
        Dim rap1 As IntPtr = SetForegroundWindow(hWnd)
        AttachThreadInput(ThreadID_AppAtv, ThreadID_MyApp, False)
        ' Activate window
        If IsIconic(hWnd) Then
            ShowWindow(hWnd, SW_RESTORE)
        Else
            ShowWindow(hWnd, SW_SHOW)
        End If
        Return rap1

    End Function

    ''' <summary>
    ''' Looks up a window by exact title: the Subiekt window's title when SubiektGT is True,
    ''' otherwise this form's text. A lookup exception is reported and ends the application. A zero
    ''' handle reports the program as closed and returns False. In the False branch, the Subiekt
    ''' window is hidden and this form is forced forward, with the found handle brought forward
    ''' last. In the True branch, the Subiekt window is made visible, forced forward and activated
    ''' through its own object.
    ''' </summary>
    Public Function set_program_active_sgt(ByVal SubiektGT As Boolean, ByVal osgt As InsERT.Subiekt) As Boolean
        'ustawia program na wierzch
        'argumenty: wskazowka czy modul = SGT? oraz obiekt Subiekta
        Dim okno_handle As IntPtr
        Try
            okno_handle = FindWindow(Nothing, If(SubiektGT, osgt.Okno.Tytul, Me.Text))
        Catch ex As Exception
            blad("Błąd", ex, Nothing, Nothing) : End
        End Try
        If okno_handle = 0 Then
            MsgBox("Program " & If(SubiektGT, "Subiekt GT", Reg_Proj.Replace("_", " ")) & " został zamknięty !", MsgBoxStyle.Critical, Reg_Proj.Replace("_", " "))
            Return False
        End If

        SetForegroundWindow(okno_handle)
        If SubiektGT = False Then
            osgt.Okno.Widoczne = False
            ForceForegroundWindow(Me.Handle)
            SwitchToThisWindow(Me.Handle, False)
            Me.Show()
            Me.Activate()
            SetForegroundWindow(okno_handle)
        Else
            osgt.Okno.Widoczne = True
            ForceForegroundWindow(okno_handle)
            SwitchToThisWindow(okno_handle, False)
            osgt.Okno.Aktywuj()
        End If

        Return True
    End Function

    ''' <summary>
    ''' Same sequence as set_program_active_sgt, applied to a Rewizor object. Here the SubiektGT
    ''' flag selects the Rewizor window's title.
    ''' </summary>
    Public Function set_program_active_rgt(ByVal SubiektGT As Boolean, ByVal osgt As InsERT.Rewizor) As Boolean
        'ustawia program na wierzch
        'argumenty: wskazowka czy modul = SGT? oraz obiekt Rewizora
        Dim okno_handle As IntPtr
        Try
            okno_handle = FindWindow(Nothing, If(SubiektGT, osgt.Okno.Tytul, Me.Text))
        Catch ex As Exception
            blad("Błąd", ex, Nothing, Nothing) : End
        End Try
        If okno_handle = 0 Then
            MsgBox("Program " & If(SubiektGT, "Subiekt GT", Reg_Proj.Replace("_", " ")) & " został zamknięty !", MsgBoxStyle.Critical, Reg_Proj.Replace("_", " "))
            Return False
        End If

        SetForegroundWindow(okno_handle)
        If SubiektGT = False Then
            osgt.Okno.Widoczne = False
            ForceForegroundWindow(Me.Handle)
            SwitchToThisWindow(Me.Handle, False)
            Me.Show()
            Me.Activate()
            SetForegroundWindow(okno_handle)
        Else
            osgt.Okno.Widoczne = True
            ForceForegroundWindow(okno_handle)
            SwitchToThisWindow(okno_handle, False)
            osgt.Okno.Aktywuj()
        End If

        Return True
    End Function

    ''' <summary>
    ''' With no login or no selection, every module label is greyed. Otherwise the `podmioty` row at
    ''' the combo's index is used, so that table's row order must match the combo items.
    ''' </summary>
    Private Sub cmb_pdm6_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_pdm6_terminator.SelectedIndexChanged
        'przy zmianie indeksu z firma klienta - okreslenie dostepnosci:
        'modulow dla klienta wg importu danych z PDMa6
        Dim pdm6row As DataRow

        Dim dane As New DataTable
        Dim prog_skonfigurowany As Boolean = False
        Dim sqlcon As SqlClient.SqlConnection

        If bZalogowano = False Or cmb_pdm6_terminator.SelectedIndex = -1 Then 'jesli nie ma login & pass
            lb_SubGT.ForeColor = Color.Gray : lb_SubGT.BackColor = Color.LightYellow
            lb_RachGT.ForeColor = Color.Gray : lb_RachGT.BackColor = Color.LightYellow
            lb_RewGT.ForeColor = Color.Gray : lb_RewGT.BackColor = Color.LightYellow
            lb_Gestor.ForeColor = Color.Gray : lb_Gestor.BackColor = Color.LightYellow
            lb_GratGT.ForeColor = Color.Gray : lb_GratGT.BackColor = Color.LightYellow
            lb_Vendero.ForeColor = Color.Gray : lb_Vendero.BackColor = Color.LightYellow
        Else
            pdm6row = podmioty.Rows(cmb_pdm6_terminator.SelectedIndex)

            ' The connection is opened against the database named in the pd_licEmail column of the
            ' company row.
            sqlcon = NewSqlConn(pdm6row("pd_licEmail").ToString.Trim, -1)  'nawiazanie polaczenia sql z firma
            Try
                ' The company counts as configured if dok__dokument has any rows or a pd_sesja row
                ' with ss_apid=8 exists. Either probe alone is enough.
                If sql_Select(sqlcon, True, dane, "SELECT TOP 10 * FROM dbo.dok__dokument", "Błąd odczytu parametrów Subiekta", Nothing, 1500, Nothing) = True AndAlso dane.Rows.Count > 0 Then prog_skonfigurowany = True
                If sql_Select(sqlcon, True, dane, "SELECT * FROM pd_sesja WHERE ss_apid=8", "Błąd odczytu danych sesji Subiekta", Nothing, 1500, Nothing) = True AndAlso dane.Rows.Count > 0 Then prog_skonfigurowany = True
                ' The su_wizard value picks the label state. 0 gives LightGreen if configured, or
                ' GreenYellow if not. A non-zero value gives LightGreen only if configured;
                ' otherwise the label is greyed.
                If sql_Select(sqlcon, True, dane, "SELECT su_wizard FROM dbo.su_Parametr where su_id=1", "Błąd odczytu parametrów Subiekta", Nothing, 1500, Nothing) = True Then
                    If dane.Rows(0)("su_wizard") = 0 Then
                        lb_SubGT.BackColor = Color.LightGreen : lb_SubGT.ForeColor = Color.Black
                        If prog_skonfigurowany = False Then lb_SubGT.BackColor = Color.GreenYellow : lb_SubGT.ForeColor = Color.Black 'gdy nie wykonano ani razu programu
                    ElseIf prog_skonfigurowany = True Then
                        lb_SubGT.BackColor = Color.LightGreen : lb_SubGT.ForeColor = Color.Black
                    Else
                        lb_SubGT.ForeColor = Color.Gray : lb_SubGT.BackColor = Color.LightYellow 'odczytaj zawartosc firmy i jesli nie ma to wyszarz
                    End If
                End If

                ' Only the second dot-separated part of pd_Wersja is used. For example, "1.1390.0"
                ' gives 1390, which passes the ≥1380 check. A value with no dot, such as "1390",
                ' leaves wersja at 0, and the Vendero label stays grey.
                Dim tmp As String() = pdm6row("pd_Wersja").ToString.Split(".")
                Dim wersja As Integer = 0
                If tmp.Length > 1 AndAlso IsNumeric(tmp(1)) Then Integer.TryParse(tmp(1), wersja)

                lb_Vendero.ForeColor = Color.Gray : lb_Vendero.BackColor = Color.LightYellow
                If wersja >= 1380 Then
                    If sql_Select(sqlcon, True, dane, "SELECT * FROM dbo.fnx__Feniks", Nothing, Nothing, 1500, Nothing) = True AndAlso dane.Rows.Count > 0 Then
                        ' DBNull is tested first because comparing DBNull with 2 would throw. Only
                        ' type 2 turns the label green.
                        If IsDBNull(dane.Rows(0)("mt_WebsiteType")) = False AndAlso dane.Rows(0)("mt_WebsiteType") = 2 Then
                            lb_Vendero.ForeColor = Color.Black : lb_Vendero.BackColor = Color.LightGreen
                        End If
                    End If
                End If

            Finally
                ' The connection is closed even if a query throws, although such an exception
                ' still leaves the handler.
                If sqlcon IsNot Nothing Then
                    sqlcon.Close()
                    sqlcon.Dispose()
                End If
            End Try

            ' When the company is not configured, these options are unchecked as well as disabled,
            ' so no earlier choice stays selected.
            If prog_skonfigurowany = True Then
                ch_term_DokSGT.Enabled = True
                ch_term_TowarySGT.Enabled = True
                ch_term_FirmySGT.Enabled = True
                ch_term_urzFiskal.Enabled = True
            Else
                ch_term_DokSGT.Enabled = False : ch_term_DokSGT.Checked = False
                ch_term_TowarySGT.Enabled = False : ch_term_TowarySGT.Checked = False
                ch_term_FirmySGT.Enabled = False : ch_term_FirmySGT.Checked = False
                ch_term_urzFiskal.Enabled = False : ch_term_urzFiskal.Checked = False
            End If

            'rachunkowosc gt:
            'pd_TypKsiegowosci (tinyint) 0: brak| 1: rachunkowość| 2: star_rachunkowość| 3: rewizor_finansowy
            lb_RachGT.ForeColor = Color.Gray : lb_RachGT.BackColor = Color.LightYellow
            lb_RewGT.ForeColor = Color.Gray : lb_RewGT.BackColor = Color.LightYellow
            ' The run button is enabled whenever a company is selected, whatever the module checks
            ' found.
            bt_terminator_wykonaj.Enabled = True
            ' A null is written back as 0 into the shared `podmioty` row itself. Values outside
            ' 0–3 leave both labels grey from the lines above.
            If IsDBNull(pdm6row("pd_TypKsiegowosci")) = True Then pdm6row("pd_TypKsiegowosci") = 0
            Select Case pdm6row("pd_TypKsiegowosci")
                Case 0
                    lb_RachGT.ForeColor = Color.Gray : lb_RachGT.BackColor = Color.LightYellow
                    lb_RewGT.ForeColor = Color.Gray : lb_RewGT.BackColor = Color.LightYellow
                Case 1
                    lb_RachGT.ForeColor = Color.Black : lb_RachGT.BackColor = Color.LightGreen
                    lb_RewGT.ForeColor = Color.Gray : lb_RewGT.BackColor = Color.LightYellow
                Case 2
                    lb_RachGT.ForeColor = Color.Black : lb_RachGT.BackColor = Color.LightGreen
                    lb_RewGT.ForeColor = Color.Gray : lb_RewGT.BackColor = Color.LightYellow
                Case 3
                    lb_RachGT.ForeColor = Color.Gray : lb_RachGT.BackColor = Color.LightYellow
                    lb_RewGT.ForeColor = Color.Black : lb_RewGT.BackColor = Color.LightGreen
            End Select

            'gratyfikacje GT
            'pd_TypKadr (tinyint) 0: brak| 1: KadryGT| 2: GratyfikacjeGT
            If IsDBNull(pdm6row("pd_TypKadr")) = True Then pdm6row("pd_TypKadr") = 0
            ' Case 1 disables only the Gratyfikacje checkbox and the Kadry radio button, leaving
            ' the Full radio button as it was. Case 2 enables the checkbox but leaves both radio
            ' buttons untouched.
            Select Case pdm6row("pd_TypKadr")
                Case 0
                    lb_GratGT.ForeColor = Color.Gray : lb_GratGT.BackColor = Color.LightYellow
                    ch_term_Gratyf.Enabled = False
                    rb_term_GGT_Full.Enabled = False : rb_term_GGT_Kadry.Enabled = False
                    ch_term_Gratyf.Checked = False
                Case 1
                    lb_GratGT.ForeColor = Color.Gray : lb_GratGT.BackColor = Color.LightYellow
                    ch_term_Gratyf.Enabled = False
                    rb_term_GGT_Kadry.Enabled = False
                    ch_term_Gratyf.Checked = False
                Case 2
                    lb_GratGT.ForeColor = Color.Black : lb_GratGT.BackColor = Color.LightGreen
                    ch_term_Gratyf.Enabled = True
                    ch_term_Gratyf.Checked = False
            End Select

            'gestor/szanse GT = pd_CRM
            If IsDBNull(pdm6row("pd_CRM")) = True Then pdm6row("pd_CRM") = False
            ' When CRM is on, the Towary and Firmy checkboxes are re-enabled even for an
            ' unconfigured company, but DokSGT and urzFiskal are not.
            Select Case pdm6row("pd_CRM")
                Case False
                    lb_Gestor.ForeColor = Color.Gray : lb_Gestor.BackColor = Color.LightYellow
                    ch_term_gestor_szanse.Enabled = False
                    If prog_skonfigurowany = False Then
                        ch_term_TowarySGT.Enabled = False
                        ch_term_FirmySGT.Enabled = False
                        ch_term_urzFiskal.Enabled = False
                    End If
                Case True
                    lb_Gestor.ForeColor = Color.Black : lb_Gestor.BackColor = Color.LightGreen
                    ch_term_gestor_szanse.Enabled = True
                    ch_term_TowarySGT.Enabled = True
                    ch_term_FirmySGT.Enabled = True
            End Select

            ' These two calls run last, after every checkbox state above has been set.
            Call term_KhPozostawGCZmiana()
            Call term_TwPozostawGCZmiana()
        End If
        ' Disposed on both branches, since the table is created before the login check.
        dane.Dispose()
    End Sub

    ''' <summary>
    ''' Unchecking also unchecks and disables the split, central, SferaPW and date controls, while
    ''' checking re-enables all of them except ch_term_centrala. The folder controls stay enabled
    ''' while either ch_term_rem or ch_term_nal is checked.
    ''' </summary>
    Private Sub ch_rem_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ch_term_rem.CheckedChanged
        If ch_term_rem.Checked = True Then
            lb_Data.Enabled = True : dt_term_DataRem.Enabled = True
            ch_term_podziel.Enabled = True
            ch_term_SferaPW.Enabled = True
        Else
            ch_term_podziel.Enabled = False : ch_term_podziel.Checked = False
            ch_term_centrala.Enabled = False : ch_term_centrala.Checked = False
            lb_Data.Enabled = False : dt_term_DataRem.Enabled = False
            ch_term_SferaPW.Enabled = False : ch_term_SferaPW.Checked = False
        End If

        If ch_term_rem.Checked = False And ch_term_nal.Checked = False Then
            lb_term_path.Enabled = False
            tx_terminator_przegladaj.Enabled = False : tx_term_Folder.Enabled = False
        Else
            lb_term_path.Enabled = True
            tx_terminator_przegladaj.Enabled = True : tx_term_Folder.Enabled = True
        End If
    End Sub

End Class
