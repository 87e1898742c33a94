' Connects the import screen to an external data source and fills its pick-lists. The source can
' be a spreadsheet, .dbf, .csv or .mdb file, a SQL Server instance, or a raw OLE DB or ODBC
' connection string. The login button dispatches on the chosen source kind. File and
' connection-string sources go through IKT_LoadTabeleDB, which opens a short-lived connection,
' lists its tables and views into cmb_ikt_tabela and closes it. SQL Server logins list databases
' into cmb_ikt_baza instead. IKT_SqlZalogowano records whether that step worked and gates the
' connect button, which reads dictionaries from the chosen target company, loads the source data
' and offers its columns; later edits reset the connected state.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO

Imports System.Text
Imports System.Xml
Imports System.Math

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rodzaj selects how Plik is read: 0 means a file path whose extension picks the provider, 1
    ''' means an OLE DB connection string and 2 means an ODBC connection string. Returns True only
    ''' when the table and view names were read into cmb_ikt_tabela; every failure shows a tip or
    ''' error box itself and returns False.
    ''' </summary>
    Private Function IKT_LoadTabeleDB(Plik As String, Rodzaj As Byte) As Boolean
        Dim ConString As String = ""
        Dim oleDBConnection As OleDbConnection = Nothing
        Dim objOdbcConnection As System.Data.Odbc.OdbcConnection = Nothing
        Dim DTShemaConTab As New DataTable
        Dim DTShemaViewTab As New DataTable
        Dim ext As String = ""

        Dim CSVSchemePath As String = ""

        Dim CSVSchemeWrited As Boolean = False

        Dim rv As Boolean
        ' The array has four slots (0 to 3), matching the restriction order catalog, schema, table
        ' name, table type of the OLE DB Tables schema, so only TABLE_TYPE is filtered.
        Dim myRestrictions(3) As String
        myRestrictions(3) = "TABLE"
        Dim myRestrictions2(3) As String
        myRestrictions2(3) = "VIEW"

        ' Only file sources are checked for existence, and any exception from trimming or checking
        ' the path is reported as an over-long path and ends the call with False.
        Try
            If Rodzaj = 0 AndAlso Not IO.File.Exists(Plik.Trim) Then
                tipshowtbc(bt_ikt_login, "Brak pliku", True)
                Return False
            End If
        Catch ex As Exception
            tipshowtbc(bt_ikt_login, "Za długa scieżka pliku", True)
            Return False
        End Try

        Select Case Rodzaj

            Case 0
                ' The extension is upper-cased so that, for example, ".xlsx" and ".XLSX" reach the
                ' same branch.
                ext = IO.Path.GetExtension(Plik.Trim).ToUpper
                Select Case ext
                    Case ".XLSX" 'Windows.Forms.ApplicationException: Reason: Microsoft.ACE.OLEDB.12.0 nie jest dostępny na tym komputerze.
                        ' HDR=YES takes the first row as column names, IMEX=1 reads mixed-type
                        ' columns as text, and MaxScanRows sets how many rows are scanned to guess
                        ' column types.
                        ConString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & NameConnStr(Plik.Trim) & ";" & _
                        "Extended Properties=""Excel 12.0 Xml;HDR=YES;IMEX=1;MaxScanRows=6000"";"
                    Case ".XLS"
                        ConString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & NameConnStr(Plik.Trim) & ";" &
                        "Extended Properties=""Excel 8.0;HDR=Yes;MaxScanRows=6000;IMEX=1"";Persist Security Info=False"
                    Case ".DBF"
                        ' For .dbf files the data source is the folder, so every .dbf in it
                        ' appears as a table; this is why the table matching the file name is
                        ' selected further down.
                        ConString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & NameConnStr(System.IO.Path.GetDirectoryName(Plik.Trim())) & ";" & _
                              "Extended Properties=dBASE III;User ID=Admin;Password=;"

                    Case ".CSV"

                        'Plik Schema schemat dla pliku CSV powinien być utworzony w tym samym folderze co plik dane
                        Try
                            ' The text driver reads its settings from schema.ini in the data
                            ' folder, so any existing file there is deleted and replaced, and the
                            ' one written here is removed again at the end of the function.
                            CSVSchemePath = IO.Path.Combine(IO.Path.GetDirectoryName(Plik.Trim), "schema.ini")

                            If System.IO.File.Exists(CSVSchemePath) Then System.IO.File.Delete(CSVSchemePath)

                            ' The file is written in code page 1250 and overwritten rather than
                            ' appended.
                            Dim SWriter As New IO.StreamWriter(CSVSchemePath, False, System.Text.Encoding.GetEncoding(1250))
                            Dim dell As String

                            ' Delimiter mapping: "tab" in any case gives TabDelimited, "," or an
                            ' empty box gives CSVDelimited, and anything else is passed through,
                            ' so ";" becomes "Delimited (;)".
                            If StrComp(tx_ikt_csv.Text.Trim.ToUpper, "TAB") = 0 Then
                                dell = "TabDelimited"
                            ElseIf StrComp(tx_ikt_csv.Text.Trim.ToUpper, ",") = 0 Or String.IsNullOrEmpty(tx_ikt_csv.Text.Trim) Then
                                dell = "CSVDelimited"
                            Else
                                dell = "Delimited (" & tx_ikt_csv.Text.Trim & ")"
                            End If

                            ' The section header is the bare file name, for example [dane.csv],
                            ' because the driver matches sections to files inside the folder.
                            SWriter.WriteLine("[" & IO.Path.GetFileName(Plik.Trim) & "]")
                            SWriter.WriteLine("CharacterSet = ANSI")
                            SWriter.WriteLine("Format = " & dell)
                            SWriter.WriteLine("MaxScanRows = 500")
                            SWriter.WriteLine("ColNameHeader = True")

                            SWriter.Close()

                            ' Only when this flag is set does the cleanup at the end delete
                            ' schema.ini; if writing failed, the connection is still attempted
                            ' without it.
                            CSVSchemeWrited = True

                        Catch ex2 As Exception
                            CSVSchemeWrited = False
                        End Try

                        ' As with .dbf, the data source is the folder, and the CSV file itself is
                        ' listed as a table.
                        ConString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & NameConnStr(System.IO.Path.GetDirectoryName(Plik.Trim())) & ";" & _
                              "Extended Properties=""Text;HDR=Yes;FMT=Delimited"";" & _
                              "Persist Security Info=False"

                        'https://www.connectionstrings.com/ace-oledb-12-0/

                    Case ".MDB"
                        ' A database password is added only when tx_ikt_pass has text; otherwise
                        ' the file is opened without one.
                        ConString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & NameConnStr(Plik.Trim) & ";" & If(String.IsNullOrEmpty(tx_ikt_pass.Text), "Persist Security Info=False", "Jet OLEDB:Database Password=" & NameConnStr(tx_ikt_pass.Text)) & ";"
                    Case Else
                        tipshowtbc(tx_ikt_nazwa, "Nie obsługiwany plik", True)
                        Return False
                End Select

            ' Connection-string sources use Plik verbatim, so no extension check or schema file is
            ' involved.
            Case 1
                ConString = Plik
            Case 2
                ConString = Plik
        End Select

        ' Exactly one connection object is created, OLE DB for kinds 0 and 1 and ODBC for kind 2;
        ' the cleanup blocks below test the same conditions.
        Try
            If Rodzaj = 0 Or Rodzaj = 1 Then
                oleDBConnection = New OleDb.OleDbConnection
                oleDBConnection.ConnectionString = ConString
                oleDBConnection.Open()
            End If

            If Rodzaj = 2 Then
                objOdbcConnection = New System.Data.Odbc.OdbcConnection
                objOdbcConnection.ConnectionString = ConString
                objOdbcConnection.Open()
            End If

        Catch ex As Exception

            ' A missing provider is recognised only by its name appearing in the exception
            ' message. The user then gets install instructions and the browser is opened on the
            ' download page. A failure to start the browser is ignored.
            If ex.Message.Contains("Microsoft.ACE.OLEDB.12.0") Then
                blad("~Na tym komputerze nie ma zainstalowanego porawnego pakietu umożlwiającego import plików XLSX. Pakiet można bezpłatnie pobrać ze strony Microsoftu." & vbCrLf & NewLine(1) &
                         "Pakiet nazywa się: Microsoft Access Database Engine 2010 Redistributable (plik o nazwie: AccessDatabaseEngine.exe). Należy pobrać wersję 32-bitową." & vbCrLf & NewLine(1) &
                         "Pakiet jest dostępny na stronie: https://www.microsoft.com/en-us/download/details.aspx?id=13255" & NewLine(1) & NewLine(1), ex, Nothing, Nothing)

                Try
                    System.Diagnostics.Process.Start("https://www.microsoft.com/en-us/download/details.aspx?id=13255")
                Catch ex1 As Exception

                End Try
            Else
                blad("~Bład dostępu do pliku.", ex, Nothing, Nothing)
            End If

            ' Nothing was opened when control reaches here, so returning without the cleanup
            ' leaves no open connection; a schema.ini written for a CSV, however, stays in the
            ' folder.
            Return False
        End Try

        Try
            ' The list is emptied first, so a failure while reading the schema leaves it empty
            ' rather than showing the previous source's tables.
            cmb_ikt_tabela.Items.Clear()

            If (Rodzaj = 0 Or Rodzaj = 1) AndAlso Not oleDBConnection Is Nothing Then
                ' OLE DB needs two calls, one per TABLE_TYPE restriction, and both results go into
                ' one list with tables before views.
                DTShemaConTab = oleDBConnection.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, myRestrictions)
                DTShemaViewTab = oleDBConnection.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, myRestrictions2)
            End If

            If Rodzaj = 2 And Not objOdbcConnection Is Nothing Then
                ' ODBC returns tables and views as separate schema collections; both expose
                ' TABLE_NAME, so the loops below serve either provider.
                DTShemaConTab = objOdbcConnection.GetSchema("Tables")
                DTShemaViewTab = objOdbcConnection.GetSchema("Views")
            End If

            ' Rows with a DBNull or empty TABLE_NAME are skipped, and names are trimmed before
            ' being listed.
            For Each row As DataRow In DTShemaConTab.Rows
                If Not IsDBNull(row("TABLE_NAME")) AndAlso row("TABLE_NAME").ToString.Length > 0 Then
                    cmb_ikt_tabela.Items.Add(row("TABLE_NAME").ToString.Trim)
                End If
            Next

            For Each row As DataRow In DTShemaViewTab.Rows
                If Not IsDBNull(row("TABLE_NAME")) AndAlso row("TABLE_NAME").ToString.Length > 0 Then
                    cmb_ikt_tabela.Items.Add(row("TABLE_NAME").ToString.Trim)
                End If
            Next

            ' For a .dbf the folder listing is searched case-insensitively for the file's own
            ' name, so C:\d\KLIENCI.dbf selects "klienci"; if nothing matches, nothing is
            ' selected. Other sources select the first entry when the list isn't empty.
            If Rodzaj = 0 AndAlso ext = ".DBF" Then

                For i As Integer = 0 To cmb_ikt_tabela.Items.Count - 1
                    If String.Compare(cmb_ikt_tabela.Items(i).ToString.ToUpper, System.IO.Path.GetFileNameWithoutExtension(Plik).ToString.ToUpper) = 0 Then
                        cmb_ikt_tabela.SelectedIndex = i
                        Exit For
                    End If
                Next

            Else
                If cmb_ikt_tabela.Items.Count > 0 Then
                    cmb_ikt_tabela.SelectedIndex = 0
                End If
            End If

            rv = True

        Catch ex As Exception
            blad("~Bład odczytu dostępnych tabel", ex, Nothing, Nothing)
            rv = False
        End Try


        ' Connections are closed whether or not the table list was read, and errors while closing
        ' are swallowed so they can't change the result.
        If (Rodzaj = 0 Or Rodzaj = 1) AndAlso Not oleDBConnection Is Nothing Then
            Try
                oleDBConnection.Close()
                oleDBConnection.Dispose()
            Catch ex As Exception

            End Try
        End If


        If Rodzaj = 2 And Not objOdbcConnection Is Nothing Then
            Try
                objOdbcConnection.Close()
                objOdbcConnection.Dispose()
            Catch ex As Exception

            End Try
        End If

        ' The temporary schema.ini is deleted only when this call wrote it.
        Try
            If CSVSchemeWrited AndAlso Not String.IsNullOrEmpty(CSVSchemePath) AndAlso IO.File.Exists(CSVSchemePath) Then
                IO.File.Delete(CSVSchemePath)
            End If
        Catch ex As Exception

        End Try

        Return rv
    End Function

    ''' <summary>
    ''' Dispatches on the source kind: 0 picks a file, 1 logs in to SQL Server, 2 treats
    ''' tx_ikt_nazwa as an OLE DB connection string and 3 as an ODBC one. Nothing happens while
    ''' WTrakcieOperacji is set.
    ''' </summary>
    Private Sub bt_ikt_login_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_ikt_login.Click
        If WTrakcieOperacji Then Exit Sub
        If cmb_ikt_ZrodloDanych.SelectedIndex < 0 Then
            TipShowUni(cmb_ikt_ZrodloDanych, ToolTip1, "Wybierz źródło danych", True, 1.5D)
            Exit Sub
        End If
        Select Case cmb_ikt_ZrodloDanych.SelectedIndex

            Case 0 'Plik CSV txt xls
                Dim t1 As New OpenFileDialog

                ' The dialog starts in the folder of the current path, falling back to C:\ when
                ' the box is empty or its text isn't a usable path.
                If String.IsNullOrEmpty(tx_ikt_nazwa.Text.Trim) Then
                    t1.InitialDirectory = "C:\"
                Else
                    Try
                        t1.InitialDirectory = System.IO.Path.GetDirectoryName(tx_ikt_nazwa.Text.Trim)
                    Catch ex As Exception
                        t1.InitialDirectory = "C:\"
                    End Try
                End If

                t1.Filter = "Wszystkie pliki (*.*)|*.*|Pliki dbf (*.dbf)|*.dbf|Pliki Excel (*.xls,*.xlsx)|*.xls*|Pliki CSV (*.csv)|*.csv|Pliki Access (*.mdb)|*.mdb"
                ' FilterIndex is 1-based, so 1 selects "all files".
                t1.FilterIndex = 1
                t1.RestoreDirectory = True
                t1.Title = "Wybierz plik do importu danych"

                If t1.ShowDialog = Windows.Forms.DialogResult.OK AndAlso t1.FileName.Trim.Length > 0 Then
                    tx_ikt_nazwa.Text = t1.FileName.Trim
                    Try
                        If IO.File.Exists(tx_ikt_nazwa.Text) Then
                            ' The login flag follows the table-listing result; if the chosen file
                            ' vanished before this check, the flag keeps its previous value.
                            IKT_SqlZalogowano = IKT_LoadTabeleDB(tx_ikt_nazwa.Text, 0)
                            If Not IKT_SqlZalogowano Then tipshowtbc(bt_ikt_login, "Błąd połączenia", True)
                        End If
                    Catch ex As Exception
                        blad("~Bład dostępu do pliku", ex, Nothing, Nothing)
                    End Try
                End If
                t1.Dispose()

            Case 1 'SQL Server
                ' A server name is always required, and a login only when Windows authentication
                ' is off; an empty password is allowed.
                If tx_ikt_nazwa.Text.Trim.Length < 1 OrElse (tx_ikt_login.Text.Trim.Length < 1 And Not ch_ikt_winauth.Checked) Then
                    tipshowtbc(bt_ikt_login, "Uzupełnij dane do logowania", True)
                    Exit Sub
                End If


                Dim MySQLConnection As System.Data.SqlClient.SqlConnection = Nothing

                Try
                    ' The empty database= leaves the login's default database in effect. The
                    ' checkbox chooses between integrated security and uid/pwd, and each value
                    ' goes through NameConnStr before being embedded.
                    MySQLConnection = New System.Data.SqlClient.SqlConnection("server=" & NameConnStr(tx_ikt_nazwa.Text.Trim) & ";" + IIf(ch_ikt_winauth.Checked, "Integrated Security=SSPI", "uid=" & NameConnStr(tx_ikt_login.Text.Trim) & ";pwd=" & NameConnStr(tx_ikt_pass.Text.Trim)) & ";Connection Timeout=60;database=")

                    If MySQLConnection.State <> ConnectionState.Open Then MySQLConnection.Open()

                    Dim DTTEST As New DataTable

                    ' The test query returns today's date at midnight, because style 112 formats
                    ' it as yyyymmdd before casting back. Exit Try keeps the connection open so
                    ' the block after End Try closes it.
                    If Not sql_Select(MySQLConnection, True, DTTEST, "Select CAST( CONVERT( CHAR(8), GetDate(), 112) AS DATETIME) as dt", "~Błąd komunikacji z serwerem SQL", Nothing, 5, Nothing) Then
                        tipshowtbc(bt_ikt_login, " Błąd ustawienia SQL Servera", True)
                        Exit Try
                    End If

                    ' The test must return at most one row; more rows are treated as a
                    ' misconfigured server.
                    If DTTEST.Rows.Count > 1 Then
                        blad("~Błąd odczytu danych podmiotów", Nothing, Nothing, Nothing)
                        tipshowtbc(bt_ikt_login, " Błąd ustawienia SQL Servera", True)
                        Exit Try
                    End If

                    DTIktBazy.Clear()

                    ' Lists every database on the server with its status and auto-close flag;
                    ' DbSize and DbSizeUnallocated come back as empty strings. The timeout is 1500
                    ' seconds.
                    Dim sdtt As New System.Data.SqlClient.SqlDataAdapter("SELECT name, dbid, databasepropertyex( name, 'Status' ) as Status ,cast(isnull(nullif(databasepropertyex(name, 'IsAutoClose'), 0),0) as int) as AutoClose, '' as DbSize, '' as DbSizeUnallocated FROM master.dbo.sysdatabases ORDER by name", MySQLConnection)
                    sdtt.SelectCommand.CommandTimeout = 1500
                    sdtt.Fill(DTIktBazy)
                    sdtt.Dispose()

                    MySQLConnection.Close()
                    MySQLConnection.Dispose()
                    MySQLConnection = Nothing
                    ' Clearing the pools drops the physical connection, so the login isn't kept
                    ' open after the list has been read.
                    System.Data.SqlClient.SqlConnection.ClearAllPools()

                    cmb_ikt_baza.Items.Clear()
                    cmb_ikt_tabela.Items.Clear()
                    For Each tRow As DataRow In DTIktBazy.Rows
                        cmb_ikt_baza.Items.Add(tRow("name").ToString)
                    Next

                    ' Only the server login is confirmed at this point, so the connected state is
                    ' reset until a database and table are chosen and Połącz is pressed.
                    tipshowtbc(bt_ikt_login, "Zalogowano. Wybierz bazę", True)
                    IKT_SqlZalogowano = True
                    IKT_ZrodloDanychPolaczono(False)

                Catch ex As Exception
                    blad("~Bład połączenia z serwerem SQL", ex, Nothing, Nothing)
                    ' After an error the database list is emptied, but IKT_SqlZalogowano keeps
                    ' whatever value it had before.
                    cmb_ikt_baza.Items.Clear()
                End Try

                ' The connection is still set here only after an exception or a failed test query,
                ' because the success path disposes it and sets it to Nothing.
                If Not MySQLConnection Is Nothing Then
                    Try
                        MySQLConnection.Close()
                        System.Data.SqlClient.SqlConnection.ClearAllPools()
                    Catch ex As Exception

                    End Try
                End If

            Case 2
                ' Kind 2 in the combo maps to Rodzaj 1, so the text box is read as an OLE DB
                ' connection string.
                IKT_SqlZalogowano = IKT_LoadTabeleDB(tx_ikt_nazwa.Text, 1)
                If Not IKT_SqlZalogowano Then
                    tipshowtbc(bt_ikt_login, "Błąd połączenia", True)
                Else
                    tipshowtbc(bt_ikt_login, "OK", True)
                End If

            Case 3 'ODBC
                IKT_SqlZalogowano = IKT_LoadTabeleDB(tx_ikt_nazwa.Text, 2)
                If Not IKT_SqlZalogowano Then
                    tipshowtbc(bt_ikt_login, "Błąd połączenia", True)
                Else
                    tipshowtbc(bt_ikt_login, "OK", True)
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Index 0 shows the table pick-list and any other index shows a free SQL box in the same
    ''' place. When switching to SQL with a table selected, the box is prefilled: "Arkusz1$" becomes
    ''' "SELECT * FROM [Arkusz1$]", while a name starting with "[" such as "[dbo].[T]" is used
    ''' unbracketed. Setting the text raises TextChanged, which also resets the connected state.
    ''' </summary>
    Private Sub cmb_ikt_tabelaSQLWybor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb_ikt_tabelaSQLWybor.SelectedIndexChanged
        Dim UseBracket As Boolean = True

        If cmb_ikt_tabelaSQLWybor.SelectedIndex = 0 Then
            lb_ikt_sqlSel.Text = "Tabela:"
            cmb_ikt_tabela.Location = tx_ikt_sqlSel.Location
            cmb_ikt_tabela.Size = New Point(tx_ikt_sqlSel.Size.Width, 21)
            cmb_ikt_tabela.Visible = True
            tx_ikt_sqlSel.Visible = False
        Else

            If cmb_ikt_tabela.Text.Length > 1 AndAlso Strings.Left(cmb_ikt_tabela.Text, 1) = "[" Then
                UseBracket = False
            End If

            lb_ikt_sqlSel.Text = "Zapytanie SQL:"
            cmb_ikt_tabela.Location = tx_ikt_sqlSel.Location
            cmb_ikt_tabela.Size = New Point(tx_ikt_sqlSel.Size.Width, 21)
            cmb_ikt_tabela.Visible = False
            tx_ikt_sqlSel.Visible = True
            If cmb_ikt_tabela.Items.Count > 0 AndAlso cmb_ikt_tabela.SelectedIndex >= 0 Then tx_ikt_sqlSel.Text = "SELECT * FROM " + IIf(UseBracket, "[", "") + cmb_ikt_tabela.Text + IIf(UseBracket, "]", "")
        End If
        IKT_ZrodloDanychPolaczono(False)
    End Sub

    ''' <summary>
    ''' Check order: busy flag, login done, database chosen (SQL Server only), table or query
    ''' present, target company chosen. The first failing check shows a tip and stops. Edit
    ''' selection and previously chosen rows are reset before any of these checks.
    ''' </summary>
    Private Sub bt_ikt_polacz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_ikt_polacz.Click
        Dim MySQLConnection As System.Data.SqlClient.SqlConnection
        Dim ok As Boolean = True
        If WTrakcieOperacji Then Exit Sub
        IKT_IDPoleEdit = -1
        ch_ikt_WybierzRekordy.Checked = False
        DtIktDaneWybr.Clear()

        If Not IKT_SqlZalogowano Then
            tipshowtbc(cmb_ikt_ZrodloDanych, "Nie wskazano źródła danych", True)
            Exit Sub
        End If

        If cmb_ikt_ZrodloDanych.SelectedIndex = 1 AndAlso cmb_ikt_baza.SelectedIndex < 0 Then
            tipshowtbc(cmb_ikt_baza, "Nie wybrana baza danych", True)
            Exit Sub
        End If
        If cmb_ikt_tabelaSQLWybor.SelectedIndex = 0 AndAlso cmb_ikt_tabela.SelectedIndex < 0 Then
            tipshowtbc(cmb_ikt_tabela, "Nie wybrana tabela", True)
            Exit Sub
        End If
        If cmb_ikt_tabelaSQLWybor.SelectedIndex = 1 AndAlso String.IsNullOrEmpty(tx_ikt_sqlSel.Text.Trim) Then
            tipshowtbc(tx_ikt_sqlSel, "Brak zapytania SQL", True)
            Exit Sub
        End If
        If cmb_ikt_pdm.SelectedIndex < 0 Then
            tipshowtbc(cmb_ikt_pdm, "Nie wybrana baza Insert GT", True)
            Exit Sub
        End If

        ' The old data table loses rows and columns so the previous source's layout doesn't linger
        ' if the new load fails.
        If Not DtIktDane Is Nothing Then
            DtIktDane.Clear()
            DtIktDane.Rows.Clear()
            DtIktDane.Columns.Clear()
        End If

        'Odczyt slownikow z Subiekta
        MySQLConnection = NewSqlConn(podmioty.Rows(cmb_ikt_pdm.SelectedIndex).Item("pd_licEmail").ToString.Trim, -1)
        ' Dictionaries are read only when UstawSQL accepts the connection; ok is passed into each
        ' sql_Select and taken back from it.
        If UstawSQL(MySQLConnection) Then

            ' Reads price levels, then the custom field labels for goods and for contractors, each
            ' from the single settings row with id 1.
            ok = sql_Select(MySQLConnection, ok, DtIktCeny, "SELECT IDENT as ID, NAZWA FROM dbo.vwPoziomyCen ORDER BY ID", "Bład odczytu danych poziomów cen z Subiekta GT", Nothing, 1500, Nothing)

            ok = sql_Select(MySQLConnection, ok, DtIktTwPola, "SELECT twp_Nazwa1, twp_Nazwa2, twp_Nazwa3, twp_Nazwa4, twp_Nazwa5, twp_Nazwa6, twp_Nazwa7, twp_Nazwa8 FROM dbo.tw_parametr WHERE twp_id=1", "Bład odczytu danych pól własnych towarów Subiekta GT", Nothing, 1500, Nothing)
            ok = sql_Select(MySQLConnection, ok, DtIktKhPola, "SELECT khp_Nazwa1, khp_Nazwa2, khp_Nazwa3, khp_Nazwa4, khp_Nazwa5, khp_Nazwa6, khp_Nazwa7, khp_Nazwa8 FROM dbo.kh_parametrG WHERE khp_Id=1", "Bład odczytu danych pól własnych kontrahentów z Insert GT", Nothing, 1500, Nothing)

            ' The source combo index is passed as the load mode, and a Nothing result skips the
            ' column list and the final success step.
            DtIktDane = IKT_LoadDaneDB(tx_ikt_nazwa.Text, cmb_ikt_ZrodloDanych.SelectedIndex)

            If Not DtIktDane Is Nothing Then
                ' Passing -1 as the current warehouse matches no row, so the main warehouse gets
                ' preselected; ok now holds the result of this read.
                ok = UstawComboBoxGTMagazyn(MySQLConnection, DtIktMagazyn, -1, cmb_ikt_Magazyn, Nothing, True)

                MySQLConnection = NewSqlConn(podmioty.Rows(cmb_ikt_pdm.SelectedIndex).Item("pd_licEmail").ToString.Trim, -1)

                cmb_ikt_PoleDB.Items.Clear()

                ' The source's column names become the choices for field mapping.
                For i As Integer = 0 To DtIktDane.Columns.Count - 1
                    cmb_ikt_PoleDB.Items.Add(DtIktDane.Columns(i).ColumnName)
                Next
            End If

            ' Field definitions are loaded only for a selected option index from 0 to 2.
            If IKT_rb_Num_Wybrany >= 0 AndAlso IKT_rb_Num_Wybrany <= 2 Then
                IKT_LadujDefinicjePol(IKT_rb_Num_Wybrany)
            End If

        End If 'SQL Settings

        ' Success needs both loaded data and ok; it marks the source connected, starts a new
        ' definition through bt_ikt_nowy_Click and shows a tip.
        If Not DtIktDane Is Nothing Then
            If ok Then
                IKT_ZrodloDanychPolaczono(True)
                bt_ikt_nowy_Click(Nothing, Nothing)
                tipshowtbc(bt_ikt_polacz, "Połączono", True)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills CmbBox with active warehouses sorted by symbol, shown as "symbol - name", with combo
    ''' index i matching row i of DTMagazyn so callers can map the selection back to the row. The
    ''' warehouse whose mag_id equals AktualnyMagazynId is selected. Failing that, and if
    ''' WybierzMagazynGlowny is set, the main one is chosen; otherwise nothing is selected. Returns
    ''' False and leaves the combo untouched when the query fails.
    ''' </summary>
    Shared Function UstawComboBoxGTMagazyn(ByVal MySQLConnection As SqlConnection, ByRef DTMagazyn As DataTable, ByVal AktualnyMagazynId As Integer, ByRef CmbBox As ComboBox, Optional ByVal trans As SqlTransaction = Nothing, Optional ByVal WybierzMagazynGlowny As Boolean = False) As Boolean

        Dim wyn As Boolean = False
        Dim AktMagNo As Integer = -1
        Dim MagazynGlowny As Integer = -1
        If sql_Select(MySQLConnection, True, DTMagazyn, "SELECT mag_id, mag_symbol+' - '+mag_nazwa as Nazwa, mag_nazwa, mag_opis, mag_symbol, mag_analityka, mag_Glowny FROM sl_Magazyn WHERE mag_Status=1 ORDER BY mag_symbol", "Błąd odczytu danych magazynu", trans, 1500, Nothing) Then

            CmbBox.Items.Clear()

            Dim RowCmb As DataRow
            For i As Integer = 0 To DTMagazyn.Rows.Count - 1
                RowCmb = DTMagazyn.Rows(i)
                CmbBox.Items.Add(RowCmb.Item("Nazwa").ToString.Trim)
                If RowCmb.Item("mag_id") = AktualnyMagazynId Then AktMagNo = i
                ' If several rows are flagged as main, the last one in symbol order wins.
                If WybierzMagazynGlowny AndAlso RowCmb.Item("mag_Glowny") = 1 Then MagazynGlowny = i
            Next

            ' Example: with AktualnyMagazynId -1 and the main warehouse in the second row, index 1
            ' is selected. If no row is flagged main, MagazynGlowny stays -1 and the combo shows
            ' no selection.
            If AktMagNo = -1 AndAlso WybierzMagazynGlowny Then
                CmbBox.SelectedIndex = MagazynGlowny
            Else
                CmbBox.SelectedIndex = AktMagNo
            End If

            wyn = True
        Else
            wyn = False
        End If
        Return wyn
    End Function


    ''' <summary>
    ''' Fills CmbBox with active users sorted by surname and first name, shown as "surname first
    ''' name", with combo indexes matching DTUsr rows. It preselects the user with uz_id 1, or
    ''' nothing if that user isn't listed. Returns False without touching the combo when the query
    ''' fails.
    ''' </summary>
    Shared Function UstawComboBoxGTUsers(ByVal MySQLConnection As SqlConnection, ByRef DTUsr As DataTable, ByRef CmbBox As ComboBox, Optional ByVal trans As SqlTransaction = Nothing) As Boolean

        Dim wyn As Boolean = False
        Dim AktMagNo As Integer = -1

        If sql_Select(MySQLConnection, True, DTUsr, "SELECT uz_id, uz_identyfikator, uz_nazwisko, uz_imie, uz_Haslo, LTRIM (RTRIM (uz_Nazwisko+' '+uz_imie)) as Nazwa FROM dbo.pd_Uzytkownik WHERE uz_Status=1 ORDER BY uz_Nazwisko,uz_Imie", "Błąd odczytu danych użytkowników", trans, 1500, Nothing) Then

            CmbBox.Items.Clear()

            Dim RowCmb As DataRow
            For i As Integer = 0 To DTUsr.Rows.Count - 1
                RowCmb = DTUsr.Rows(i)
                CmbBox.Items.Add(RowCmb.Item("Nazwa").ToString.Trim)
                If RowCmb.Item("uz_id") = 1 Then AktMagNo = i
            Next

            CmbBox.SelectedIndex = AktMagNo
            wyn = True
        Else
            wyn = False
        End If

        Return wyn
    End Function

    ''' <summary>
    ''' Any change of table, query or target company invalidates the connected state.
    ''' </summary>
    Private Sub cmb_ikt_tabela_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb_ikt_tabela.SelectedIndexChanged, tx_ikt_sqlSel.TextChanged, cmb_ikt_pdm.SelectedIndexChanged
        IKT_ZrodloDanychPolaczono(False)
    End Sub

    Private Sub cmb_ikt_baza_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb_ikt_baza.DropDown
        ' The warning is shown when the login hasn't succeeded or the source isn't SQL Server, but
        ' the drop-down still opens.
        If Not IKT_SqlZalogowano Or Not (cmb_ikt_ZrodloDanych.SelectedIndex = 1) Then tipshowtbc(bt_ikt_login, "Zaloguj do SQL", True)
    End Sub

End Class
