' Restores SQL Server backup files into databases on the given connection and records each outcome
' in a log row shown in DVgrid_log. RestoreDB checks that the server can see the .bak file, reads
' its file list (and in batch mode its header for the database name), then decides whether to
' skip, cancel or run RESTORE DATABASE with MOVE targets under the data and log roots. After a
' successful restore it calls MapowanieInsCrystal to relink the InsCrystal user and
' SQLDB_NotLinkedLogin to report users left without a login. conn_InfoMessageRest has the
' InfoMessage handler signature; it turns progress messages into ProgressBar values and keeps the
' first error in DBSqlErrorMsg, which RestoreDB reads after the command ends, while the shared
' DBSqlDA field lets it cancel the running restore. DVGridLogKoloruj colours log rows by their
' iBlad code, 1 for an error and 2 for a warning.
Imports System.Data.SqlClient
Imports System.IO
Imports CynoZa.JR.Utils.GUI.Forms

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Deklaracja - elementy z TAB_DB"
#End Region

#Region "Deklaracja - elementy do obsługi SQL - TAB_sql"
#End Region

#Region "Deklaracje zmiennych i definicje funkcji lokalnych startowych"
#End Region

#Region "Procedury Restore"
    ''' <summary>
    ''' The row is added to SqlResultTable before any check so every early exit still leaves a
    ''' visible message. Baza is passed by value, so clearing or replacing it here never reaches the
    ''' caller, while DTBazyTmp is extended with each restored name.
    ''' </summary>
    Private Sub RestoreDB(ByRef MyConn As SqlConnection, ByRef rw As DataRow, BakFile As String, Baza As String, ByRef DTBazyTmp As DataTable, Katalog_Root_Log As String, Katalog_Root_Data As String, ByRef IsInsCrystal As Boolean)
        Dim Sql As String
        Dim dtpliki As New DataTable
        Dim dtfileExists As New DataTable
        Dim sLogical As String
        Dim sLog As String
        Dim idatas As Integer
        Dim ilog As Integer


        SqlResultTable.Rows.Add(rw)
        ' Only an explicit "File Exists" of 0 stops the restore; if the query fails or returns no
        ' rows, the check is skipped and the restore goes on.
        If sql_Select(MyConn, True, dtfileExists, "EXEC master..xp_fileexist " & str2sqlQuot(BakFile, False), "Błąd sprawdzania dostępu SQL do katalogu tymczasowego", Nothing, 1500, Nothing) Then
            If dtfileExists.Rows.Count > 0 Then
                If dtfileExists.Rows(0)("File Exists") = 0 Then
                    rw("Wiadomość") += "....Serwer SQL nie ma dostępu do pliku: "
                    rw("iBlad") = 1
                    Exit Sub
                End If
            End If
        End If


        ' Scrolls to the newest log row and pumps messages so the user sees the current file
        ' before the long restore starts.
        If DVgrid_log.Rows.Count > 0 Then
            DVgrid_log.CurrentCell = DVgrid_log.Rows(DVgrid_log.Rows.Count - 1).Cells("Wiadomość")
        End If
        DVgrid_log.Refresh()
        Application.DoEvents()

        sLogical = ""
        sLog = ""
        ' FILELISTONLY returns one row per file in the backup, with Type D for data, L for log and
        ' F for full-text; the counts let a later check accept only exactly one D, one L and no F,
        ' so a backup with two data files (idatas = 2) is reported as a bad backup file.
        If sql_Select(MyConn, True, dtpliki, "RESTORE FILELISTONLY FROM DISK =" & str2sqlQuot(BakFile, False), "Błąd odczytu danych z bazy SQL.", Nothing, 1500, Nothing) AndAlso dtpliki.Rows.Count > 0 Then
            idatas = 0
            ilog = 0
            Dim Ifile As Integer = 0

            For Each rwPliki As DataRow In dtpliki.Rows
                If rwPliki("Type") = "F" Then Ifile += 1
                If rwPliki("Type") = "D" Then
                    sLogical = rwPliki("LogicalName")
                    idatas += 1
                End If
                If rwPliki("Type") = "L" Then
                    sLog = rwPliki("LogicalName")
                    ilog += 1
                End If
            Next

            Dim BazaExist As Boolean = False

            ' In batch mode the target name comes from the backup header and must come from
            ' exactly one header row; outside batch mode Baza keeps the name the caller passed.
            If BatchModeCheckBox.Checked Then
                If sql_Select(MyConn, True, dtpliki, "RESTORE HEADERONLY FROM DISK =" & str2sqlQuot(BakFile, False), "Błąd odczytu danych z bazy SQL.", Nothing, 1500, Nothing) AndAlso dtpliki.Rows.Count = 1 Then
                    If Not IsDBNull(dtpliki.Rows(0).Item("Databasename")) AndAlso Not String.IsNullOrEmpty(dtpliki.Rows(0).Item("Databasename").ToString()) Then
                        Baza = dtpliki.Rows(0).Item("Databasename")
                        ' Ids below 3 check for an existing database of the same name: id 2
                        ' cancels without asking, the others ask the user. Higher ids skip the
                        ' check, and the REPLACE option then overwrites.
                        If cmbM_sql_overwrite.WybraneId < 3 Then
                            For Each da As DataRow In DTBazyTmp.Rows
                                ' This match is case-insensitive against the trimmed names in
                                ' DTBazyTmp.
                                If String.Compare(da(0).ToString().Trim(), Baza, True) = 0 Then
                                    ' System names are left out of the prompt because they are
                                    ' skipped further down anyway.
                                    If Not (String.Compare(Baza.ToUpper(), "MASTER") = 0 _
                                     Or String.Compare(Baza.ToUpper(), "MODEL") = 0 _
                                     Or String.Compare(Baza.ToUpper(), "MSDB") = 0 _
                                     Or String.Compare(Baza.ToUpper(), "TEMPDB") = 0) Then
                                        If cmbM_sql_overwrite.WybraneId = 2 OrElse FlexibleMessageBox.Show("Przy próbie przywrócenia bazy z pliku<cr>" & BakFile & "<cr>Baza o podanej nazwie istnieje: " & Baza & "<cr><cr><c><b>Czy ją nadpisać ?</b>", "Pytanie", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                                            ' Clearing Baza with BazaExist set makes the
                                            ' validation below report a cancellation instead of a
                                            ' broken backup.
                                            Baza = ""
                                            BazaExist = True
                                        End If
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                    Else
                        ' A header without a database name is treated like an unreadable backup.
                        Baza = ""
                    End If

                Else
                    Baza = "" 'Jeżeli nie ma w plku headera to oznacza że nie ma w niej bazy
                End If

            End If


            ' Active connections block the restore before the file checks are considered.
            If pracuje_subiekt(MyConn, Baza, True) Then
                rw("Wiadomość") += "....BŁĄD Są połączenia z bazą danych"
                rw("iBlad") = 1
            ElseIf String.IsNullOrEmpty(Baza) Or String.IsNullOrEmpty(sLog) Or String.IsNullOrEmpty(sLogical) Or ilog <> 1 Or idatas <> 1 Or Ifile <> 0 Then
                If BazaExist Then
                    rw("Wiadomość") += "....ANULOWANO. Baza istnieje"
                    rw("iBlad") = 1
                Else
                    rw("Wiadomość") += "....BŁĄD Błędny plik backupu lub nieobsługiwana wersja backupu w pliku bak"
                    rw("iBlad") = 1
                End If
            ElseIf String.Compare(Baza.ToUpper(), "MASTER") = 0 _
                    Or String.Compare(Baza.ToUpper(), "MODEL") = 0 _
                    Or String.Compare(Baza.ToUpper(), "MSDB") = 0 _
                    Or String.Compare(Baza.ToUpper(), "TEMPDB") = 0 Then
                ' System databases get a message but no iBlad code, so their row stays uncoloured.
                rw("Wiadomość") += "....Pominięto. Baza systemowa."
            Else
                Try
                    ' The name is bracket-quoted with ] doubled, and files go to <Baza>.mdf and
                    ' <Baza>_log.LDF, so "Sklep" becomes Sklep.mdf under the data root and
                    ' Sklep_log.LDF under the log root. FILE = 1 restores only the first backup
                    ' set, and STATS = 5 makes the server send progress messages every 5 percent
                    ' for the InfoMessage handler.
                    Sql = "RESTORE DATABASE [" & Replace(Baza, "]", "]]") & "] FROM DISK = " & str2sqlQuot(BakFile, False) & " WITH  FILE = 1, " & _
                          " MOVE " & str2sqlQuot(sLogical, False) & " TO " & str2sqlQuot(Path.Combine(Katalog_Root_Data, Baza & ".mdf"), False) & ", " & _
                          " MOVE " & str2sqlQuot(sLog, False) & " TO " & str2sqlQuot(Path.Combine(Katalog_Root_Log, Baza & "_log.LDF"), False) & ", " & _
                          " NOUNLOAD,  STATS = 5, REPLACE"
                    ' DBSqlErrorMsg is cleared first so only errors from this command count. The
                    ' command goes into the DBSqlDA field so the InfoMessage handler can cancel
                    ' it.
                    DBSqlErrorMsg = ""
                    DBSqlDA = New SqlClient.SqlCommand
                    With DBSqlDA
                        .Connection = MyConn
                        ' 7200 seconds gives the restore up to two hours.
                        .CommandTimeout = 7200
                        .CommandType = CommandType.Text
                        .CommandText = Sql
                        Try
                            .ExecuteNonQuery()
                        Finally
                            ' The Finally block always disposes the command and clears the field,
                            ' even when the restore throws, so a later cancel request never
                            ' reaches a disposed command; the exception still goes to the outer
                            ' Catch.
                            .Dispose()
                            DBSqlDA = Nothing
                        End Try
                    End With

                    ' Success needs both no exception and no error captured by the InfoMessage
                    ' handler during the command.
                    If String.IsNullOrEmpty(DBSqlErrorMsg) Then

                        ' Adding the name to DTBazyTmp makes later files in the same run see this
                        ' database as existing.
                        Dim RwTmp As DataRow = DTBazyTmp.NewRow
                        RwTmp(0) = Baza
                        DTBazyTmp.Rows.Add(RwTmp)
                        rw("Wiadomość") += "....OK"

                        'jeżeli dB ma InsCrystal to mapuj użytkownika

                        Select Case MapowanieInsCrystal(MyConn, Baza, IsInsCrystal)
                            ' A failed mapping sets iBlad to 2 only when no nonzero code is
                            ' already there, so a warning never replaces an error code of 1.
                            Case -1
                                rw("Wiadomość") += "....Mapowanie InsCrystal...BŁĄD"
                                If Not IsDBNull(rw("iBlad")) AndAlso rw("iBlad") <> 0 Then
                                Else
                                    rw("iBlad") = 2
                                End If
                            Case 1
                                rw("Wiadomość") += "....Mapowanie InsCrystal...OK"
                            Case Else
                        End Select

                        ' Names come without SIDs; db_sql_gttelemetry_user is left out, and the
                        ' rest are joined with ", ". If the lookup fails, its single error text is
                        ' listed the same way.
                        Dim users As String = ""
                        For Each user As String In SQLDB_NotLinkedLogin(Baza, MyConn, True)
                            If String.Compare(user, "db_sql_gttelemetry_user") <> 0 Then
                                users += If(String.IsNullOrEmpty(users), "", ", ") + user
                            End If
                        Next

                        If Not String.IsNullOrEmpty(users) Then
                            rw("Wiadomość") += "....BŁĄD mapowania użytkowników SQL: " & users
                            If Not IsDBNull(rw("iBlad")) AndAlso rw("iBlad") <> 0 Then
                            Else
                                rw("iBlad") = 2
                            End If
                        End If

                    Else
                        rw("Wiadomość") += "....BŁĄD " & DBSqlErrorMsg
                        rw("iBlad") = 1
                    End If
                Catch ex As Exception
                    ' Exceptions from ExecuteNonQuery, a cancelled restore included, land here.
                    rw("Wiadomość") += "....BŁĄD " & ex.Message
                    rw("iBlad") = 1
                End Try
            End If
        Else
            ' Reached when FILELISTONLY fails or lists no files.
            rw("Wiadomość") += "....BŁĄD odczytu nagłówka archiwizacji"
            rw("iBlad") = 1
        End If
        ' Colours are refreshed after each file so the grid reflects the new row.
        Call DVGridLogKoloruj()
    End Sub

    ''' <summary>
    ''' Returns True only when a server login named InsCrystal exists; a failed query counts as not
    ''' found.
    ''' </summary>
    Private Function CheckInsCrystal(ByVal myconn As SqlClient.SqlConnection) As Boolean
        Dim Res As Boolean = False
        Dim dtTmp As New DataTable

        If sql_Select(myconn, True, dtTmp, "SELECT * FROM sys.syslogins WHERE name = N'InsCrystal'", Nothing, Nothing, 1500, Nothing) Then
            If dtTmp.Rows.Count > 0 Then Res = True
        End If

        Return Res
    End Function

    Private Function MapowanieInsCrystal(ByVal myconn As SqlClient.SqlConnection, ByVal DbBaza As String, ByRef IsInsCrystal As Boolean) As Integer
        Dim Res As Integer = -1
        Dim dtTmp As New DataTable

        Dim Sql As String = "USE [" & Replace(DbBaza, "]", "]]") & "]" & NewLine(1)
        Sql &= "DECLARE @USR INT" & NewLine(1)
        Sql &= "SET @USR = 0" & NewLine(1)
        Sql &= "if (Exists(select value from sys.extended_properties where class_desc = 'DATABASE' and name = 'inspdm' and LTRIM (RTRIM (CAST (value as varchar))) = 'true') OR "
        Sql &= "Exists(select value from sys.extended_properties where class_desc = 'DATABASE' and name = 'inspdmQuattro' and LTRIM (RTRIM (CAST (value as varchar))) = 'true') OR "
        Sql &= "Exists(select value from sys.extended_properties where class_desc = 'DATABASE' and name = 'insbrpdm' and LTRIM (RTRIM (CAST (value as varchar))) = 'true')) " & NewLine(1)
        Sql &= "BEGIN" & NewLine(1)
        ' An orphaned user is one whose sid has no row in master.sys.syslogins (l.sid IS NULL
        ' after the RIGHT OUTER JOIN); SQL and application roles are excluded.
        Sql &= "  SET @USR = CASE WHEN 'INSCRYSTAL' IN (SELECT UPPER(u.name) as UserName FROM master.sys.syslogins AS l RIGHT OUTER JOIN sys.sysusers AS u ON l.sid = u.sid WHERE (l.sid IS NULL) AND (u.issqlrole <> 1) AND (u.isapprole <> 1) AND u.name LIKE 'InsCrystal') THEN 1 ELSE 0 END" & NewLine(1)
        Sql &= "  IF (@USR =1 ) " & NewLine(1)
        Sql &= "  BEGIN" & NewLine(1)
        Sql &= "  BEGIN TRY" & NewLine(1)
        ' CREATE LOGIN is added only when the caller reports no InsCrystal login and WersjaSQL is
        ' at least 10.5. The Case branch picks the hashed password and language for that version;
        ' a version matched by no Case adds nothing, so ALTER USER then relies on an existing
        ' login and otherwise fails into CATCH.
        If Not IsInsCrystal AndAlso Convert.ToDouble(WersjaSQL) >= 10.5 Then
            Select Case WersjaSQL
                Case 10.5D
                    Sql &= "     CREATE LOGIN [InsCrystal] WITH PASSWORD = <INSCRYSTAL_PASSWORD_HASH_SQL105> HASHED, DEFAULT_DATABASE=[master], DEFAULT_LANGUAGE=[us_english], CHECK_EXPIRATION=OFF, CHECK_POLICY=ON; ALTER LOGIN [InsCrystal] ENABLE;   " & NewLine(1)
                Case 11
                    Sql &= "     CREATE LOGIN [InsCrystal] WITH PASSWORD = <INSCRYSTAL_PASSWORD_HASH_SQL11> HASHED, DEFAULT_DATABASE=[master], DEFAULT_LANGUAGE=[polish], CHECK_EXPIRATION=OFF, CHECK_POLICY=ON; ALTER LOGIN [InsCrystal] ENABLE;  " & NewLine(1)
                Case 12
                    Sql &= "     CREATE LOGIN [InsCrystal] WITH PASSWORD = <INSCRYSTAL_PASSWORD_HASH_SQL12> HASHED, DEFAULT_DATABASE=[master], DEFAULT_LANGUAGE=[polish], CHECK_EXPIRATION=OFF, CHECK_POLICY=ON; ALTER LOGIN [InsCrystal] ENABLE;  " & NewLine(1)
                Case 13
                    Sql &= "     CREATE LOGIN [InsCrystal] WITH PASSWORD = <INSCRYSTAL_PASSWORD_HASH_SQL13> HASHED, DEFAULT_DATABASE=[master], DEFAULT_LANGUAGE=[polish], CHECK_EXPIRATION=OFF, CHECK_POLICY=ON; ALTER LOGIN [InsCrystal] ENABLE;  " & NewLine(1)
                Case 14
                    Sql &= "     CREATE LOGIN [InsCrystal] WITH PASSWORD = <INSCRYSTAL_PASSWORD_HASH_SQL14> HASHED, DEFAULT_DATABASE=[master], DEFAULT_LANGUAGE=[polish], CHECK_EXPIRATION=OFF, CHECK_POLICY=ON; ALTER LOGIN [InsCrystal] ENABLE;  " & NewLine(1)
                Case 15, 16, 17
                    Sql &= "     CREATE LOGIN [InsCrystal] WITH PASSWORD = <INSCRYSTAL_PASSWORD_HASH_SQL15> HASHED, DEFAULT_DATABASE=[master], DEFAULT_LANGUAGE=[polish], CHECK_EXPIRATION=OFF, CHECK_POLICY=ON; ALTER LOGIN [InsCrystal] ENABLE;  " & NewLine(1)
            End Select
        End If
        ' ALTER USER WITH LOGIN links the user to the login's SID, which ends the orphaned state.
        Sql &= "     ALTER USER [InsCrystal] WITH LOGIN = [InsCrystal]" & NewLine(1)
        Sql &= "  END TRY" & NewLine(1)
        Sql &= "  BEGIN CATCH" & NewLine(1)
        Sql &= "    SET @USR = -1" & NewLine(1)
        Sql &= "  END CATCH" & NewLine(1)
        Sql &= "  END" & NewLine(1)
        Sql &= "END " & NewLine(1)
        Sql &= "SELECT @USR as Wyn" & NewLine(1)

        If sql_Select(myconn, True, dtTmp, Sql, Nothing, Nothing, 1500, Nothing) Then
            ' The column is created as Wyn; the lookup by "wyn" works because DataTable column
            ' names are matched without regard to case.
            If dtTmp.Rows.Count > 0 Then Res = dtTmp.Rows(0).Item("wyn")
        End If

        Return Res
    End Function

    ''' <summary>
    ''' Messages below severity 10 are informational. A restore progress line begins with the
    ''' number, so "35 percent processed." splits into "35" and sets the bar to 35. Higher
    ''' severities are errors, and only the first one is kept.
    ''' </summary>
    Public Sub conn_InfoMessageRest(sender As System.Object, e As System.Data.SqlClient.SqlInfoMessageEventArgs)
        Dim sData As String
        Dim sload As String()
        Dim procent As Integer


        For Each err As SqlError In e.Errors

            If err.Class < 10 Then
                'Message
                If Not (IsDBNull(err.Message) OrElse err.Message Is Nothing) AndAlso err.Message.Contains("percent") Then
                    sData = err.Message
                    sload = sData.Split(New Char() {" "c})
                    ' The 0–100 check keeps text that is not a percentage out of the bar.
                    If sload.Length > 0 AndAlso IsNumeric(sload(0)) AndAlso Int32.TryParse(sload(0), procent) AndAlso procent >= 0 And procent <= 100 Then
                        ProgressBar.Value = procent
                    End If
                End If

            Else
                If String.IsNullOrEmpty(DBSqlErrorMsg) Then DBSqlErrorMsg = If(err.Message Is Nothing OrElse IsDBNull(err.Message), "Bład nieznany", err.Message)
            End If
        Next err
        ' Pumping messages here lets a stop request be set mid-restore. When DBPrzerwijProces is
        ' set and a command is running, it is cancelled, and any exception from Cancel is ignored.
        Application.DoEvents()
        If DBPrzerwijProces AndAlso DBSqlDA IsNot Nothing Then
            Try
                DBSqlDA.Cancel()
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Lists database users that have no matching server login, leaving out roles and the built-in
    ''' users named in the WHERE clause. A given connection is used as is; otherwise NewSqlConn
    ''' opens one that is closed here. The result is empty when none are found, names with "
    ''' SID=0x…" when BezSID is False, or one error text on failure.
    ''' </summary>
    Private Function SQLDB_NotLinkedLogin(ByVal baza As String, Optional ByVal myConnSQL As SqlClient.SqlConnection = Nothing, Optional ByVal BezSID As Boolean = False) As String()
        Dim Res As String() = New String() {}
        Dim dtTmp As New DataTable, myconn As SqlClient.SqlConnection
        Dim SID() As Byte, sSid As String, i As Integer, j As Integer
        Dim Sql As String = "USE [" & Replace(baza, "]", "]]") & "]"

        Sql &= "SELECT u.name as UserName, U.sid as UserSID FROM master.sys.syslogins AS l RIGHT OUTER JOIN sys.sysusers AS u ON l.sid = u.sid "
        Sql &= "WHERE (l.sid IS NULL) AND (u.issqlrole <> 1) AND (u.isapprole <> 1) AND (u.name <> 'INFORMATION_SCHEMA') AND (u.name <> 'guest') AND "
        Sql &= "(u.name <> 'sys') AND (u.name <> 'dbo') AND (u.name <> 'system_function_schema')"

        Try
            If myConnSQL Is Nothing Then
                myconn = NewSqlConn(baza, -1)
            Else
                myconn = myConnSQL
            End If
            If myconn.State <> ConnectionState.Open Then myconn.Open()

            If Not sql_Select(myconn, True, dtTmp, Sql, Nothing, Nothing, 1500, Nothing) Then
                ' Only a connection opened by this function is closed; the caller's connection
                ' stays open.
                If myConnSQL Is Nothing Then myconn.Close() : myconn.Dispose()
                Return New String() {"Bład odczytu niezmapowanych użytkowników bazy danych."}
            End If
            If myConnSQL Is Nothing Then myconn.Close() : myconn.Dispose()

            For i = 0 To dtTmp.Rows.Count - 1
                ' The array grows by one element per row while keeping earlier entries.
                ReDim Preserve Res(i)
                sSid = ""
                ' The type check skips DBNull SIDs. Each byte becomes two hex digits, so bytes {1,
                ' 171} give "  SID=0x01AB".
                If (dtTmp.Rows(i).Item("UserSID").GetType().ToString() = "System.Byte[]") Then
                    SID = dtTmp.Rows(i).Item("UserSID")
                    If SID.Length > 0 Then
                        sSid = "  SID=0x"
                        For j = 0 To SID.Length - 1
                            sSid &= SID(j).ToString("X2")
                        Next
                    End If
                End If
                Res(i) = dtTmp.Rows(i).Item("UserName") & If(BezSID, "", sSid)

            Next
            dtTmp.Dispose()
        Catch ex As Exception
            Res = New String() {"Bład odczytu niezmapowanych użytkowników bazy danych. Opis błędu:  " & ex.Message}
        End Try

        Return Res
    End Function

    ''' <summary>
    ''' Colouring only runs when both iBlad and Wiadomość columns exist. Code 1 turns the message
    ''' cell light pink and 2 light yellow; any other value leaves the cell's current colour, and
    ''' all exceptions are swallowed.
    ''' </summary>
    Private Sub DVGridLogKoloruj()
        Dim n As Integer = 0
        Dim cn As DataGridViewColumn
        'Sprawdź czy kolumny poprawne
        Try
            For Each cn In DVgrid_log.Columns
                If cn.Name = "iBlad" OrElse cn.Name = "Wiadomość" Then n += 1
            Next
            If n <> 2 Then Exit Sub
        Catch ex As Exception
            Exit Sub
        End Try

        Try
            'Koloruj
            For Each gr As DataGridViewRow In DVgrid_log.Rows
                If Not IsDBNull(gr.Cells("iBlad").Value) Then
                    If gr.Cells("iBlad").Value = 1 Then 'Błąd              
                        gr.Cells("Wiadomość").Style.BackColor = Color.LightPink
                    End If
                    If gr.Cells("iBlad").Value = 2 Then 'Błąd              
                        gr.Cells("Wiadomość").Style.BackColor = Color.LightYellow
                    End If
                End If
            Next

        Catch ex As Exception

        End Try
    End Sub
#End Region

End Class
