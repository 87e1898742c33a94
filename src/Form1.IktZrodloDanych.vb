' Picks the import data source on the form and reads a whole table, or the result of a free SQL
' query, into a DataTable. Changing the source combo clears the dependent lists and the connected
' state, then lays out the form for one of four kinds: a data file, a SQL Server, an OLE DB
' connection string or an ODBC connection string. IKT_LoadDaneDB uses the same codes 0–3 as
' Rodzaj. It builds or takes a connection string, opens the matching connection, queries it and
' fills a table, then closes the connection. Failures are reported through tipshowtbc or blad and
' give Nothing.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Combo Wybór żródła danych importu"
    ''' <summary>
    ''' Before any layout change, the table, database and field lists are emptied and the source is
    ''' marked as not connected, so nothing read from the previous source survives the switch.
    ''' </summary>
    Private Sub cmb_ikt_ZrodloDanych_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_ikt_ZrodloDanych.SelectedIndexChanged
        cmb_ikt_tabela.Items.Clear()
        cmb_ikt_baza.Items.Clear()
        cmb_ikt_PoleDB.Items.Clear()
        IKT_SqlZalogowano = False
        IKT_ZrodloDanychPolaczono(False)
        IKT_IDPoleEdit = -1

        ' Every valid branch shows the table combo in place of the SQL text box, puts the
        ' table/SQL selector back on index 0 (table mode), and then arranges the name, login and
        ' button controls for its source kind.
        Select Case cmb_ikt_ZrodloDanych.SelectedIndex
            Case 0
                tx_ikt_nazwa.Text = ""

                lb_ikt_login.Visible = False
                tx_ikt_login.Visible = False
                lb_ikt_pass.Visible = True
                tx_ikt_pass.Visible = True
                ch_ikt_winauth.Visible = False
                lb_ikt_baza.Visible = False
                cmb_ikt_baza.Visible = False

                cmb_ikt_tabela.Visible = True
                tx_ikt_sqlSel.Visible = False
                ' The table combo takes over the slot of the hidden SQL text box, with the same
                ' width and a fixed height of 21.
                cmb_ikt_tabela.Location = tx_ikt_sqlSel.Location
                cmb_ikt_tabela.Size = New Point(tx_ikt_sqlSel.Size.Width, 21)
                lb_ikt_sqlSel.Text = "Tabela:"
                cmb_ikt_tabelaSQLWybor.SelectedIndex = 0

                bt_ikt_login.Text = "Prze&glądaj"
                bt_ikt_login.Anchor = AnchorStyles.Top Or AnchorStyles.Left
                lb_ikt_nazwa.Text = "Plik danych:"
                bt_ikt_login.Visible = True
                ' The button sits 6 px to the right of the source combo, and the name box ends 6
                ' px before the button. For example, with the combo at X=100 and width 150 the
                ' button goes to X=256, so a name box at X=20 gets width 230.
                bt_ikt_login.Location = New Point(cmb_ikt_ZrodloDanych.Location.X + cmb_ikt_ZrodloDanych.Size.Width + 6, bt_ikt_login.Location.Y)
                tx_ikt_nazwa.Size = New Point(bt_ikt_login.Location.X - tx_ikt_nazwa.Location.X - 6, 20)
                tx_ikt_nazwa.Multiline = False
                tx_ikt_nazwa.Anchor = AnchorStyles.Top Or AnchorStyles.Left

                lb_ikt_csv.Visible = True
                tx_ikt_csv.Visible = True
                tx_ikt_csv.Text = ","
                ' The CSV separator label and box reuse the column of the hidden
                ' Windows-authentication checkbox, on the password row.
                lb_ikt_csv.Location = New Point(ch_ikt_winauth.Location.X, lb_ikt_pass.Location.Y)
                tx_ikt_csv.Location = New Point(ch_ikt_winauth.Location.X + lb_ikt_csv.Width + 5, tx_ikt_pass.Location.Y)

                IKT_SqlZalogowano = False
                IKT_ZrodloDanychPolaczono(False)
                ch_ikt_winauth.Checked = False
            Case 1
                ' The SQL branch copies the server and credentials from the form's own SQL
                ' settings. When ch_sqlauth is checked, login and password are blanked and Windows
                ' authentication is ticked instead.
                tx_ikt_nazwa.Text = tx_SqlSrv.Text
                If ch_sqlauth.Checked Then
                    tx_ikt_login.Text = ""
                    tx_ikt_pass.Text = ""
                    ch_ikt_winauth.Checked = True
                Else
                    ch_ikt_winauth.Checked = False
                    tx_ikt_login.Text = tx_SqlLogin.Text
                    tx_ikt_pass.Text = tx_SqlPasswd.Text
                End If

                lb_ikt_login.Visible = True
                lb_ikt_login.Text = "Login:"
                tx_ikt_login.Visible = True
                lb_ikt_pass.Visible = True
                tx_ikt_pass.Visible = True
                ch_ikt_winauth.Visible = True
                lb_ikt_baza.Visible = True
                cmb_ikt_baza.Visible = True

                cmb_ikt_tabela.Visible = True
                tx_ikt_sqlSel.Visible = False
                cmb_ikt_tabela.Location = tx_ikt_sqlSel.Location
                cmb_ikt_tabela.Size = New Point(tx_ikt_sqlSel.Size.Width, 21)
                lb_ikt_sqlSel.Text = "Tabela:"
                cmb_ikt_tabelaSQLWybor.SelectedIndex = 0

                bt_ikt_login.Text = "Zalo&guj"
                bt_ikt_login.Visible = True
                bt_ikt_login.Anchor = AnchorStyles.Top Or AnchorStyles.Left
                lb_ikt_nazwa.Text = "Serwer SQL:"
                bt_ikt_login.Location = New Point(cmb_ikt_ZrodloDanych.Location.X + cmb_ikt_ZrodloDanych.Size.Width + 6, bt_ikt_login.Location.Y)
                tx_ikt_nazwa.Size = New Point(bt_ikt_login.Location.X - tx_ikt_nazwa.Location.X - 6, 20)
                tx_ikt_nazwa.Multiline = False
                tx_ikt_nazwa.Anchor = AnchorStyles.Top Or AnchorStyles.Left

                IKT_SqlZalogowano = False
                IKT_ZrodloDanychPolaczono(False)

                lb_ikt_csv.Visible = False
                tx_ikt_csv.Visible = False
            Case 2
                ' A sample Jet dBASE connection string is shown for the user to edit in the
                ' multiline box. For kind 2 this text is passed as the connection string itself.
                tx_ikt_nazwa.Text = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=C:\plik.dbf;Extended Properties=dBASE III;User ID=Admin;Password=;"
                tx_ikt_login.Text = ""
                tx_ikt_pass.Text = ""
                lb_ikt_login.Visible = True
                lb_ikt_login.Text = "String:"
                tx_ikt_login.Visible = False
                lb_ikt_pass.Visible = False
                tx_ikt_pass.Visible = False
                ch_ikt_winauth.Visible = False
                lb_ikt_baza.Visible = False
                cmb_ikt_baza.Visible = False

                cmb_ikt_tabela.Visible = True
                tx_ikt_sqlSel.Visible = False
                cmb_ikt_tabela.Location = tx_ikt_sqlSel.Location
                cmb_ikt_tabela.Size = New Point(tx_ikt_sqlSel.Size.Width, 21)
                lb_ikt_sqlSel.Text = "Tabela: "
                cmb_ikt_tabelaSQLWybor.SelectedIndex = 0

                bt_ikt_login.Text = "Połą&cz"
                bt_ikt_login.Visible = True
                lb_ikt_nazwa.Text = "Connection"
                ' The button is aligned to the right edge of cmb_ikt_pdm and anchored right. The
                ' connection box grows with the form's width and fills down to 10 px above the
                ' table/SQL selector.
                bt_ikt_login.Location = New Point(cmb_ikt_pdm.Location.X + cmb_ikt_pdm.Width - bt_ikt_login.Width, bt_ikt_login.Location.Y)
                bt_ikt_login.Anchor = AnchorStyles.Top Or AnchorStyles.Right
                tx_ikt_nazwa.Size = New Point(bt_ikt_login.Location.X - tx_ikt_nazwa.Location.X - 15, (cmb_ikt_tabelaSQLWybor.Location.Y - tx_ikt_nazwa.Location.Y - 10))
                tx_ikt_nazwa.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

                tx_ikt_nazwa.Multiline = True
                tx_ikt_nazwa.ScrollBars = ScrollBars.Both
                IKT_SqlZalogowano = False
                IKT_ZrodloDanychPolaczono(False)

                lb_ikt_csv.Visible = False
                tx_ikt_csv.Visible = False
            Case 3
                ' A sample ODBC DSN string is used as the editable starting text for kind 3.
                tx_ikt_nazwa.Text = "DSN=MojeDSNzdefiniowane;Uid=myUsername;Pwd=;"
                tx_ikt_login.Text = ""
                tx_ikt_pass.Text = ""
                lb_ikt_login.Visible = True
                lb_ikt_login.Text = "String:"
                tx_ikt_login.Visible = False
                lb_ikt_pass.Visible = False
                tx_ikt_pass.Visible = False
                ch_ikt_winauth.Visible = False
                lb_ikt_baza.Visible = False
                cmb_ikt_baza.Visible = False

                cmb_ikt_tabela.Visible = True
                tx_ikt_sqlSel.Visible = False
                cmb_ikt_tabela.Location = tx_ikt_sqlSel.Location
                cmb_ikt_tabela.Size = New Point(tx_ikt_sqlSel.Size.Width, 21)
                lb_ikt_sqlSel.Text = "Tabela: "
                cmb_ikt_tabelaSQLWybor.SelectedIndex = 0

                bt_ikt_login.Text = "Połą&cz"
                bt_ikt_login.Visible = True
                lb_ikt_nazwa.Text = "Connection"
                bt_ikt_login.Location = New Point(cmb_ikt_pdm.Location.X + cmb_ikt_pdm.Width - bt_ikt_login.Width, bt_ikt_login.Location.Y)
                bt_ikt_login.Anchor = AnchorStyles.Top Or AnchorStyles.Right
                tx_ikt_nazwa.Size = New Point(bt_ikt_login.Location.X - tx_ikt_nazwa.Location.X - 15, (cmb_ikt_tabelaSQLWybor.Location.Y - tx_ikt_nazwa.Location.Y - 10))
                tx_ikt_nazwa.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

                tx_ikt_nazwa.Multiline = True
                tx_ikt_nazwa.ScrollBars = ScrollBars.Both
                IKT_SqlZalogowano = False
                IKT_ZrodloDanychPolaczono(False)

                lb_ikt_csv.Visible = False
                tx_ikt_csv.Visible = False
            Case Else
                ' Any other index, including -1, is forced to 0. That change raises this handler
                ' again, which then runs the file branch.
                cmb_ikt_ZrodloDanych.SelectedIndex = 0
        End Select
    End Sub
#End Region


#Region "Czytanie danych"
    ''' <summary>
    ''' Plik is a file path for Rodzaj 0 and a connection string for 2 and 3. For Rodzaj 1 it is
    ''' copied but not used, because the SQL Server connection is built from the form fields.
    ''' </summary>
    Private Function IKT_LoadDaneDB(ByVal Plik As String, ByVal Rodzaj As Byte) As DataTable
        Dim connectionStr As String = ""
        Dim sqlCon As System.Data.SqlClient.SqlConnection = Nothing
        Dim accessCon As System.Data.OleDb.OleDbConnection = Nothing

        Dim odbcCon As System.Data.Odbc.OdbcConnection = Nothing
        Dim Wynik As DataTable = Nothing
        Try
            ' Only file sources are checked for existence. Any exception thrown by the check ends
            ' with the path-length message and Nothing.
            If Rodzaj = 0 AndAlso File.Exists(Plik.Trim()) = False Then
                tipshowtbc(bt_ikt_polacz, "Brak nazwy pliku", True)
                Return Nothing
            End If
        Catch ex As Exception
            tipshowtbc(bt_ikt_polacz, "Za długa scieżka pliku", True)
            Return Nothing
        End Try


        Select Case Rodzaj
            Case 0
                ' The extension picks the provider: XLSX and MDB use ACE 12.0, while XLS, DBF and
                ' CSV use Jet 4.0. For Excel, HDR=YES takes column names from the first row and
                ' IMEX=1 reads mixed columns as text.
                Dim RozsezeniePliku = IO.Path.GetExtension(Plik.Trim()).ToUpper()
                Select Case RozsezeniePliku
                    Case ".XLSX"
                        connectionStr = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & NameConnStr(Plik.Trim()) & ";Extended Properties=""Excel 12.0 Xml;HDR=YES;IMEX=1;MaxScanRows=6000"";"
                    Case ".XLS"
                        connectionStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & NameConnStr(Plik.Trim()) & ";Extended Properties=""Excel 8.0;HDR=Yes;MaxScanRows=6000;IMEX=1"";Persist Security Info=False"
                    Case ".DBF"
                        ' The dBASE and text drivers treat a folder as the database and each file
                        ' as a table. So Data Source is the file's directory, and the file itself
                        ' must be named as the table.
                        connectionStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & NameConnStr(Path.GetDirectoryName(Plik.Trim())) & ";Extended Properties=dBASE III;User ID=Admin;Password=;"
                    Case ".CSV"
                        connectionStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & NameConnStr(Path.GetDirectoryName(Plik.Trim())) & ";Extended Properties=""Text;HDR=Yes;FMT=Delimited"";Persist Security Info=False"
                    Case ".MDB"
                        ' An MDB password, when given in tx_ikt_pass, is added as the Jet database
                        ' password. Without one, Persist Security Info=False is used.
                        connectionStr = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & NameConnStr(Plik.Trim()) & ";" & If(String.IsNullOrEmpty(tx_ikt_pass.Text), "Persist Security Info=False", "Jet OLEDB:Database Password=" & NameConnStr(tx_ikt_pass.Text)) & ";"
                    Case Else
                        tipshowtbc(bt_ikt_polacz, "Nie obsługiwany plik", True)
                        Return Nothing
                End Select
            Case 1
                connectionStr = Plik
            Case 2
                connectionStr = Plik
            Case 3
                connectionStr = Plik
        End Select

        Try
            ' File sources and explicit OLE DB strings share the same OleDbConnection path.
            If Rodzaj = 0 Or Rodzaj = 2 Then
                accessCon = New System.Data.OleDb.OleDbConnection()
                accessCon.ConnectionString = connectionStr
                accessCon.Open()
            End If

            If Rodzaj = 1 Then
                ' The SQL Server string is assembled from server, authentication, a 1500 s timeout
                ' and the database. For example, server srv, login u, password p and database Baza
                ' give server=srv;uid=u;pwd=p;Connection Timeout=1500;database=Baza, if
                ' NameConnStr leaves those values as they are.
                sqlCon = New System.Data.SqlClient.SqlConnection("server=" & NameConnStr(tx_ikt_nazwa.Text.Trim()) & ";" &
                                                                     (IIf(ch_ikt_winauth.Checked, "Integrated Security=SSPI", "uid=" & NameConnStr(tx_ikt_login.Text.Trim) & ";pwd=" & NameConnStr(tx_ikt_pass.Text.Trim)) +
                                                                     ";Connection Timeout=1500;database=") & NameConnStr(cmb_ikt_baza.Text))

                ' For SQL Server the connection is opened through UstawSQL. A False result stops
                ' the load with Nothing.
                If UstawSQL(sqlCon) = False Then
                    Return Nothing
                End If
            End If
            If Rodzaj = 3 Then
                odbcCon = New System.Data.Odbc.OdbcConnection()
                odbcCon.ConnectionString = connectionStr
                odbcCon.Open()
            End If

        Catch ex As Exception
            ' A missing ACE provider is recognised by the exception text, including the Polish
            ' word "zarejestrowany". With a message in another language, the general file-access
            ' error is shown instead. In this case the download page is also opened in the
            ' browser, and any failure to start it is ignored.
            If ex.Message.Contains("Microsoft.ACE.OLEDB.12.0") AndAlso ex.Message.Contains("zarejestrowany") Then
                blad("~Na tym komputerze nie ma zainstalowanego porawnego pakietu umożlwiającego import plików XLSX. Pakiet można bezpłatnie pobrać ze strony Microsoftu." & vbNewLine & NewLine(1) &
                   "Pakiet nazywa się: Microsoft Access Database Engine 2010 Redistributable (plik o nazwie: AccessDatabaseEngine.exe). Należy pobrać wersję 32-bitową." & vbNewLine & NewLine(1) &
                   "Pakiet jest dostępny na stronie: https://www.microsoft.com/en-us/download/details.aspx?id=13255&lc=pl-pl" & NewLine(1) + vbNewLine, ex, Nothing, Nothing)
                Try
                    Process.Start("https://www.microsoft.com/en-us/download/details.aspx?id=13255&lc=pl-pl")
                Catch exx As Exception

                End Try
            Else
                blad("~Bład dostępu do pliku.", ex, Nothing, Nothing)
            End If
            Return Nothing
        End Try

        Try
            Dim dt As DataTable = New DataTable()
            dt.Clear()
            dt.Rows.Clear()
            dt.Columns.Clear()

            Dim PoleTytulowe As Boolean = True
            Dim Query As String = ""
            ' Selector index 0 means table mode; any other index runs the SQL text from
            ' tx_ikt_sqlSel exactly as entered.
            If cmb_ikt_tabelaSQLWybor.SelectedIndex = 0 Then
                ' A name that already starts with "[" and has more than one character is taken as
                ' already quoted and used as typed.
                If cmb_ikt_tabela.Text.Length > 1 AndAlso Strings.Left(cmb_ikt_tabela.Text, 1) = "[" Then PoleTytulowe = False
                ' Otherwise the name is wrapped in brackets, with each ] doubled. For example,
                ' Arkusz1$ becomes [Arkusz1$] and a]b becomes [a]]b].
                Query = "SELECT * FROM " + IIf(PoleTytulowe, "[", "") + IIf(PoleTytulowe, cmb_ikt_tabela.Text.Replace("]", "]]"), cmb_ikt_tabela.Text) + IIf(PoleTytulowe, "]", "")
            Else
                Query = tx_ikt_sqlSel.Text
            End If

            ' For SQL Server, sql_Select fills dt, and a False result leaves Wynik as Nothing. For
            ' other kinds the AndAlso skips the call, and Wynik is then set again by the fill
            ' branch below.
            If Rodzaj = 1 AndAlso sql_Select(sqlCon, True, dt, Query, "Bład odczytu danych z SQLa", Nothing, 1500, Nothing) = False Then
                Wynik = Nothing
            Else
                Wynik = dt
            End If

            If Rodzaj = 0 Or Rodzaj = 2 Then
                Dim oleadpt As OleDbDataAdapter = New OleDbDataAdapter(Query, accessCon)
                ' Fill creates the table's columns from the schema of the query result and adds
                ' every returned row.
                oleadpt.Fill(dt)
                Wynik = dt
            End If
            If Rodzaj = 3 Then
                Dim odbcadpt As OdbcDataAdapter = New System.Data.Odbc.OdbcDataAdapter(Query, odbcCon)
                odbcadpt.Fill(dt)
                Wynik = dt
            End If
        Catch ex As Exception
            ' A failed query or fill is reported and gives Nothing. The connection is still closed
            ' below, because the cleanup lies outside this Try.
            blad("~Bład odczytu danych", ex, Nothing, Nothing)
            Wynik = Nothing
        End Try


        If Rodzaj = 0 Or Rodzaj = 2 Then
            If accessCon Is Nothing = False Then
                Try
                    accessCon.Close()
                    accessCon.Dispose()
                Catch ex As Exception
                End Try
            End If
        End If
        If Rodzaj = 1 Then
            If sqlCon Is Nothing = False Then
                Try
                    sqlCon.Close()
                    sqlCon.Dispose()
                    ' ClearAllPools drops every pooled SqlClient connection in the process, so the
                    ' next login opens a fresh physical connection.
                    SqlConnection.ClearAllPools()
                Catch ex As Exception
                End Try
            End If
        End If
        If Rodzaj = 3 And odbcCon Is Nothing = False Then
            Try
                odbcCon.Close()
                odbcCon.Dispose()
            Catch ex As Exception
            End Try
        End If
        ' The result is either the filled table or Nothing after a reported error, so callers must
        ' check for Nothing.
        Return Wynik
    End Function
#End Region


End Class
