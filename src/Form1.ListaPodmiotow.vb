' Connects to a SQL Server instance, reads its version and edition to set up the compression
' checkbox and the compatibility-level list, then loads fixed roles and logins and walks every
' database to collect entity details into the sorted podmioty table. podmiot_list drives the whole
' sequence on one connection and calls load_users once the licence date check has passed. Results
' go into form-level state: strWersjaSQL, WersjaSQL, sqlrole, DTsqlUsers, bazy and podmioty. The
' date check needs LicInfo.LicencjaDataProvider.InitSql to have run before IsTimeLoaded is read.
' podaj_programy turns one row with the columns built here into a short bracketed suffix.
Imports System.Drawing.Imaging
Imports System.Data.SqlClient
Imports System.IO.Compression
Imports System.DirectoryServices
Imports Microsoft.Win32
Imports System.Threading
Imports Menedżer_licencji

Partial Public Class Form1
    Inherits Form

#Region " Tworzenie listy podmiotów w GT"

    ''' <summary>
    ''' Returns True once the entity list is built, even when no database qualifies. It returns
    ''' False on any connection, version, date, role or database-list failure, and each such path
    ''' closes the connection and clears the pools first. pokazblad only decides whether the tooltip
    ''' and status text are shown for the database-list failures; the return value is the same
    ''' either way.
    ''' </summary>
    Private Function podmiot_list(pokazblad As Boolean, ByVal srvn As String, ByVal srvl As String, ByVal srvh As String) As Boolean
        Dim MyTab As DataTable = New DataTable
        Dim MyTab2 As DataTable = New DataTable
        Dim myconn As SqlConnection
        Dim MyTab3 As DataTable
        Dim czyblad As Boolean
        Dim myrow As DataRow

        Dim Myda As SqlDataAdapter

        Dim licznik As Integer
        Dim rcout As Integer

        Dim strSql As String
        Dim strSql2(2) As String
        Dim strSql3 As String
        Dim strDaneP As String

        Dim WersjaMajor As String = ""
        Dim WersjaMinor As String = ""

        Dim Numer_SQL_L As Decimal = 0
        Dim Numer_SQL_S As Decimal = 0

        Dim daty As Date

        strWersjaSQL = ""

        st_label.Text = "Logowanie do SQLa"
        MainStatusStrip.Refresh()

        System.Windows.Forms.Application.DoEvents()

        Try

            ' A login of "winauth" switches to integrated security, so the password is ignored.
            ' Every other login is sent with its password. Each part goes through NameConnStr, the
            ' connect timeout is 10 seconds, and the session starts in master.
            myconn = New SqlConnection("server=" & NameConnStr(srvn.Trim) & ";" & If(srvl.Trim = "winauth", "Integrated Security=SSPI", "uid=" & NameConnStr(srvl.Trim) & ";pwd=" & NameConnStr(srvh.Trim)) & ";Connection Timeout=10;database=master;Application Name=CynoZa2Logowanie;")
            If myconn.State <> ConnectionState.Open Then myconn.Open()
            ' One round trip fetches version text, product version, service pack level, edition,
            ' engine edition, collation and the server date. Style 112 yields yyyymmdd, so casting
            ' it back to DATETIME drops the time of day.
            If Not sql_Select(myconn, True, MyTab, "SELECT  @@version as wersjatxt, SERVERPROPERTY('productversion') as numer, SERVERPROPERTY ('productlevel') as sp, SERVERPROPERTY ('edition') as wersja, SERVERPROPERTY ('EngineEdition') as EngineEdition, SERVERPROPERTY ('Collation') as Collation, CAST( CONVERT( CHAR(8), GetDate(), 112) AS DATETIME) as dt", "~Błąd komunikacji z serwerem SQL", Nothing, 10, Nothing) Then
                Try
                    myconn.Close()
                    myconn.Dispose()
                    SqlConnection.ClearAllPools()
                Catch ex As Exception

                End Try
                st_label.Text = " Błąd ustawienia SQL Servera. "
                Return False
            Else

                ' The licence provider gets the open connection here, before IsTimeLoaded is
                ' checked further down.
                LicInfo.LicencjaDataProvider.InitSql(myconn, "")

                If MyTab.Rows.Count = 1 Then
                    ' Only the first line of @@version is kept, with stray CR and LF removed. It
                    ' is then extended with level, edition and collation and later shown on the
                    ' status bar after a successful connection.
                    strWersjaSQL = MyTab.Rows(0)("wersjatxt").ToString.Split(vbLf)(0).Replace(vbCr, "").Replace(vbLf, "") + " Service Pack: " & MyTab.Rows(0)("sp") & " " & MyTab.Rows(0)("wersja") & " (" & MyTab.Rows(0)("Collation") & ")"


                    ' Engine editions 1 and 4 disable and untick the compression option. Other
                    ' editions only re-enable it and keep the user's previous tick.
                    If MyTab.Rows(0)("EngineEdition") = 1 Or MyTab.Rows(0)("EngineEdition") = 4 Then 'wersjezwykle pozbawione archiwizacji

                        ch_db_compress.Enabled = False
                        ch_db_compress.Checked = False
                    Else
                        ch_db_compress.Enabled = True

                    End If

                    ' WersjaSQL stays at -1 whenever the version number cannot be parsed below.
                    WersjaSQL = -1
                    ' productversion such as "15.0.2000.5" splits into major "15" and minor "0";
                    ' the remaining parts are ignored.
                    If MyTab.Rows(0)("numer").ToString.Split(".").Length > 0 Then WersjaMajor = MyTab.Rows(0)("numer").ToString.Split(".")(0)
                    If MyTab.Rows(0)("numer").ToString.Split(".").Length > 1 Then WersjaMinor = MyTab.Rows(0)("numer").ToString.Split(".")(1)

                    Dim wersjaOdczytana As Boolean = False
                    If IsNumeric(WersjaMajor) Then
                        Dim tempStr As String = WersjaMajor
                        If Integer.TryParse(tempStr, Numer_SQL_L) AndAlso IsNumeric(WersjaMajor) Then
                            Dim tempStr1 As String = WersjaMinor
                            If Integer.TryParse(tempStr1, Numer_SQL_S) Then
                                wersjaOdczytana = True
                                Try
                                    If Numer_SQL_L < 9 Then
                                        blad("Zybt stara wersja SQL Servera 2000 lub starsza. Nie jest obsługiwana przez program.", Nothing, Nothing, Nothing)
                                        Try
                                            SqlConnection.ClearPool(myconn)
                                            myconn.Close()
                                            myconn.Dispose()
                                            SqlConnection.ClearAllPools()
                                        Catch ex2 As Exception
                                        End Try
                                        Return False
                                    Else
                                        ' The list is cleared before each build, so reconnecting
                                        ' to another server does not leave stale levels behind.
                                        cmbM_CompLevel.Czysc()
                                        ' Each line adds a level the server major supports. For
                                        ' major 15 the conditions add 2008 to 2019 (IDs 100 to
                                        ' 150). The 2000 and 2005 entries fail their upper bounds,
                                        ' and 2022 and 2025 fail their lower bounds.
                                        If Numer_SQL_L >= 8 AndAlso Numer_SQL_L < 11 Then cmbM_CompLevel.Dodaj("2000", 80, True, Nothing, "")
                                        If Numer_SQL_L >= 9 AndAlso Numer_SQL_L <= 11 Then cmbM_CompLevel.Dodaj("2005", 90, True, Nothing, "")
                                        If Numer_SQL_L >= 10 AndAlso Numer_SQL_L <= 19 Then cmbM_CompLevel.Dodaj("2008", 100, True, Nothing, "")
                                        If Numer_SQL_L >= 11 Then cmbM_CompLevel.Dodaj("2012", 110, True, Nothing, "")
                                        If Numer_SQL_L >= 12 Then cmbM_CompLevel.Dodaj("2014", 120, True, Nothing, "")
                                        If Numer_SQL_L >= 13 Then cmbM_CompLevel.Dodaj("2016", 130, True, Nothing, "")
                                        If Numer_SQL_L >= 14 Then cmbM_CompLevel.Dodaj("2017", 140, True, Nothing, "")
                                        If Numer_SQL_L >= 15 Then cmbM_CompLevel.Dodaj("2019", 150, True, Nothing, "")
                                        If Numer_SQL_L >= 16 Then cmbM_CompLevel.Dodaj("2022", 160, True, Nothing, "")
                                        If Numer_SQL_L >= 17 Then cmbM_CompLevel.Dodaj("2025", 170, True, Nothing, "")
                                        ' The minor part becomes a decimal fraction scaled by its
                                        ' digit count. For example, "13.50" gives 13 + 50/100 =
                                        ' 13.5, and "15.0" gives 15 + 0/10 = 15.
                                        WersjaSQL = Numer_SQL_L + Numer_SQL_S / 10 ^ WersjaMinor.Length
                                        ' Preselects the level equal to major × 10, e.g. 150 for
                                        ' major 15. That ID is among the options just added for
                                        ' majors 9 to 17.
                                        cmbM_CompLevel.WybierzOpcjeID(Numer_SQL_L * 10)
                                    End If
                                Catch ex As Exception

                                End Try
                            End If
                        End If
                    End If

                    ' When the version could not be read, every level is offered and -1 is passed
                    ' instead of a level ID.
                    If Not wersjaOdczytana Then
                        cmbM_CompLevel.Czysc()
                        cmbM_CompLevel.Dodaj("2000", 80, True, Nothing, "")
                        cmbM_CompLevel.Dodaj("2005", 90, True, Nothing, "")
                        cmbM_CompLevel.Dodaj("2008", 100, True, Nothing, "")
                        cmbM_CompLevel.Dodaj("2012", 110, True, Nothing, "")
                        cmbM_CompLevel.Dodaj("2014", 120, True, Nothing, "")
                        cmbM_CompLevel.Dodaj("2016", 130, True, Nothing, "")
                        cmbM_CompLevel.Dodaj("2017", 140, True, Nothing, "")
                        cmbM_CompLevel.Dodaj("2019", 150, True, Nothing, "")
                        cmbM_CompLevel.Dodaj("2022", 160, True, Nothing, "")
                        cmbM_CompLevel.Dodaj("2025", 170, True, Nothing, "")
                        cmbM_CompLevel.WybierzOpcjeID(-1)
                    End If

                    ' The server date, with its time stripped, is compared with termin_uzywalnosci
                    ' below.
                    daty = MyTab.Rows(0)("dt")

                Else
                    Try
                        SqlConnection.ClearPool(myconn)
                        myconn.Close()
                        myconn.Dispose()
                        SqlConnection.ClearAllPools()
                    Catch ex As Exception

                    End Try

                    st_label.Text = " Błąd ustawienia SQL Servera. "
                    Return False
                End If

                ' The current date comes from the licence provider, not from the SQL query, and is
                ' handed to UstawInfoAbo. Without it the login is refused.
                If LicInfo.LicencjaDataProvider.IsTimeLoaded Then
                    UstawInfoAbo(LicInfo.LicencjaDataProvider.CurrentDate)
                Else
                    blad("Błąd sprawdzania aktualnej daty godziny", Nothing, Nothing, Nothing)
                    Try
                        SqlConnection.ClearPool(myconn)
                        myconn.Close()
                        myconn.Dispose()
                        SqlConnection.ClearAllPools()
                    Catch ex As Exception
                    End Try
                    Return False
                End If

                ' The session stops when the server date is later than termin_uzywalnosci and
                ' either Demo is set or okNip, with dashes and spaces removed, equals a fixed
                ' value.
                If daty > termin_uzywalnosci And (Demo Or okNip.Replace("-", "").Replace(" ", "") = "1234567890") Then
                    blad("~Błąd odczytu danych podmiotów z serwera SQL. Pobierz najnowszą wersję programu," & NewLine(1) & "aby obsłużyć nowe wersje GT", Nothing, Nothing, Nothing)
                    Try
                        SqlConnection.ClearPool(myconn)
                        myconn.Close()
                        myconn.Dispose()
                        SqlConnection.ClearAllPools()
                    Catch ex As Exception
                    End Try
                    Return False
                Else

                    ' Fills the form-level sqlrole table with the fixed database roles. A failure
                    ' here ends the login.
                    If Not sql_Select(myconn, True, sqlrole, "EXEC sp_helpdbfixedrole", "Błąd ról SQLa", Nothing, 1500, Nothing) Then
                        Try
                            SqlConnection.ClearPool(myconn)
                            myconn.Close()
                            myconn.Dispose()
                            SqlConnection.ClearAllPools()
                        Catch ex As Exception
                        End Try
                        Return False

                    End If


                    ' The result of load_users is not checked, so a failed login read does not
                    ' stop the entity scan.
                    load_users(myconn)
                End If


            End If
        Catch ex As Exception
            ' Catches any exception from opening the connection up to this point and reports it
            ' with the exception details.
            blad("~Błąd nawiązywania łączności z SQL Server", ex, Nothing, Nothing)
            Return False
        End Try

        ' podmioty, MyTab2 and bazy are emptied of rows and columns so they can be refilled from
        ' scratch. Otherwise columns from an earlier server would remain.
        podmioty.Clear()
        podmioty.Rows.Clear()
        podmioty.Columns.Clear()

        MyTab2.Clear()
        MyTab2.Columns.Clear()
        MyTab2.Rows.Clear()


        bazy.Rows.Clear()
        bazy.Columns.Clear()
        bazy.Clear()

        st_label.Text = "Czytam listę baz SQL"
        MainStatusStrip.Refresh()

        System.Windows.Forms.Application.DoEvents()

        ' Lists every database with its status, auto-close flag as 0/1, recovery model and
        ' compatibility level, in name order. DbSize and DbSizeUnallocated are empty text
        ' placeholders that the loop below resets for each row.
        Myda = New SqlDataAdapter("Select M.name, dbid, databasepropertyex( M.name, 'Status' ) as Status ,cast(isnull(nullif(databasepropertyex(M.name, 'IsAutoClose'), 0),0) as int) as AutoClose, '' as DbSize, '' as DbSizeUnallocated, S.recovery_model_desc, S.compatibility_level FROM master.dbo.sysdatabases M INNER JOIN master.sys.databases S ON M.name=S.name ORDER by M.name", myconn)
        Myda.SelectCommand.CommandTimeout = 300
        Try
            Myda.Fill(bazy)
        Catch exo As Exception
            If pokazblad Then
                TipShowUni(Me.Bt_zaloguj, ToolTip1, "Błąd ustawienia SQL Servera.", True, 1.5D)
                st_label.Text = " Błąd ustawienia SQL Servera. " & exo.Message
            End If
            Try
                SqlConnection.ClearPool(myconn)
                myconn.Close()
                myconn.Dispose()
                SqlConnection.ClearAllPools()
            Catch ex As Exception

            End Try

            Return False
        End Try

        ' WHERE 1=0 returns no rows, only the column layout. MyTab2 therefore gets the exact
        ' columns that later rows from strSql2 are imported into by name.
        strSql = "SELECT CAST ('' as varchar) as pd_licEmail, cast (0 as bit) as Zaznacz, CAST ('' as varchar) as Nazwa_Podmiotu, CAST ('' as varchar) as adr_Nazwa, CAST ('' as varchar) as adr_NazwaPelna, CAST ('' as varchar) as adr_Adres, CAST ('' as varchar) as adr_Kod, "
        strSql &= "CAST ('' as varchar) as adr_Miejscowosc, CAST ('' as varchar) as pd_NIPUE, CAST ('' as varchar) as adr_nip, CAST ('' as varchar) as pd_Wersja, CAST (0 as int) as pd_TypKsiegowosci, CAST (0 as int) as su_wizard, CAST (0 as int) as dbid, CAST (0 as int) as su_dziala, CAST (0 as int) as su_dokumenty, CAST (0 as int) AS pd_TypKadr, cast (0 as bit) as pd_LicInneDane, CAST (0 as bit) as pd_CRM, "
        strSql &= " CAST (0 as int) as pd_SGT, CAST (0 as bit) as pd_Navireo FROM master.dbo.sysdatabases WHERE 1=0"

        If Not sql_Select(myconn, True, MyTab2, strSql, Nothing, Nothing, 1500, Nothing) Then
            If pokazblad Then
                TipShowUni(Me.Bt_zaloguj, ToolTip1, "Błąd ustawienia SQL Servera.", True, 1.5D)
                st_label.Text = " Błąd ustawienia SQL Servera. "
            End If
            Try
                SqlConnection.ClearPool(myconn)
                myconn.Close()
                myconn.Dispose()
                SqlConnection.ClearAllPools()
            Catch ex As Exception
            End Try


            Return False
        End If
        Myda.Dispose()

        ProgressBar.Visible = True
        ProgressBar.Value = 100
        ProgressBar.Value = 0

        MainStatusStrip.Refresh()

        System.Windows.Forms.Application.DoEvents()

        licznik = 0
        ' With zero databases the loop below never runs, so the percentage formula is never
        ' divided by zero.
        rcout = bazy.Rows.Count
        ProgressBar.Value = 0

        ' Shared column head for the three per-database queries. The pd_SGT placeholder is always
        ' 0 in SQL and is overwritten in code after the query.
        strDaneP = "SELECT pd_licEmail, cast (0 as bit) as Zaznacz, Nazwa_Podmiotu, adr_Nazwa, adr_NazwaPelna, adr_Adres, adr_Kod, adr_Miejscowosc, pd_NIPUE, adr_nip, pd_Wersja, pd_TypKsiegowosci, CAST ((SELECT su_wizard FROM dbo.su_Parametr where su_id=1) as int) as su_wizard, db_id() as dbid, "
        ' Variant 0 reads pd_CRM from the table and sets pd_Navireo from the 'inspdmQuattro'
        ' property. su_dziala is 1 when pd_Sesja holds ss_apid 8. su_dokumenty is 1 when any
        ' document has a dok_typ other than 51.
        strSql2(0) = strDaneP & "CAST (CASE WHEN 8 IN (SELECT ss_apid FROM pd_Sesja) THEN 1 ELSE 0 END as int) as su_dziala, CAST (CASE WHEN 0=(SELECT count (*) as wynik FROM dbo.dok__dokument WHERE dok_typ<>51) THEN 0 ELSE 1 END as int) as su_dokumenty, pd_TypKadr, pd_LicInneDane, pd_CRM, cast (0  as int) as pd_SGT, ISNULL ((select CAST (1 as bit) as Navi from sys.extended_properties where class_desc = 'DATABASE' and name = 'inspdmQuattro'),CAST (0 as bit)) as pd_Navireo FROM (select LTRIM (RTRIM (CONVERT(sysname, value))) as pd_Wersja from sys.extended_properties where class_desc = 'DATABASE' and name = 'wer') GTW, pd__Podmiot, adr__Ewid, (select LTRIM (RTRIM (CONVERT(sysname, value))) as nazwa_podmiotu from sys.extended_properties where class_desc = 'DATABASE' and name = 'nazwa') NZ WHERE adr_id=1 and adr_TypAdresu=8 AND pd_id=1"
        ' Variant 1 matches variant 0 but returns fixed zeros for pd_CRM and pd_Navireo.
        strSql2(1) = strDaneP & "CAST (CASE WHEN 8 IN (SELECT ss_apid FROM pd_Sesja) THEN 1 ELSE 0 END as int) as su_dziala, CAST (CASE WHEN 0=(SELECT count (*) as wynik FROM dbo.dok__dokument WHERE dok_typ<>51) THEN 0 ELSE 1 END as int) as su_dokumenty, pd_TypKadr, pd_LicInneDane, cast (0 as bit) as pd_CRM, cast (0 as int) as pd_SGT, cast (0 as bit) as pd_Navireo FROM (select LTRIM (RTRIM (CONVERT(sysname, value))) as pd_Wersja from sys.extended_properties where class_desc = 'DATABASE' and name = 'wer') GTW, pd__Podmiot, adr__Ewid, (select LTRIM (RTRIM (CONVERT(sysname, value))) as nazwa_podmiotu from sys.extended_properties where class_desc = 'DATABASE' and name = 'nazwa') NZ WHERE adr_id=1 and adr_TypAdresu=8 AND pd_id=1"
        ' Variant 2 always reports su_dziala as 0. It derives pd_TypKadr from whether
        ' pd_MiesiacPierwszejWyplaty is set, instead of reading the column.
        strSql2(2) = strDaneP & "CAST (0 as int) as su_dziala, CAST (CASE WHEN 0=(SELECT count (*) as wynik FROM dbo.dok__dokument WHERE dok_typ<>51) THEN 0 ELSE 1 END as int) as su_dokumenty, CAST (CASE WHEN pd_MiesiacPierwszejWyplaty IS NULL THEN 0 ELSE 1 END as int) as pd_TypKadr, pd_LicInneDane, cast (0 as bit) as pd_CRM, cast (0 as int) as pd_SGT, cast (0 as bit) as pd_Navireo FROM (select LTRIM (RTRIM (CONVERT(sysname, value))) as pd_Wersja from sys.extended_properties where class_desc = 'DATABASE' and name = 'wer') GTW, pd__Podmiot, adr__Ewid, (select LTRIM (RTRIM (CONVERT(sysname, value))) as nazwa_podmiotu from sys.extended_properties where class_desc = 'DATABASE' and name = 'nazwa') NZ WHERE adr_id=1 and adr_TypAdresu=8 AND pd_id=1"

        ' Returns a row only when the database has an 'inspdm' or 'inspdmQuattro' property equal
        ' to 'true'. Otherwise there is no result set, MyTab3 stays empty, and the database is
        ' skipped.
        strSql3 = "if Exists(select value from sys.extended_properties where class_desc = 'DATABASE' and (name = 'inspdm' or name = 'inspdmQuattro') and LTRIM (RTRIM (CAST (value as varchar))) = 'true') " & NewLine(1)
        strSql3 &= "  SELECT A.value as Nazwa_Podmiotu, B.value as pd_Wersja, '' as pd_licEmail, CAST (0 as bit) as pd_Biuro FROM (select LTRIM (RTRIM (CAST (value as nvarchar))) as value from sys.extended_properties where class_desc = 'DATABASE' and name = 'nazwa') A INNER JOIN (select LTRIM (RTRIM (CAST (value as nvarchar))) as value from sys.extended_properties where class_desc = 'DATABASE' and name = 'wer') as B ON 1=1 " & NewLine(1)

        For Each myrow In bazy.Rows
            ' The bar shows rows already processed, since licznik is raised only afterwards. For
            ' example, the 4th of 8 databases shows Int(3/8 × 100) = 37.
            ProgressBar.Value = If(Int(licznik / rcout * 100) > 100, 100, Int(licznik / rcout * 100))
            licznik += 1

            MyTab3 = New DataTable

            Myda = Nothing
            st_label.Text = "Czytam listę baz SQL (" & myrow.Item(0).ToString.Trim & ")"
            MainStatusStrip.Refresh()

            System.Windows.Forms.Application.DoEvents()

            myrow("DbSize") = ""
            myrow("DbSizeUnallocated") = ""

            Try
                ' The same connection is switched into each database. A database that cannot be
                ' entered, such as one that is offline or without access, is marked as an error
                ' and skipped.
                myconn.ChangeDatabase(myrow.Item(0).ToString.Trim)
                czyblad = False
            Catch
                czyblad = True
            End Try


            If Not (Myda Is Nothing) Then Myda.Dispose()
            Myda = Nothing
            Try

                If Not czyblad Then
                    Myda = New SqlDataAdapter(strSql3, myconn)
                    Myda.SelectCommand.CommandTimeout = 300
                    czyblad = False
                    Myda.Fill(MyTab3)
                End If
            Catch
                czyblad = True

            End Try
            If Not (Myda Is Nothing) Then Myda.Dispose()
            Myda = Nothing

            If Not czyblad AndAlso MyTab3.Rows.Count > 0 Then

                ' WersjaGT turns the stored version text into a number that picks the query
                ' variant.
                Dim wersjaa As Integer = WersjaGT(MyTab3.Rows(0).Item("pd_Wersja").ToString)

                ' With the thresholds, 2000 and above selects variant 0, 80 to 1999 selects
                ' variant 1, and anything lower selects variant 2. For example, 150 picks variant
                ' 1.
                Dim wersjax As Integer = 2 'brak wersji gt czyli 3.50 i inne smieci
                If wersjaa >= 2000 Then wersjax = 0 'nowe GT
                If wersjaa >= 80 AndAlso wersjaa < 2000 Then wersjax = 1 'stare GT

                ' MyTab3 is reset so the detail query fills a fresh schema rather than appending
                ' to the probe's columns.
                MyTab3.Clear()
                MyTab3.Rows.Clear()
                MyTab3.Columns.Clear()

                Myda = New SqlDataAdapter(strSql2(wersjax), myconn)
                Myda.SelectCommand.CommandTimeout = 300
                czyblad = False
                Try
                    Myda.Fill(MyTab3)
                Catch
                    czyblad = True
                End Try

                Myda.Dispose()

                Dim sutwizardt As Byte = 0

                If Not czyblad And MyTab3.Rows.Count >= 1 Then
                    ' The flag is 2 when the database has an active session or documents.
                    ' Otherwise it is 1 when su_wizard is 0, and 0 when it is not. Any value above
                    ' 0 makes podaj_programy show "Su".
                    If MyTab3.Rows(0).Item("su_dziala") = 1 OrElse MyTab3.Rows(0).Item("su_dokumenty") = 1 Then sutwizardt = 2
                    If sutwizardt <> 2 Then
                        sutwizardt = If(MyTab3.Rows(0).Item("su_wizard") = 0, 1, 0)
                    End If

                    ' Databases whose version reads "0.00" are left out of the list.
                    If MyTab3.Rows(0).Item("pd_Wersja").ToString.Trim <> "0.00" Then


                        MyTab3.Rows(0).Item("pd_SGT") = sutwizardt
                        ' pd_licEmail carries the database name in this table, not an e-mail
                        ' address.
                        MyTab3.Rows(0).Item("pd_licEmail") = myrow.Item(0).ToString.Trim
                        Try
                            ' An import failure is swallowed, so that database is silently missing
                            ' from the list.
                            MyTab2.ImportRow(MyTab3.Rows(0))
                        Catch
                        End Try
                    End If
                End If

                MyTab3.Dispose()

            End If

        Next

        If Not myconn Is Nothing Then
            SqlConnection.ClearPool(myconn)
            myconn.Close()
            myconn.Dispose()
        End If
        SqlConnection.ClearAllPools()

        ' The view sort plus ToTable gives podmioty a new table whose rows are physically ordered
        ' by entity name.
        MyTab2.DefaultView.Sort = "Nazwa_Podmiotu"

        podmioty = MyTab2.DefaultView.ToTable

        st_label.Text = "Połączono z SQL  " & strWersjaSQL
        MainStatusStrip.Refresh()

        System.Windows.Forms.Application.DoEvents()

        SqlConnection.ClearAllPools()

        podmiot_list = True
    End Function

    ''' <summary>
    ''' Fills DTsqlUsers with server logins and their fixed server-role memberships, then rebuilds
    ''' the login combo from it. It returns the query result, but the combo is rebuilt from whatever
    ''' DTsqlUsers holds even when the read fails.
    ''' </summary>
    Private Function load_users(myconn As SqlConnection) As Boolean
        Dim strSql As String
        Dim wynik As Boolean
        Dim i As Integer
        strSql = "SELECT 'Server[@Name=' + quotename(CAST(serverproperty(N'Servername') AS sysname),'''') + ']' + '/Login[@Name=' + quotename(log.name,'''') + ']' AS [Urn], log.name AS [Name], " & NewLine(1)
        ' Maps login kinds to numbers: Windows user and SQL login both become 1, Windows group 2,
        ' certificate-mapped 3, and asymmetric-key-mapped 4.
        strSql &= "CASE WHEN N'U' = log.type THEN 1 WHEN N'G' = log.type THEN 2 WHEN N'S' = log.type THEN 1 WHEN N'C' = log.type THEN 3 WHEN N'K' = log.type THEN 4 END AS [LoginType], " & NewLine(1)
        strSql &= "log.is_disabled AS [IsDisabled], log.create_date AS [CreateDate], CAST(sqllog.is_expiration_checked AS bit) AS [PasswordExpirationEnabled], CAST(sqllog.is_policy_checked AS bit) AS [PasswordPolicyEnforced], " & NewLine(1)
        strSql &= "IS_SRVROLEMEMBER ('sysadmin',log.name) as r_sysadm, IS_SRVROLEMEMBER ('dbcreator',log.name) as r_dbcreat, IS_SRVROLEMEMBER ('bulkadmin',log.name) as r_bulkadm, IS_SRVROLEMEMBER ('processadmin',log.name) as r_procadm, " & NewLine(1)
        strSql &= "IS_SRVROLEMEMBER ('serveradmin',log.name) as r_servadm, IS_SRVROLEMEMBER ('setupadmin',log.name) as r_setupadm, IS_SRVROLEMEMBER ('securityadmin',log.name) as r_secadm, IS_SRVROLEMEMBER ('public',log.name) as r_public " & NewLine(1)
        strSql &= "FROM sys.server_principals AS log LEFT OUTER JOIN sys.sql_logins AS sqllog ON sqllog.principal_id = log.principal_id "
        ' Excludes principal IDs 101–255 and the agent signing certificate login from the list.
        strSql &= "WHERE (log.type in ('U', 'G', 'S', 'C', 'K') AND log.principal_id not between 101 and 255 AND log.name <> N'##MS_AgentSigningCertificate##') "
        strSql &= "ORDER BY [Name] ASC"


        wynik = sql_Select(myconn, True, DTsqlUsers, strSql, "Błąd odczytu użytkowników SQLa", Nothing, 1500, Nothing)

        SqlUserComboBox.Items.Clear()

        For i = 0 To DTsqlUsers.Rows.Count - 1
            ' Every login type above 1 gets the "(G) " prefix, including certificate and key
            ' logins, not just groups.
            If DTsqlUsers.Rows(i).Item("LoginType") > 1 Then


                SqlUserComboBox.Items.Add("(G) " + DTsqlUsers.Rows(i).Item("Name").ToString.Trim())
            Else
                SqlUserComboBox.Items.Add(DTsqlUsers.Rows(i).Item("Name").ToString.Trim())
            End If

        Next

        load_users = wynik

    End Function

#End Region

    ''' <summary>
    ''' Builds a suffix such as " (NAVI,Su,Rew)" from the row's flags. The first found tag opens
    ''' with " (" and later ones are joined by commas. For example, pd_Navireo true, pd_sgt 2 and
    ''' pd_TypKsiegowosci 3 give " (NAVI,Su,Rew)". A row with no flags yields an empty string.
    ''' </summary>
    Private Function podaj_programy(ByVal rw As DataRow) As String
        Dim zwrot As String = ""
        If CBool(rw("pd_Navireo")) Then zwrot &= " (NAVI"
        If rw("pd_sgt") > 0 Then zwrot &= If(zwrot.Trim.Length = 0, " (", ",") & "Su"
        If CBool(rw("pd_crm")) Then zwrot &= If(zwrot.Trim.Length = 0, " (", ",") & "Ge"
        If rw("pd_TypKsiegowosci") = 1 Or rw("pd_TypKsiegowosci") = 2 Then zwrot &= If(zwrot.Trim.Length = 0, " (", ",") & "Ra"
        If rw("pd_TypKsiegowosci") = 3 Or rw("pd_TypKsiegowosci") = 4 Then zwrot &= If(zwrot.Trim.Length = 0, " (", ",") & "Rew"
        If rw("pd_TypKadr") = 2 Then zwrot &= If(zwrot.Trim.Length = 0, " (", ",") & "Gr"
        ' The closing bracket is added only if at least one tag was written, so an empty result
        ' stays empty.
        zwrot &= If(zwrot.Trim.Length = 0, "", ")")
        Return zwrot
    End Function

End Class
