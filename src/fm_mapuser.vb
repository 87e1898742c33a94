''' <summary>
''' Remaps or drops the database users listed in grid_sql_user: each ticked row is either re-linked
''' to the server login picked in cmb_sqlusr or removed from its database. Both actions run on
''' myconn, which must be set to an open connection before either button is used. Each action walks
''' the ticked rows and runs one statement per row on a single reused SqlCommand. It reports a
''' failing row through blad and carries on, counting only the rows that succeed. When at least one
''' row succeeds, it reloads db from Form1.orphan_users and rebuilds the grid columns.
''' </summary>
Public Class fm_mapuser

    ''' <summary>
    ''' Set from outside the form. Because every batch starts with USE, the session is left in the
    ''' last database that was processed.
    ''' </summary>
    Public myconn As SqlClient.SqlConnection
    ''' <summary>
    ''' Holds the table last bound to the grid. It stays Nothing until an action with at least one
    ''' success reloads it.
    ''' </summary>
    Public db As DataTable = Nothing

    Private Sub bt_anuluj_Click(sender As Object, e As EventArgs) Handles bt_anuluj.Click
        Me.Close()
    End Sub

    Private Sub bt_ok_Click(sender As Object, e As EventArgs) Handles bt_ok.Click

        Dim r As DataGridViewRow
        Dim ii As Integer = 0
        Dim u As String
        Dim d As String
        Dim l As String
        Dim cmd As New SqlClient.SqlCommand
        Dim t As Int16

        If cmb_sqlusr.SelectedIndex < 0 Then
            tipshow(bt_ok, "Nie wybrany użytkownik do zmapowania")
            Exit Sub
        End If

        u = ""
        d = ""

        ' The login is looked up by the combo's index, so the combo items must be in the same
        ' order as the rows of Form1.DTsqlUsers.
        l = Form1.DTsqlUsers.Rows(cmb_sqlusr.SelectedIndex).Item("Name").ToString.Trim

        ' A negative result means the login's kind could not be read. Otherwise it is compared
        ' with k below: 2 for a Windows group, 1 for a Windows user, 0 otherwise.
        t = Form1.spr_user_rodzaj(myconn, l)
        If t < 0 Then
            tipshow(bt_ok, "Błąd odczytu")
            Exit Sub
        End If

        For Each r In grid_sql_user.Rows
            If r.Cells("Zaznacz").Value Then
                Try
                    u = r.Cells("Uzytkownik").Value
                    d = r.Cells("BazaSQL").Value
                    Dim k As Int16
                    k = 0
                    ' NTUser is tested last, so a row flagged as both group and user gets k = 1,
                    ' and a row with neither flag gets 0.
                    If r.Cells("NTGroup").Value Then k = 2
                    If r.Cells("NTUser").Value Then k = 1
                    ' Only a user whose kind matches the login's kind is remapped. A mismatch is
                    ' reported and leaves ii unchanged.
                    If t = k Then
                        cmd.Connection = myconn
                        ' Each name is bracketed with any ] doubled, so a database named Sales]X
                        ' becomes [Sales]]X]. The USE makes ALTER USER run inside that row's
                        ' database.
                        cmd.CommandText = "Use [" & Replace(d, "]", "]]") & "]" & NewLine(1) & "ALTER USER [" & Replace(u, "]", "]]") & "] WITH LOGIN = [" & Replace(l, "]", "]]") & "]"
                        cmd.CommandTimeout = 60
                        cmd.CommandType = CommandType.Text
                        cmd.ExecuteNonQuery()
                        ii = ii + 1
                    Else
                        blad("W bazie: " & d & NewLine(1) & "Użytkownik: " & u & NewLine(1) & "Login: " & l & NewLine(1) & vbCrLf & "Są różnego typu. Zmiana nie możliwa!", Nothing, Nothing, Nothing)
                    End If
                Catch ex As Exception
                    ' Any failure in this row, including a failed read of its cells, is reported
                    ' with the exception and the loop moves on.
                    blad("Błąd zmiany mapowania użytkownia: " & u & NewLine(1) & "Z bazy: " & d & NewLine(1), ex, Nothing, Nothing)
                End Try
            End If
        Next

        ' The grid is reloaded only when at least one row succeeded. Otherwise the rows and their
        ' ticks stay as they were.
        If ii > 0 Then
            tipshow(bt_ok, "Zrobione...")
            ' The grid is unbound first, so if orphan_users returns Nothing it stays empty instead
            ' of showing rows that were just changed.
            grid_sql_user.DataSource = Nothing
            db = Form1.orphan_users(myconn)
            If Not db Is Nothing Then
                grid_sql_user.DataSource = db
                ' Only Zaznacz is left editable, so rows can be ticked but names and flags cannot
                ' be edited.
                grid_sql_user.Columns("Zaznacz").ReadOnly = False
                grid_sql_user.Columns("Zaznacz").Visible = True
                grid_sql_user.Columns("Zaznacz").Width = 65
                grid_sql_user.Columns("Uzytkownik").ReadOnly = True
                grid_sql_user.Columns("Uzytkownik").Visible = True
                grid_sql_user.Columns("Uzytkownik").HeaderText = "Użytkownik SQL"
                grid_sql_user.Columns("Uzytkownik").Width = 210
                grid_sql_user.Columns("BazaSQL").ReadOnly = True
                grid_sql_user.Columns("BazaSQL").Visible = True
                grid_sql_user.Columns("BazaSQL").HeaderText = "Baza SQL"
                grid_sql_user.Columns("BazaSQL").Width = 230
                grid_sql_user.Columns("BazaSQL").ReadOnly = True
                grid_sql_user.Columns("BazaSQL").Visible = True
                grid_sql_user.Columns("NTGroup").HeaderText = "NT Grupa"
                grid_sql_user.Columns("NTGroup").Width = 70
                grid_sql_user.Columns("NTGroup").ReadOnly = True
                grid_sql_user.Columns("NTGroup").Visible = True
                grid_sql_user.Columns("NTUser").HeaderText = "NT Użytk."
                grid_sql_user.Columns("NTUser").Width = 70
                grid_sql_user.Columns("NTUser").ReadOnly = True
                grid_sql_user.Columns("NTUser").Visible = True
            End If
        Else
            tipshow(bt_ok, "Nie było" & NewLine(1) & "co robić..")
        End If

    End Sub

    ''' <summary>
    ''' Drops each ticked user from its database using the same USE-then-statement batch as the
    ''' mapping action, but with no login or kind check.
    ''' </summary>
    Private Sub fm_usunuser_Click(sender As Object, e As EventArgs) Handles fm_usunuser.Click

        Dim r As DataGridViewRow
        Dim ii As Integer = 0
        Dim u As String
        Dim d As String
        Dim cmd As New SqlClient.SqlCommand

        u = ""
        d = ""
        For Each r In grid_sql_user.Rows
            If r.Cells("Zaznacz").Value Then
                Try
                    u = r.Cells("Uzytkownik").Value
                    d = r.Cells("BazaSQL").Value
                    cmd.Connection = myconn
                    cmd.CommandText = "Use [" & Replace(d, "]", "]]") & "]" & NewLine(1) & "DROP USER [" & Replace(u, "]", "]]") & "]"
                    cmd.CommandTimeout = 60
                    cmd.CommandType = CommandType.Text
                    cmd.ExecuteNonQuery()
                    ii = ii + 1
                Catch ex As Exception
                    blad("~Błąd usuwania użytkownika: " & u & NewLine(1) & "Z bazy: " & d & NewLine(1), ex, Nothing, Nothing)
                End Try
            End If
        Next

        If ii > 0 Then
            tipshow(fm_usunuser, "Zrobione...")
            grid_sql_user.DataSource = Nothing
            db = Form1.orphan_users(myconn)
            If Not db Is Nothing Then
                grid_sql_user.DataSource = db
                ' This refresh configures only three columns, so NTGroup and NTUser keep the
                ' grid's default settings.
                grid_sql_user.Columns("Zaznacz").ReadOnly = False
                grid_sql_user.Columns("Zaznacz").Visible = True
                grid_sql_user.Columns("Zaznacz").Width = 90
                grid_sql_user.Columns("Uzytkownik").ReadOnly = True
                grid_sql_user.Columns("Uzytkownik").Visible = True
                grid_sql_user.Columns("Uzytkownik").HeaderText = "Użytkownik SQL"
                grid_sql_user.Columns("Uzytkownik").Width = 260
                grid_sql_user.Columns("BazaSQL").ReadOnly = True
                grid_sql_user.Columns("BazaSQL").Visible = True
                grid_sql_user.Columns("BazaSQL").HeaderText = "Baza SQL"
                grid_sql_user.Columns("BazaSQL").Width = 290
            End If
        Else
            tipshow(fm_usunuser, "Nie było" & NewLine(1) & "co robić..")
        End If

    End Sub

    Sub tipshow(obj As Control, tekst As String)
        ' The tip is placed at the control's horizontal middle and half its height below its
        ' bottom edge. For example, a control at X=100, Y=200 that is 80 wide and 30 high gets the
        ' tip at (140, 245). It is shown for 1 ms and then again for 5000 ms.
        ToolTip1.Show(tekst, Me, CInt(obj.Location.X + (obj.Size.Width / 2)), CInt(obj.Location.Y + (1.5 * obj.Size.Height)), 1)
        ToolTip1.Show(tekst, Me, CInt(obj.Location.X + (obj.Size.Width / 2)), CInt(obj.Location.Y + (1.5 * obj.Size.Height)), 5000)
    End Sub

    Private Sub grid_sql_DblClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles grid_sql_user.CellMouseDoubleClick
        ' Double-clicks on the first column are ignored here because single clicks there are
        ' handled by the CellMouseClick handler. Both routes end in the same call.
        If e.RowIndex >= 0 AndAlso e.ColumnIndex > 0 Then
            If Not IsDBNull(grid_sql_user.Rows(e.RowIndex).Cells("Uzytkownik").Value) Then
                Form1.dgv_UstawWybrane(grid_sql_user, "Uzytkownik", "Zaznacz", True, True)
            End If
        End If
    End Sub

    Private Sub grid_sql_CellClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles grid_sql_user.CellMouseClick
        If e.RowIndex >= 0 AndAlso e.ColumnIndex = 0 Then
            ' Rows whose Uzytkownik is DBNull are skipped, so clicking such a row changes nothing.
            If Not IsDBNull(grid_sql_user.Rows(e.RowIndex).Cells("Uzytkownik").Value) Then
                Form1.dgv_UstawWybrane(grid_sql_user, "Uzytkownik", "Zaznacz", True, True)
            End If
        End If
    End Sub

    Private Sub grid_sql_KeyDown(sender As Object, e As KeyEventArgs) Handles grid_sql_user.KeyDown
        ' Unlike the mouse handlers, the Space key does not check the current row for a DBNull
        ' user.
        If e.KeyCode = Keys.Space Then
            Form1.dgv_UstawWybrane(grid_sql_user, "Uzytkownik", "Zaznacz", True, True)
        End If
    End Sub


End Class
