' Rebuilds every index on each user table of one SQL Server database, optionally refreshing
' statistics with a full scan, and logs progress into SqlResultTable, which DVgrid_log shows.
' DB_ReindexStat opens its own connection through NewSqlConn, reads the table list, then issues
' one ALTER INDEX and optionally one UPDATE STATISTICS per table. With zbiorcza set it runs
' without prompting and keeps a single log row for the database, updating it in place. Otherwise
' it asks before working on a busy database, clears the log, shows a progress bar and adds one row
' per table. The DBPrzerwijProces flag is checked between tables to stop early.
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Math
Imports DbManLib

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Baza aktualizacja"
    ''' <summary>
    ''' Returns True only when every listed table was processed, which includes a database with no
    ''' user tables (0 = 0). It returns False when no connection is made, the user declines, the
    ''' table list fails, the run is stopped or any statement throws.
    ''' </summary>
    Private Function DB_ReindexStat(baza As String, UpdateStat As Boolean, zbiorcza As Boolean) As Boolean
        Dim dttable As New DataTable
        Dim conn As SqlConnection = NewSqlConn(baza, -1)
        If conn Is Nothing Then Return False
        SqlConnection.ClearAllPools()

        If Not zbiorcza Then
            'czy pracuje subiekt
            If pracuje_subiekt(conn, baza, False) Then
                ' The prompt appears only in single-database mode and only when pracuje_subiekt
                ' reports the database busy. The default button is No, and answering No closes the
                ' connection and returns False.
                If JR.Utils.GUI.Forms.FlexibleMessageBox.Show("<b>Baza danych jest używana</b>.<cr>Nie jest zalecane przeprowadzanie reindexowania,<cr>kiedy ktoś pracuje, z powodu dużego obciążenia serwera SQL.<cr><cr><b>Czy wykonać operację ?</b>", "CynoZa", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                    TipShowUni(db_reindex, ToolTip1, "Baza jest w użyciu", True, 1.5D)
                    conn.Close()
                    conn.Dispose()
                    Return False
                End If
            End If
        End If

        Dim cmd As SqlCommand
        Dim dtrow As DataRow
        Dim DtLineWynikSQLDB As DataRow = Nothing

        If Not zbiorcza Then
            DVgrid_log.Columns.Clear()
            DtWynikSQLClear(True)
            DVgrid_log.DataSource = Nothing
            ProgressBar.Visible = True
            ProgressBar.Value = 100
            ProgressBar.Value = 0
            ' Server info messages are routed to conn_InfoMessage only in single-database mode.
            AddHandler conn.InfoMessage, AddressOf conn_InfoMessage
            DVgrid_log.DataSource = SqlResultTable
            DVUkryjiBladCol()
        Else
            ' In batch mode one row per database is added here and then overwritten for each
            ' table, so the log keeps one line per database instead of one per table.
            DtLineWynikSQLDB = SqlResultTable.NewRow
            DtLineWynikSQLDB.Item("Wiadomość") = "Baza SQL: " & baza
            SqlResultTable.Rows.Add(DtLineWynikSQLDB)
            If DVgrid_log.Rows.Count > 0 Then DVgrid_log.CurrentCell = DVgrid_log.Rows(DVgrid_log.Rows.Count - 1).Cells("Wiadomość")
        End If

        Me.Update()
        Me.Refresh()

        DVgrid_log.Refresh()
        ' DoEvents plus a short sleep lets the grid and progress bar repaint before the catalogue
        ' query.
        Application.DoEvents()
        Threading.Thread.Sleep(50)

        'odczyt nazw
        If Not sql_Select(conn, True, dttable, "SELECT user_name(o.uid) as owner, o.name, o.crdate, i.rows, s.name as schem, o.id FROM sysobjects o " _
                                & "LEFT JOIN sys.tables T ON O.id=T.object_id " _
                                & "LEFT JOIN sys.schemas s ON t.schema_id=s.schema_id " _
                                & "LEFT OUTER JOIN sysindexes i ON o.id = i.id WHERE (i.indid < 2) " _
                                & "AND (o.xtype = 'U') AND (o.name <> 'dtproperties') ORDER BY o.name", "Błąd odczytu parametrów tabel", Nothing, 1500, Nothing) Then
            ' The query yields one row per user table. In sysindexes, indid 0 is a heap and 1 a
            ' clustered index, so indid < 2 drops nonclustered index rows that would duplicate
            ' tables. On failure only batch mode marks its database row with BŁĄD and iBlad = 1.
            If zbiorcza Then
                DtLineWynikSQLDB.Item("Wiadomość") = "Baza SQL: " & baza & "   BŁĄD"
                DtLineWynikSQLDB.Item("iBlad") = 1
            End If
            conn.Close()
            conn.Dispose()
            Return False
        End If

        ' bledy counts tables finished successfully, not errors; it drives both the progress
        ' percentage and the result.
        Dim bledy As Integer = 0
        Dim dataLen As Integer = dttable.Rows.Count

        Try

            If conn.State <> ConnectionState.Open Then conn.Open()
            cmd = New SqlCommand
            cmd.Connection = conn
            ' 7200 seconds gives each rebuild or statistics update up to two hours before a
            ' timeout exception ends the loop.
            cmd.CommandTimeout = 7200
            cmd.CommandType = CommandType.Text

            For Each dtrow In dttable.Rows
                If Not zbiorcza Then
                    ' Progress is finished tables over total, truncated: 3 of 12 done gives
                    ' Int(0.25 * 100) = 25. dataLen is at least 1 whenever the loop body runs.
                    ProgressBar.Value = CInt(Int((bledy / dataLen) * 100))
                End If
                ' Doubling ] keeps a name that contains brackets inside one quoted identifier,
                ' e.g. schema dbo and table a]b give [dbo].[a]]b].
                cmd.CommandText = "ALTER INDEX ALL ON [" + dtrow.Item("schem").ToString.Replace("]", "]]") + "].[" + dtrow.Item("name").ToString.Replace("]", "]]") + "] REBUILD"
                If Not zbiorcza Then
                    DtLineWynikSQLDB = SqlResultTable.NewRow
                    DtLineWynikSQLDB.Item("Wiadomość") = "Tabela: " + dtrow.Item("schem") + "." + dtrow.Item("name")
                    SqlResultTable.Rows.Add(DtLineWynikSQLDB)
                Else
                    DtLineWynikSQLDB.Item("Wiadomość") = "Baza SQL: " + baza + "  Tabela: " + dtrow.Item("schem") + "." + dtrow.Item("name")
                End If

                If DVgrid_log.Rows.Count > 0 Then DVgrid_log.CurrentCell = DVgrid_log.Rows(DVgrid_log.Rows.Count - 1).Cells("Wiadomość")
                DVgrid_log.Refresh()
                ' DoEvents lets queued UI input be processed, so DBPrzerwijProces is tested right
                ' after it, before the rebuild starts.
                Application.DoEvents()

                If DBPrzerwijProces Then
                    Dim DTrowLine As DataRow = SqlResultTable.NewRow
                    DTrowLine.Item("Wiadomość") = "PRZERWANO OPERACJĘ"
                    SqlResultTable.Rows.Add(DTrowLine)
                    If DVgrid_log.Rows.Count > 0 Then DVgrid_log.CurrentCell = DVgrid_log.Rows(DVgrid_log.Rows.Count - 1).Cells("Wiadomość")
                    cmd.Dispose()
                    conn.Close()
                    conn.Dispose()
                    Return False
                End If

                ' Runs synchronously; an exception here jumps to the Catch and leaves the
                ' remaining tables unprocessed.
                cmd.ExecuteNonQuery()

                If UpdateStat Then
                    cmd.CommandText = "UPDATE STATISTICS [" + dtrow.Item("schem").ToString.Replace("]", "]]") + "].[" + dtrow.Item("name").ToString.Replace("]", "]]") + "] WITH FULLSCAN"
                    cmd.ExecuteNonQuery()
                End If

                If Not zbiorcza Then
                    DtLineWynikSQLDB.Item("Wiadomość") = "Tabela: " + dtrow.Item("schem") + "." + dtrow.Item("name") + "..............OK"
                Else
                    DtLineWynikSQLDB.Item("Wiadomość") = "Baza SQL: " + baza + "  Tabela: " + dtrow.Item("schem") + "." + dtrow.Item("name") + "..............OK"
                End If
                ' Incremented only after the rebuild and any statistics update both succeed.
                bledy = bledy + 1

                If Not zbiorcza Then
                    If DVgrid_log.Rows.Count > 0 Then DVgrid_log.CurrentCell = DVgrid_log.Rows(DVgrid_log.Rows.Count - 1).Cells("Wiadomość")
                    DVgrid_log.Refresh()
                    Application.DoEvents()
                Else
                    DVgrid_log.Refresh()
                    Application.DoEvents()
                End If

                ' A stop requested during this table's work is honoured here, so the next table is
                ' not started.
                If DBPrzerwijProces Then
                    Dim DTRowline As DataRow = SqlResultTable.NewRow
                    DTRowline.Item("Wiadomość") = "PRZERWANO OPERACJĘ"
                    SqlResultTable.Rows.Add(DTRowline)
                    If DVgrid_log.Rows.Count > 0 Then DVgrid_log.CurrentCell = DVgrid_log.Rows(DVgrid_log.Rows.Count - 1).Cells("Wiadomość")
                    cmd.Dispose()
                    conn.Close()
                    conn.Dispose()
                    Return False
                End If
            Next
        Catch ex As Exception
            ' The error gets its own row flagged iBlad = 1; bledy stays below dataLen, so the
            ' function returns False after cleanup.
            DtLineWynikSQLDB = SqlResultTable.NewRow
            DtLineWynikSQLDB.Item("Wiadomość") = "  Błąd wykonania. " & ex.Message
            DtLineWynikSQLDB.Item("iBlad") = 1
            SqlResultTable.Rows.Add(DtLineWynikSQLDB)
        End Try

        conn.Close()
        conn.Dispose()
        dttable.Dispose()
        SqlConnection.ClearAllPools()
        Return bledy = dataLen
    End Function

#End Region
End Class
