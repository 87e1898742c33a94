' Runs SQL Server consistency checks and repairs on the database chosen in cmb_db_SqlBaza and
' shows their output in DVgrid_log. dbcc_check first runs DBCC CHECKDB into DtSQLRes. Only when
' CHECKDB's last message reports zero allocation and zero consistency errors does it run DBCC
' CHECKCONSTRAINTS table by table over one connection, counting each violation row. The two button
' handlers share the WTrakcieOperacji flag to refuse a second operation while one runs. They pass
' single-user, repair and multi-user scripts to sql_wykonaj_baza, then lay out the grid and
' refresh the database view.
Imports System.Data.SqlClient
Imports System.Threading

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns 0 when no errors were found, 1 when CHECKDB itself failed, 2 when constraint
    ''' violations were counted or the constraint check failed, and 5 when DBPrzerwijProces
    ''' stopped the run. With zbiorcza = True nothing is written to DtSQLRes for display; only the
    ''' grid's own table gets a CHECKDB summary line.
    ''' </summary>
    Private Function dbcc_check(baza As String, Optional zbiorcza As Boolean = False) As Byte
        ' sq holds the list of user tables, and dbccs is reused to hold each table's
        ' CHECKCONSTRAINTS result in turn.
        Dim sq, dbccs As DataTable
        dbccs = New DataTable
        sq = New DataTable
        Dim CN As DataRow
        Dim CW As DataRow
        Dim CX As DataRow
        Dim CW1 As DataRow
        Dim cones As SqlClient.SqlConnection
        ' cntrl_total counts errors found so far, and operacja_ok is the value finally returned.
        Dim cntrl_total As Integer
        Dim operacja_ok As Byte = 0
        cntrl_total = 0
        ' ClearAllPools empties every connection pool, so the connection made below starts fresh.
        System.Data.SqlClient.SqlConnection.ClearAllPools()
        ' In single mode, earlier results are cleared and the grid is unbound before the new
        ' CHECKDB table is bound to it.
        If zbiorcza = False Then
            DtSQLResClear()
            DVgrid_log.Columns.Clear()
            DtWynikSQLClear(True)
            DVgrid_log.DataSource = Nothing
        End If
        Cursor = Cursors.WaitCursor
        System.Data.SqlClient.SqlConnection.ClearAllPools()
        cones = NewSqlConn(baza, -1)
        ' jeszcze sprawdzanie constrait
        Dim sql_tx As String = "EXEC ('DBCC CHECKDB ([" + baza.Replace("]", "]]").Replace("'", "''") + "]) WITH TABLERESULTS, DATA_PURITY')"
        Try
            Dim sqlDA As SqlDataAdapter = New SqlDataAdapter(sql_tx, cones)
            ' 7200 seconds gives CHECKDB up to two hours on large databases.
            sqlDA.SelectCommand.CommandTimeout = 7200
            sqlDA.Fill(DtSQLRes)
            sqlDA.Dispose()
            If zbiorcza = False Then
                DVgrid_log.DataSource = DtSQLRes
            End If
        Catch ex As Exception
            blad("~Błąd sprawdzania bazy", ex, Nothing, Nothing)
            cntrl_total = 1

            If zbiorcza = False Then
                CX = DtSQLRes.NewRow()
                CX.Item("MessageText") = "BŁĄD Sprawdzania bazy SQL"
                DtSQLRes.Rows.Add(CX)
                Application.DoEvents()
            End If
            ' Returning here means no constraint check follows a failed CHECKDB.
            Return cntrl_total
        End Try

        Application.DoEvents()
        ' DBPrzerwijProces is polled once CHECKDB ends. Returning 5 skips the constraint stage.
        If DBPrzerwijProces = True Then
            Return 5
        End If
        If zbiorcza = False Then
            ' If SetDBGridLogCol throws, cntrl_total becomes 1, which blocks the constraint check
            ' below.
            If DVgrid_log.Columns.Count > 0 And cntrl_total = 0 Then
                Try
                    SetDBGridLogCol()
                    operacja_ok = 1
                Catch ex As Exception
                    cntrl_total = 1

                End Try
            End If
        Else
            operacja_ok = 1
        End If
        ' Wynik CHECKDB
        If DtSQLRes.Rows.Count > 0 Then
            ' The last row is CHECKDB's closing summary. Only this exact zero-error phrase counts
            ' as clean. Any other text sets cntrl_total to 1, which skips the constraint stage.
            If DtSQLRes.Rows(DtSQLRes.Rows.Count - 1)("MessageText").ToString.Contains("0 allocation errors and 0 consistency errors") = True Then
                If zbiorcza = False Then
                    CX = DtSQLRes.NewRow()
                    CX.Item("MessageText") = "OK !!!  BRAK BŁĘDÓW SPRAWDZANIA DBCC"
                    DtSQLRes.Rows.Add(CX)
                    Application.DoEvents()
                End If
                cntrl_total = 0
                operacja_ok = 0
            Else
                cntrl_total = 1 : operacja_ok = 1
                If zbiorcza = True Then

                    ' In batch mode the CHECKDB summary goes into the grid's own bound table, in
                    ' column 0. The grid then scrolls to that new last row.
                    CX = CType(DVgrid_log.DataSource, DataTable).NewRow()
                    CX.Item(0) = "       Błędy DBCC: " & DtSQLRes.Rows(DtSQLRes.Rows.Count - 1)("MessageText").ToString
                    CType(DVgrid_log.DataSource, DataTable).Rows.Add(CX)
                    If DVgrid_log.Rows.Count > 0 Then
                        DVgrid_log.CurrentCell = DVgrid_log.Rows(DVgrid_log.Rows.Count - 1).Cells("Wiadomość")
                    End If
                    DVgrid_log.Refresh()
                    Application.DoEvents()
                    Thread.Sleep(50)

                End If
            End If
        End If
        ' The check needs DtSQLRes to have columns, meaning CHECKDB produced a result table, and
        ' no error counted so far.
        If DtSQLRes.Columns.Count > 0 And cntrl_total = 0 Then
            If zbiorcza = False Then
                CX = DtSQLRes.NewRow()
                CX.Item("MessageText") = "          Sprawdzenie bazy przez constraint"
                DtSQLRes.Rows.Add(CX)
                Application.DoEvents()
            End If
            cntrl_total = 0
            Cursor = Cursors.WaitCursor
            ' Selects user tables (xtype 'U') except dtproperties. The condition indid < 2 keeps
            ' one sysindexes row per table, either the heap or the clustered index. The id column
            ' is the object id passed to CHECKCONSTRAINTS below.
            If sql_Select(cones, True, sq, "SELECT user_name(o.uid) as owner, o.name, o.crdate, i.rows, s.name as schem, o.id FROM sysobjects o LEFT JOIN sys.tables T ON O.id=T.object_id LEFT JOIN sys.schemas s ON t.schema_id=s.schema_id " & _
   "LEFT OUTER JOIN sysindexes i ON o.id = i.id WHERE (i.indid < 2) AND " & _
  "(o.xtype = 'U') AND (o.name <> 'dtproperties') ORDER BY o.name", "Błąd odczytu parametrów tabel", Nothing, 1500, Nothing) Then
                Dim j1 As Integer = 0
                Dim max_j1 As Integer
                max_j1 = sq.Rows.Count
                If zbiorcza = False Then
                    ProgressBar.Visible = True
                    MainStatusStrip.Refresh()
                    ProgressBar.Value = 100
                    ProgressBar.Value = 0
                    Update()
                    Refresh()

                    Application.DoEvents()
                    If DVgrid_log.Rows.Count > 0 Then
                        DVgrid_log.CurrentCell = DVgrid_log.Rows(DVgrid_log.Rows.Count - 1).Cells("MessageText")
                    End If
                    DVgrid_log.Refresh()
                    Me.Refresh()
                    Cursor = Cursors.WaitCursor
                    Application.DoEvents()
                End If
                Try
                    ' The connection is opened once here. Fill leaves an already open connection
                    ' open, so every per-table command shares it.
                    If cones.State <> System.Data.ConnectionState.Open Then
                        cones.Open()
                    End If
                    For Each CN In sq.Rows

                        If zbiorcza = False Then
                            ' For example, after 3 of 8 tables the bar shows Int(3 / 8 * 100) =
                            ' 37. With no tables the loop never runs, so a max_j1 of 0 is never
                            ' divided by.
                            ProgressBar.Value = Int(j1 / max_j1 * 100)
                        End If
                        Dim sqlDA As SqlDataAdapter
                        ' Passing the numeric object id avoids quoting the table name. NO_INFOMSGS
                        ' leaves only violation rows in the result.
                        sqlDA = New SqlDataAdapter("DBCC CHECKCONSTRAINTS (" + CN.Item("id").ToString.Trim + ") With ALL_CONSTRAINTS, ALL_ERRORMSGS, NO_INFOMSGS", cones)
                        sqlDA.SelectCommand.CommandTimeout = 7200
                        ' Columns are cleared as well as rows, so each Fill builds its schema from
                        ' the current table's result alone.
                        dbccs.Clear()
                        dbccs.Rows.Clear()
                        dbccs.Columns.Clear()
                        sqlDA.Fill(dbccs)
                        sqlDA.Dispose()
                        For Each CW In dbccs.Rows
                            If zbiorcza = False Then
                                CX = DtSQLRes.NewRow()
                                ' Table, Constraint and Where are the columns of the
                                ' CHECKCONSTRAINTS result. Where holds the condition that locates
                                ' the violating row.
                                CX.Item("MessageText") = "Tabela:  " + CW("Table") + " Constrait: " + CW("Constraint") + "  Błąd: " + CW("Where")
                                DtSQLRes.Rows.Add(CX)
                                If DVgrid_log.Rows.Count > 0 Then
                                    DVgrid_log.CurrentCell = DVgrid_log.Rows(DVgrid_log.Rows.Count - 1).Cells("MessageText")
                                End If
                                DVgrid_log.Refresh()
                            End If
                            Application.DoEvents()
                            ' Stopping is checked once per violation row, not once per table.
                            If DBPrzerwijProces = True Then
                                Return 5
                            End If
                            ' Each violation row adds one, so after the loop cntrl_total equals
                            ' the number of violations found.
                            cntrl_total = cntrl_total + 1
                        Next
                        j1 = j1 + 1
                    Next
                Catch ex As Exception
                    CW1 = DtSQLRes.NewRow()
                    CW1.Item("MessageText") = "  Błąd sprawdzania " + ex.Message
                    DtSQLRes.Rows.Add(CW1)
                    ' A failed check counts as an error, so it is not reported as a clean result.
                    cntrl_total = cntrl_total + 1
                End Try

                ' Zero violations give 0, any other count gives 2. For example, two violation rows
                ' give cntrl_total = 2 and a return value of 2.
                If cntrl_total = 0 Then
                    If zbiorcza = False Then
                        CX = DtSQLRes.NewRow()
                        CX.Item("MessageText") = "OK !!!  Nie wykryto błędów w spójności constraint. Spradź czy nie ma błędów wcześniej !"
                        DtSQLRes.Rows.Add(CX)
                    End If
                    operacja_ok = 0
                Else
                    operacja_ok = 2
                End If
            End If
        End If

        If zbiorcza = False Then
            If DVgrid_log.Rows.Count > 0 Then
                DVgrid_log.CurrentCell = DVgrid_log.Rows(DVgrid_log.Rows.Count - 1).Cells("MessageText")
            End If
            DVgrid_log.Refresh()
            Application.DoEvents()
        End If

        ' The connection is closed and the pools are cleared, so no pooled connection stays open
        ' on the checked database.
        cones.Close()
        cones.Dispose()
        sq.Dispose()
        dbccs.Dispose()

        Cursor = Cursors.Default
        System.Data.SqlClient.SqlConnection.ClearAllPools()
        If zbiorcza = False Then
            ProgressBar.Value = 0
            ProgressBar.Visible = False
            Refresh()
            Application.DoEvents()

        End If

        Return operacja_ok

    End Function


    ''' <summary>
    ''' Runs CHECKDB with REPAIR_REBUILD on the selected database, with the database held in
    ''' single-user mode for the repair.
    ''' </summary>
    Private Sub dbcc_rebuild_Click(sender As Object, e As EventArgs) Handles bt_dbcc_rebuild.Click
        Dim ret As Boolean
        Dim baza As String
        Dim db1 As String
        baza = cmb_db_SqlBaza.Text
        ' The WTrakcieOperacji flag keeps a second operation from starting while one is running.
        If WTrakcieOperacji = True Then Exit Sub
        DVgrid_log.ContextMenuStrip = CMnuBazySQL
        WTrakcieOperacji = True
        cmb_db_SqlBaza.Enabled = False
        ' This is the pre-step script. ROLLBACK IMMEDIATE rolls back other sessions' open
        ' transactions so single-user mode can be set. The name is not inside a string literal
        ' here, so only ] is doubled.
        db1 = "ALTER DATABASE [" + baza.Replace("]", "]]") + "] SET  SINGLE_USER WITH ROLLBACK IMMEDIATE" + NewLine(1) + "ALTER DATABASE [" + baza.Replace("]", "]]") + "] SET  SINGLE_USER"
        ' The call passes master, the pre-step script, the repair command (with ' doubled because
        ' it sits inside EXEC) and a post-step script that returns the database to multi-user.
        ret = sql_wykonaj_baza(RodzajRaportowaniaZakonczenia.Brak, RodzajBlokadyBazy.BrakBlokadyBazy, True, bt_dbcc_rebuild, "master", baza, db1, "EXEC ('DBCC CHECKDB ([" + baza.Replace("]", "]]").Replace("'", "''") + "], REPAIR_REBUILD) WITH TABLERESULTS, DATA_PURITY')", "ALTER DATABASE [" + baza.Replace("]", "]]") + "] SET  MULTI_USER WITH ROLLBACK IMMEDIATE" + NewLine(1) + "ALTER DATABASE [" + baza.Replace("]", "]]") + "] SET  MULTI_USER", False, False, False, True)
        Try
            ' A failure while laying out the columns is ignored, so the flag and the combo box are
            ' still reset.
            SetDBGridLogCol()
        Catch ex As Exception

        End Try

        WTrakcieOperacji = False

        cmb_db_SqlBaza.Enabled = True
        OdswiezDaneBazySQL(baza, True)
        ' The reminder to save the operation log appears only when sql_wykonaj_baza reports
        ' success.
        If ret Then
            MsgBox("Zrobione..." + NewLine(1) + vbCrLf + "!!!! UWAGA !!!!" + NewLine(1) + "Pamiętaj aby skopiować log operacji do osobnego pliku." + NewLine(1) + "Będzie przydatny przydatny przy późnijeszej analizie uszkodzeń.", vbInformation + MsgBoxStyle.OkOnly, "CynoZa")
        End If

    End Sub

    ''' <summary>
    ''' Works like dbcc_rebuild_Click but uses REPAIR_ALLOW_DATA_LOSS, which may delete data to fix
    ''' corruption. It passes BlokujGdyUzyta instead of BrakBlokadyBazy.
    ''' </summary>
    Private Sub bt_dbcc_data_loss_Click(sender As Object, e As EventArgs) Handles bt_dbcc_data_loss.Click
        Dim ret As Boolean
        Dim baza As String
        Dim db1 As String
        If WTrakcieOperacji = True Then Exit Sub
        DVgrid_log.ContextMenuStrip = CMnuBazySQL

        baza = cmb_db_SqlBaza.Text
        WTrakcieOperacji = True
        cmb_db_SqlBaza.Enabled = False
        db1 = "ALTER DATABASE [" + baza.Replace("]", "]]") + "] SET  SINGLE_USER WITH ROLLBACK IMMEDIATE" + NewLine(1) + "ALTER DATABASE [" + baza.Replace("]", "]]") + "] SET  SINGLE_USER"
        ret = sql_wykonaj_baza(RodzajRaportowaniaZakonczenia.Brak, RodzajBlokadyBazy.BlokujGdyUzyta, True, bt_dbcc_data_loss, "master", baza, db1, "EXEC ('DBCC CHECKDB ([" + baza.Replace("]", "]]").Replace("'", "''") + "], REPAIR_ALLOW_DATA_LOSS) WITH TABLERESULTS, DATA_PURITY')", "ALTER DATABASE [" + baza.Replace("]", "]]") + "] SET  MULTI_USER WITH ROLLBACK IMMEDIATE" + NewLine(1) + "ALTER DATABASE [" + baza.Replace("]", "]]") + "] SET  MULTI_USER", False, False, False, True)
        Try
            SetDBGridLogCol()
        Catch ex As Exception

        End Try

        WTrakcieOperacji = False

        cmb_db_SqlBaza.Enabled = True
        OdswiezDaneBazySQL(baza, True)
        If ret = True Then
            MsgBox("Zrobione..." + NewLine(1) + vbCrLf + "!!!! UWAGA !!!!" + NewLine(1) + "Pamiętaj aby skopiować log operacji do osobnego pliku." + NewLine(1) + "Będzie przydatny przydatny przy późnijeszej analizie uszkodzeń.", vbInformation + MsgBoxStyle.OkOnly, "CynoZa")
        End If

    End Sub

    ''' <summary>
    ''' Hides the iBlad grid column if one exists and stops at the first match. Any exception is
    ''' swallowed.
    ''' </summary>
    Private Sub DVUkryjiBladCol()
        Dim CON As DataGridViewColumn
        Try
            For Each CON In DVgrid_log.Columns
                If CON.Name = "iBlad" Then
                    CON.Visible = False
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
End Class
