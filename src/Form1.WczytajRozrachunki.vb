' Imports settlements and payments from an EDI++ .epp text file into the database of the podmiot
' chosen on the form. The handler reads categories, flags and an operator over a plain SQL
' connection. It then splits the file into two temporary CSV files described by a schema.ini and
' loads them through the Jet OLE DB text driver into tab1 and tab2. After two confirmations it
' starts Subiekt or Rewizor through InsERT.GT, or opens a direct connection, and checks that every
' ordinary counterparty exists. A second pass validates each row and creates it through FinManager
' or DodajWpisRozrachunkiBezSfery while a background worker shows the log.
Imports System.IO
Imports System.Data.SqlClient
Imports DbManLib
Imports System.Data.OleDb
Imports CynoZa.JR.Utils.GUI.Forms

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' OBSŁUGA E++
    Private Sub bt_wczytaj_Rozrach_Click(sender As System.Object, e As System.EventArgs) Handles bt_wczytaj_Rozrach.Click
        '///////////////////////////////////////////////
        'Importowanie rozrachunków z EPP
        '///////////////////////////////////////////////

        Dim tab1 As New DataTable
        ' tab2 receives the [ZAWARTOSC] lines, one row per settlement, and every later read
        ' addresses its columns by zero-based index (index = ColN - 1 in the second schema.ini
        ' section). tab1, declared just above, receives the [INFO] record, and only its first row
        ' is read, for the confirmation prompt.
        Dim tab2 As New DataTable()
        ' Reused for every row of the second pass: it holds the kh_id rows found for the current
        ' ordinary counterparty, and its row count decides whether the row can be imported at all.
        ' It is cleared for one-off rows so that a previous row's match is never reused, and it is
        ' also handed to DodajWpisRozrachunkiBezSfery.
        Dim tabKlineta As New DataTable
        ' Filled only when a one-off counterparty carries a NIP, to offer an existing ordinary
        ' counterparty with the same NIP instead of creating a new one.
        Dim tabNip As New DataTable
        ' tab_Flagi, tab_Uzytkownik and tab_Kategoria are all loaded once, over the first
        ' connection, before any Sfera object is started; the flags table is used only by the path
        ' without Sfera.
        Dim tab_Flagi As New DataTable
        Dim tab_Uzytkownik As New DataTable
        Dim tab_Kategoria As New DataTable

        ' Refers to three different connections over the run: the one from NewSqlConn used for the
        ' dictionary reads and then closed, later either the ADO.NET connection exposed by the
        ' started Subiekt/Rewizor object or a second NewSqlConn connection opened for the path
        ' without Sfera.
        Dim SqlConnSubiekt As SqlConnection
        Dim eppConnectionStr As String
        ' eppDokMan receives the copied [INFO] section and eppInfoTmp the settlement rows; both
        ' are random .txt names in the temp folder, so they share the folder that holds schema.ini
        ' and that the Jet driver opens as its data source.
        Dim eppInfoTmp As String
        Dim eppDokMan As String
        Dim tmpStrD As String
        Dim sferaNazwa2 As String
        Dim txt_mag As String
        Dim eppRow As DataRow
        Dim schemaW As StreamWriter
        Dim eppRead As StreamReader
        ' Holds tab2's row count and serves only as the denominator of the progress-bar arithmetic
        ' in both passes.
        Dim plik_SQL_erase As Integer
        Dim count1 As Integer
        Dim cb_enable As Boolean
        ' Has two meanings: in the first pass it turns False when any counterparty is missing,
        ' which aborts the import; inside the Sfera branch it is reset per row and turns False
        ' when a receivable/payable cannot be given a valid payment term, which suppresses saving.
        Dim off1 As Boolean

        ' Only one of subiekt and rewizor is ever started, chosen by _subb; every later Sfera call
        ' branches on _subb to use the matching object.
        Dim sfera As New InsERT.GT
        Dim subiekt As InsERT.Subiekt = Nothing
        Dim rewizor As InsERT.Rewizor = Nothing
        Dim finman As InsERT.FinDokument = Nothing
        ' Identifier of the document saved most recently through finman; it is used to reload that
        ' document when its collectability status must be changed after saving.
        Dim iddok As Integer

        ' Reused as a loop-control flag while scanning the file: the first scan clears it once the
        ' ROZRACHUNKI header is found, and the later copy loops set it to True again before
        ' running.
        Dim enable_import As Boolean
        ' Combo index 0 selects Subiekt (_subb True), index 1 Rewizor, and index 2 the import
        ' without Sfera (use_sfera False); _subb is never set when use_sfera is False.
        Dim use_sfera As Boolean
        Dim _subb As Boolean
        ' Keeps the value returned by odblokuj_zablokuj_kh when it is called with False; when
        ' True, the same function is called again with True after the document has been saved.
        Dim _subrew As Boolean
        Dim kh_Class As InsERT.Kontrahent

        Dim id_kh As Integer
        Dim id_uz As Integer
        ' Running number for generated one-off counterparty symbols JEDNORAZ_n; it starts at 1
        ' before the second pass and only grows, so each new symbol is searched from the last
        ' number used.
        Dim wskaznik As Integer
        Dim id_kk As Integer
        Dim timer_count As Integer
        ' Numeric version derived from the podmiot's pd_Wersja; it only feeds actver_Strukt, while
        ' the minimum-version check uses wersja_gt_id.
        Dim actver As Integer
        ' Starts at -1 and is filled from the running program's version text (Subiekt), from two
        ' characters of its version string times 100 (Rewizor) or from pd_Wersja (no Sfera) before
        ' being compared with WersjaMin.
        Dim wersja_gt_id As Integer = -1
        ' Lock date of closed periods; the 1900 default acts as no lock, because every row that
        ' survives validation has a settlement date after 1970 and so can never fall on or before
        ' it.
        Dim blokada_db As DateTime = New DateTime(1900, 1, 1)
        ' actual_data_sys is the settlement date (column 2) and actual_data_dokum the payment term
        ' (column 3); both use the 1900 value as a missing marker.
        Dim actual_data_sys As DateTime
        Dim actual_data_dokum As DateTime
        ' Both amounts use -1 as a missing marker, so any missing or negative amount rejects the
        ' row in the record check.
        Dim kwota_pierwotna As Decimal
        Dim kwota_pozostala As Decimal
        ' Exchange-rate kind from column 13: 0 purchase, 1 average, 2 sale; anything else, or a
        ' missing value, ends up as the average rate.
        Dim idx_val As Integer
        ' 0 means an ordinary counterparty that must already exist, 1 a one-off counterparty that
        ' may be created, and -1 an invalid value that rejects the row.
        Dim rr_jednorazowy As Integer
        Dim rr_mpp As Integer
        Dim rr_kategoria As String
        Dim rr_flaga As String

        ' Format version found in the [INFO] section: 0 for the base layout of 24 content columns,
        ' 1 for "1.05.1" with two VAT columns (26), 2 for "1.05.2" with MPP, category and flag as
        ' well (29).
        Dim i_actverss As Byte = 0
        ' Capability level of the target database derived from actver: 0 below 5302, 1 from 5302
        ' to 5899, 2 from 5900; level 1 enables the VAT starting values and level 2 also the
        ' split-payment call.
        Dim actver_Strukt As Byte

        ' Despite its name it only records whether the row's settlement type is enabled by the
        ' cb_nal, cb_zob, cb_snal and cb_szob checkboxes.
        Dim kontrahent_ok As Boolean

        ' txx is the suffix appended to every log line of a row, for example " Nal: PLN 1 234.50";
        ' tzz holds the NIP with separators removed for matching.
        Dim txx As String
        Dim tzz As String
        Dim kh_symbol As String
        ' Login and password of the active user with the lowest uz_Id, passed to Sfera as the
        ' operator and to DodajWpisRozrachunkiBezSfery.
        Dim operatorLogin As String
        Dim operatorHaslo As String

        Dim rr_symbol As String
        Dim rr_dokument As String
        Dim rr_waluta As String
        Dim rr_nip As String
        Dim rr_nazwa As String
        Dim rr_nazwaPelna As String
        Dim rr_miasto As String
        Dim rr_kodPocztowy As String
        Dim rr_adres As String
        Dim rr_telefon As String

        ' _eppTermin holds the currency date from column 12, not the payment term; it is passed
        ' only to DodajWpisRozrachunkiBezSfery.
        Dim _eppTypRozrachunku As Integer
        Dim _eppTermin As DateTime
        Dim _eppOdsetkiTyp As Integer
        Dim _eppOdsetkiSTopa As Decimal
        Dim _eppStatusRozrach As Integer
        Dim _eppSkorygowany As Integer
        Dim _eppWalutaKurs As Decimal
        Dim _eppWalutaJedn As Decimal
        Dim _eppKwotaVatPierwotna As Decimal
        Dim _eppKwotaVatPozostala As Decimal

        ' The progress bar is hidden until both confirmations have been accepted and the
        ' counterparty check starts.
        ProgressBar.Value = 0
        ProgressBar.Visible = False

        ''''''''''''''''''''
        ' NAGLOWEK REJESTRU
        ''''''''''''''''''''

        If WTrakcieOperacji = False Then
            ' The whole import runs only when WTrakcieOperacji is False; bgwLogResult_work True
            ' means the log worker of an earlier run has not finished, so a second run is refused.
            If bgwLogResult_work = True Then
                Call TipShowUni(bt_wczytaj_Rozrach, ToolTip1, "Trwa inna operacja", True, 1.5D)
                Exit Sub
            End If
            '' Wybrana sfera i zalogowany użytkownik
            If cmb_epp_sfera.SelectedIndex = -1 Then
                ' Each of these guards returns before any connection or file is opened, so nothing
                ' has to be released apart from the two tables.
                tab1.Dispose()
                tabKlineta.Dispose()
                Call TipShowUni(bt_wczytaj_Rozrach, ToolTip1, "Nie wybrano rodzaju Sfery", True, 1.5D)
                Exit Sub
            End If
            If cmb_epp_uzganianie.SelectedIndex = -1 Then
                tab1.Dispose()
                tabKlineta.Dispose()
                Call TipShowUni(bt_wczytaj_Rozrach, ToolTip1, "Nie wybrano rodzaju uzgadniania kontrahentów", True, 1.5D)
                Exit Sub
            End If
            If bZalogowano = False Then
                tab1.Dispose()
                tabKlineta.Dispose()
                Call TipShowUni(bt_wczytaj_Rozrach, ToolTip1, "Nie zalogowano do SQLa", True, 1.5D)
                Exit Sub
            End If
            ' The selected index is used directly as a row index into podmioty, so the combo's
            ' items must stay in the same order as that table.
            If cmb_pdm4_eppExport.SelectedIndex = -1 Then
                Call TipShowUni(bt_wczytaj_Rozrach, ToolTip1, "Nie jest wybrany podmiot", True, 1.5D)
                Exit Sub
            End If
            ' Index 0 sets _subb, so Subiekt is started; index 1 leaves it False, so Rewizor is
            ' started; index 2 turns Sfera off and the database is written without a running
            ' program.
            If cmb_epp_sfera.SelectedIndex = 0 Then
                _subb = True
            End If
            If cmb_epp_sfera.SelectedIndex = 2 Then
                use_sfera = False
            Else
                use_sfera = True
            End If

            ' Only presence is checked here; the actual reading below opens tx_file.Text as it
            ' stands.
            If String.IsNullOrEmpty(tx_file.Text.Trim) = True Then
                tab1.Dispose()
                tabKlineta.Dispose()
                Call tipshowtbc(bt_wczytaj_Rozrach, "Brak nazwy pliku", True)
                Exit Sub
            Else
                If File.Exists(tx_file.Text.Trim) = False Then
                    tab1.Dispose()
                    tabKlineta.Dispose()
                    Call tipshowtbc(bt_wczytaj_Rozrach, "Plik epp" & NewLine(1) & "nie istnieje", True)
                    Exit Sub
                End If
            End If

            ''''''''''''''''''''''''''''''''''''''
            'nawiązywanie połączenia z bazą SQL
            ''''''''''''''''''''''''''''''''''''''
            SqlConnSubiekt = NewSqlConn(podmioty.Rows(cmb_pdm4_eppExport.SelectedIndex).Item("pd_licEmail").ToString.Trim, -1)

            ' The connection is opened against the database named in pd_licEmail, the same value
            ' that later becomes sfera.Baza and the argument of pracuje_subiekt.
            Try
                If SqlConnSubiekt.State <> ConnectionState.Open Then SqlConnSubiekt.Open()
            Catch ex As Exception
                Call blad("Błąd otwarcia połączenia do SQL", Nothing, Nothing, Nothing)
                Exit Sub
            End Try

            ' Maps the podmiot version onto actver_Strukt; for example 5350 is at least 5302 but
            ' below 5900, so actver_Strukt becomes 1, while 5900 or more gives 2 and anything
            ' below 5302 gives 0.
            actver = WersjaGT(podmioty.Rows(cmb_pdm4_eppExport.SelectedIndex).Item("pd_Wersja").ToString)
            If actver >= 5302 Then
                If actver >= 5900 Then
                    actver_Strukt = 2
                Else
                    actver_Strukt = 1
                End If
            Else
                actver_Strukt = 0
            End If

            ' Categories are matched later by name, trimmed and case-insensitive, against the
            ' file's Kategoria column, so the whole dictionary is kept in memory for the run.
            If sql_Select(SqlConnSubiekt, True, tab_Kategoria, "SELECT kat_id, kat_nazwa FROM dbo.sl_Kategoria", "Błąd wczytania kategorii dokumentów", Nothing, 1500, Nothing) = False Then
                tab1.Dispose()
                tabKlineta.Dispose()
                Try
                    SqlConnSubiekt.Close()
                Catch ex As Exception
                End Try
                Call tipshowtbc(bt_wczytaj_Rozrach, "Błąd..", True)
                Exit Sub
            End If


            ' Only flags of group 1 are loaded; they are passed to the path without Sfera, while
            ' the Sfera path assigns a flag by its name.
            If sql_Select(SqlConnSubiekt, True, tab_Flagi, "SELECT flg_Id, flg_Numer, flg_Text FROM dbo.fl__Flagi WHERE flg_IdGrupy=1", "Błąd wczytania flag rozrachunków", Nothing, 1500, Nothing) = False Then
                tab1.Dispose()
                tabKlineta.Dispose()
                Try
                    SqlConnSubiekt.Close()
                Catch ex As Exception
                End Try
                Call tipshowtbc(bt_wczytaj_Rozrach, "Błąd..", True)
                Exit Sub
            End If


            ' Takes the active user with the lowest uz_Id and builds the login as trimmed surname,
            ' one space, trimmed first name, so ' X ' and 'Y' give 'X Y'; anything other than
            ' exactly one row aborts.
            If sql_Select(SqlConnSubiekt, True, tab_Uzytkownik, "SELECT TOP 1 uz_Id, LTRIM (RTRIM (LTRIM(RTRIM (uz_Nazwisko))+' '+LTRIM (RTRIM (uz_Imie)))) as uz_Login, uz_Haslo FROM dbo.pd_Uzytkownik WHERE uz_Status=1 ORDER BY uz_Id", "Błąd sprawdzania użytkownika do dodania rozrachunków", Nothing, 1500, Nothing) Then
                If tab_Uzytkownik.Rows.Count = 1 Then
                    id_uz = CInt(tab_Uzytkownik.Rows(0).Item("uz_Id"))
                    operatorLogin = CStr(tab_Uzytkownik.Rows(0).Item("uz_Login"))
                    operatorHaslo = CStr(tab_Uzytkownik.Rows(0).Item("uz_Haslo"))
                Else
                    tab1.Dispose()
                    tabKlineta.Dispose()
                    Try
                        SqlConnSubiekt.Close()
                    Catch ex As Exception
                    End Try
                    Call tipshowtbc(bt_wczytaj_Rozrach, "Błąd..", True)
                    Exit Sub
                End If
            Else
                tab1.Dispose()
                tabKlineta.Dispose()
                Try
                    SqlConnSubiekt.Close()
                Catch ex As Exception
                End Try
                Call tipshowtbc(bt_wczytaj_Rozrach, "Błąd..", True)
                Exit Sub
            End If

            ' The dictionary connection is closed before the file work; a connection is made again
            ' only after the user confirms, in a way that depends on the Sfera choice.
            Try
                SqlConnSubiekt.Close()
            Catch ex As Exception

            End Try

            ''''''''''''''''''''''''''''''''''''
            'Tworzenie Schema.ini
            ''''''''''''''''''''''''''''''''''''
            eppDokMan = System.IO.Path.GetTempPath & System.IO.Path.GetFileNameWithoutExtension(System.IO.Path.GetRandomFileName) & ".txt"
            ' Random names avoid clashing with leftovers in the temp folder, and the .txt
            ' extension is what the Jet text driver expects for a table name.
            eppInfoTmp = System.IO.Path.GetTempPath & System.IO.Path.GetFileNameWithoutExtension(System.IO.Path.GetRandomFileName) & ".txt"

            enable_import = True
            cb_enable = True

            Try
                ' The .epp file is read with code page 1250, matching the ANSI character set that
                ' schema.ini declares for the copies.
                eppRead = New System.IO.StreamReader(tx_file.Text, System.Text.Encoding.GetEncoding(1250))
                ' This scan stops as soon as a [NAGLOWEK] followed by the ROZRACHUNKI line is
                ' found, leaving the reader positioned right after that header line for the copy
                ' below.
                While eppRead.Peek <> -1 And enable_import = True
                    tmpStrD = eppRead.ReadLine
                    ' Copies the non-empty lines after [INFO] until a line starting with "["; that
                    ' bracket line stays in tmpStrD, so the [NAGLOWEK] test below still sees it.
                    ' cb_enable is never set back, so only the first [INFO] section is copied.
                    If StrComp(tmpStrD.Trim.ToUpper, "[INFO]") = 0 AndAlso eppRead.Peek <> -1 Then
                        'kopiowanie sekcji "Informacje dodatkowe"
                        schemaW = New System.IO.StreamWriter(eppDokMan, False, System.Text.Encoding.GetEncoding(1250))
                        While eppRead.Peek <> -1 And cb_enable = True
                            tmpStrD = eppRead.ReadLine

                            If Strings.Left(tmpStrD, 1) = "[" Then
                                cb_enable = False
                            End If
                            If String.IsNullOrEmpty(tmpStrD.Trim) = False AndAlso cb_enable = True Then
                                schemaW.WriteLine(tmpStrD)
                            End If
                            ' The version is recognised from the first eight characters, quotes
                            ' included, so a line starting "1.05.2", with quotes, sets 2; the
                            ' check only runs inside the [INFO] section.
                            If enable_import = True AndAlso String.IsNullOrEmpty(tmpStrD.Trim) = False AndAlso Strings.Left(tmpStrD, 8) = """1.05.1""" Then
                                i_actverss = 1
                            End If
                            If enable_import = True AndAlso String.IsNullOrEmpty(tmpStrD.Trim) = False AndAlso Strings.Left(tmpStrD, 8) = """1.05.2""" Then
                                i_actverss = 2
                            End If
                        End While
                        schemaW.Close()
                        schemaW.Dispose()
                    End If
                    ' Headers describing other data are passed over and scanning goes on; only the
                    ' quoted ROZRACHUNKI keyword, compared trimmed and upper-cased, stops it.
                    If tmpStrD.Trim.ToUpper = "[NAGLOWEK]" AndAlso eppRead.Peek <> -1 Then
                        'sprawdzanie podstawowych danych
                        tmpStrD = eppRead.ReadLine
                        If StrComp(tmpStrD.ToUpper.Trim, """ROZRACHUNKI""") = 0 Then
                            enable_import = False
                        End If
                    End If
                End While
                ' Only when the settlement header was found are the content lines copied;
                ' otherwise eppInfoTmp is never written.
                If enable_import = False Then
                    'kopiowanie sekcji Zawartości
                    schemaW = New System.IO.StreamWriter(eppInfoTmp, False, System.Text.Encoding.GetEncoding(1250))
                    enable_import = True
                    'szukanie sekcji [ZAWARTOSC]
                    While eppRead.Peek <> -1 And enable_import = True
                        tmpStrD = eppRead.ReadLine
                        If StrComp(tmpStrD.Trim.ToUpper, "[ZAWARTOSC]") = 0 Then
                            enable_import = False
                        End If
                    End While
                    enable_import = True
                    ' Copies non-empty lines until the next [NAGLOWEK] or [ZAWARTOSC], so only the
                    ' first content block after the ROZRACHUNKI header is imported.
                    While eppRead.Peek <> -1 And enable_import = True
                        tmpStrD = eppRead.ReadLine
                        If StrComp(tmpStrD.Trim.ToUpper, "[NAGLOWEK]") <> 0 And StrComp(tmpStrD.Trim.ToUpper, "[ZAWARTOSC]") <> 0 Then
                            If String.IsNullOrEmpty(tmpStrD.Trim) = False Then schemaW.WriteLine(tmpStrD)
                        Else
                            enable_import = False
                        End If
                    End While
                    schemaW.Close()
                    schemaW.Dispose()
                    eppRead.Close()
                    eppRead.Dispose()
                End If

                Try
                    ' schema.ini must sit in the same folder as the data files and hold one
                    ' section per file name, or the text driver falls back to its own guesses
                    ' about columns and types.
                    schemaW = New System.IO.StreamWriter(System.IO.Path.GetDirectoryName(eppDokMan) & "\schema.ini", False, System.Text.Encoding.GetEncoding(1250)) 'Bez tego pliku nie odczyta formaty!!!!!!

                    schemaW.WriteLine("[" & System.IO.Path.GetFileName(eppDokMan) & "]")
                    schemaW.WriteLine("CharacterSet = ANSI")
                    schemaW.WriteLine("Format = CSVDelimited")
                    schemaW.WriteLine("MaxScanRows = 0")
                    schemaW.WriteLine("ColNameHeader = False")
                    ' Dates in the file are 14-digit timestamps, and this format lets the driver
                    ' return them as DateTime values, which the row checks test for.
                    schemaW.WriteLine("DateTimeFormat = yyyymmddhhnnss")
                    schemaW.WriteLine("CurrencySymbol = 0")
                    ' A dot as decimal separator and no thousands separator make amounts parse the
                    ' same way whatever the regional settings are.
                    schemaW.WriteLine("CurrencyDigits = 4")
                    schemaW.WriteLine("CurrencyNegFormat = 0")
                    schemaW.WriteLine("CurrencyThousandSymbol= ")
                    schemaW.WriteLine("CurrencyDecimalSymbol=. ")
                    schemaW.WriteLine("DecimalSymbol=. ")
                    ' Of these 24 columns only NazwaDl (index 6), DataOd (16), DataDo (17),
                    ' Wykonal (18) and Data (19) are read, for the confirmation prompt.
                    schemaW.WriteLine("Col1=""Wersja"" Char Width 50")
                    schemaW.WriteLine("Col2=""Cel"" Byte")
                    schemaW.WriteLine("Col3=""Strona"" Short")
                    schemaW.WriteLine("Col4=""Program"" Char Width 255")
                    schemaW.WriteLine("Col5=""KodNadawcy"" Char Width 20")
                    schemaW.WriteLine("Col6=""Nazwa"" Char Width 40")
                    schemaW.WriteLine("Col7=""NazwaDl"" Char Width 255")
                    schemaW.WriteLine("Col8=""Miasto"" Char Width 30")
                    schemaW.WriteLine("Col9=""KodPoczt"" Char Width 6")
                    schemaW.WriteLine("Col10=""Ulica"" Char Width 50")
                    schemaW.WriteLine("Col11=""NIP"" Char Width 20")
                    schemaW.WriteLine("Col12=""MagKod"" Char Width 20")
                    schemaW.WriteLine("Col13=""MagNazwa"" Char Width 40")
                    schemaW.WriteLine("Col14=""MagOpis"" Char Width 255")
                    schemaW.WriteLine("Col15=""MagAnalityka"" Char Width 5")
                    schemaW.WriteLine("Col16=""Okres"" Bit")
                    schemaW.WriteLine("Col17=""DataOd"" Date")
                    schemaW.WriteLine("Col18=""DataDo"" Date")
                    schemaW.WriteLine("Col19=""Wykonal"" Char Width 50")
                    schemaW.WriteLine("Col20=""Data"" Date")
                    schemaW.WriteLine("Col21=""Panstwo"" Char Width 30")
                    schemaW.WriteLine("Col22=""UEPrefiks"" Char Width 2")
                    schemaW.WriteLine("Col23=""UENIP"" Char Width 20")
                    schemaW.WriteLine("Col24=""UEPlatnikVAT"" Bit")

                    schemaW.WriteLine("")


                    ' The declared types decide the runtime types of tab2's cells: the second pass
                    ' accepts Byte columns only as System.Byte, Currency only as System.Decimal
                    ' and Date only as System.DateTime.
                    schemaW.WriteLine("[" & System.IO.Path.GetFileName(eppInfoTmp) & "]")
                    schemaW.WriteLine("CharacterSet = ANSI")
                    schemaW.WriteLine("Format = CSVDelimited")
                    schemaW.WriteLine("MaxScanRows = 0")
                    schemaW.WriteLine("ColNameHeader = False")
                    schemaW.WriteLine("DateTimeFormat = yyyymmddhhnnss")
                    schemaW.WriteLine("CurrencySymbol = 0")
                    schemaW.WriteLine("CurrencyDigits = 4")
                    schemaW.WriteLine("CurrencyNegFormat = 0")
                    schemaW.WriteLine("CurrencyThousandSymbol= ")
                    schemaW.WriteLine("CurrencyDecimalSymbol=. ")
                    schemaW.WriteLine("DecimalSymbol=. ")
                    schemaW.WriteLine("Col1=""Cel"" Byte")
                    schemaW.WriteLine("Col2=""Symbol"" Text Width 20")
                    schemaW.WriteLine("Col3=""Data_Rozr"" Date")
                    schemaW.WriteLine("Col4=""Data_Termin"" Date")
                    schemaW.WriteLine("Col5=""Dokument"" Char Width 80")
                    schemaW.WriteLine("Col6=""Waluta"" Char Width 10")
                    schemaW.WriteLine("Col7=""Kwota_pierwotna"" Currency")
                    schemaW.WriteLine("Col8=""Kwota_pozostala"" Currency")
                    schemaW.WriteLine("Col9=""Odsetki_typ"" Byte")
                    schemaW.WriteLine("Col10=""Odsetki_prc"" Currency")
                    schemaW.WriteLine("Col11=""Status_Rozrach"" Byte")
                    schemaW.WriteLine("Col12=""Korekta_Rozrach"" Byte")
                    schemaW.WriteLine("Col13=""Waluta_Data"" Date")
                    schemaW.WriteLine("Col14=""Waluta_Rodzaj"" Byte")
                    schemaW.WriteLine("Col15=""Waluta_Kurs"" Currency")
                    schemaW.WriteLine("Col16=""NIP"" Char Width 80")
                    schemaW.WriteLine("Col17=""Nazwa"" Text Width 80")
                    schemaW.WriteLine("Col18=""Jednorazowy"" Byte")
                    schemaW.WriteLine("Col19=""NazwaPelna"" Char Width 80")
                    schemaW.WriteLine("Col20=""Miasto"" Char Width 80")
                    schemaW.WriteLine("Col21=""KodPocztowy"" Char Width 80")
                    schemaW.WriteLine("Col22=""Adres"" Char Width 80")
                    schemaW.WriteLine("Col23=""Telefon"" Char Width 80")
                    schemaW.WriteLine("Col24=""Waluta_Jedn"" Currency")
                    ' The declared column count follows i_actverss, giving 24, 26 or 29 columns,
                    ' the same counts the format check after loading demands.
                    If i_actverss = 1 Or i_actverss = 2 Then
                        schemaW.WriteLine("Col25=""Kwota_VATpierwotna"" Currency") 'od wersji 1.05.01
                        schemaW.WriteLine("Col26=""Kwota_VATpozostala"" Currency") 'od wersji 1.05.01
                    End If
                    If i_actverss = 2 Then
                        schemaW.WriteLine("Col27=""MPP"" Byte") 'od wersji 1.05.02
                        schemaW.WriteLine("Col28=""Kategoria"" Char Width 50") 'od wersji 1.05.02
                        schemaW.WriteLine("Col29=""Flaga"" Char Width 50") 'od wersji 1.05.02
                    End If
                    schemaW.WriteLine("")
                    schemaW.Close()
                    schemaW.Dispose()
                Catch ex As Exception
                    ' A failure here leaves the temporary copies in the temp folder and ends the
                    ' import.
                    If schemaW IsNot Nothing Then schemaW.Dispose()
                    Call blad("Błąd zapisu pliku schema.ini", ex, Nothing, Nothing)
                    tab1.Dispose()
                    tabKlineta.Dispose()
                    Exit Sub
                End Try

            Catch ex As Exception
                ' Reached when reading the .epp file or writing a copy fails; no temporary file is
                ' removed on this path.
                ProgressBar.Visible = False
                Call blad("Błąd kopiowania pliku epp do plików pośrednich", ex, Nothing, Nothing)
                Exit Sub
            End Try

            ''''''''''''''''''''''''''''''''''
            'Wczytywanie plików pośrednich
            ''''''''''''''''''''''''''''''''''
            Try
                ' The text driver treats the temp folder as the database and each file in it as a
                ' table; HDR=No matches ColNameHeader = False in schema.ini.
                Dim dbConn2 As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & System.IO.Path.GetDirectoryName(eppDokMan) & ";Extended Properties=""Text;HDR=No;FMT=Delimited"";Persist Security Info=False")
                Dim oleda2 As New OleDbDataAdapter
                Dim olecmd As New OleDbCommand("SELECT * FROM " & System.IO.Path.GetFileName(eppDokMan), dbConn2)
                Dim olecmd2 As New OleDbCommand("SELECT * FROM " & System.IO.Path.GetFileName(eppInfoTmp), dbConn2)

                dbConn2.Open()
                oleda2.SelectCommand = olecmd
                ' One adapter fills both tables, first with the [INFO] copy and then with the
                ' settlement rows, swapping its SelectCommand in between.
                tab1.Clear()
                oleda2.Fill(tab1)

                tab2.Clear()
                oleda2.SelectCommand = olecmd2
                oleda2.Fill(tab2)

                dbConn2.Close()
                dbConn2.Dispose()
                olecmd.Dispose()
                olecmd2.Dispose()
                oleda2.Dispose()

            Catch ex As Exception
                Call blad("Błąd wczytania plików pośrednich EPP", ex, Nothing, Nothing)
                Exit Sub
            End Try

            ''''''''''''''''''''''''''''''''''''''
            'kasowanie plików pośrednich i schema.ini
            ''''''''''''''''''''''''''''''''''''''
            Try
                ' All three temporary files are removed once the data sits in memory; a failure
                ' here is only reported and the import goes on.
                If System.IO.File.Exists(eppDokMan) = True Then
                    System.IO.File.Delete(eppDokMan)
                End If
                If System.IO.File.Exists(eppInfoTmp) = True Then
                    System.IO.File.Delete(eppInfoTmp)
                End If
                If System.IO.File.Exists(System.IO.Path.GetDirectoryName(eppDokMan) & "\schema.ini") = True Then
                    System.IO.File.Delete(System.IO.Path.GetDirectoryName(eppDokMan) & "\schema.ini")
                End If
            Catch ex As Exception
                Call blad("Błąd kasowania plików tymczasowych", ex, Nothing, Nothing)
            End Try

            ' Requires at least one row in each table and the column count that the schema
            ' declares for the detected version (24, 26 or 29); anything else stops the import
            ' before any prompt.
            If tab1.Rows.Count = 0 Or tab2.Rows.Count = 0 Or (i_actverss = 0 And tab2.Columns.Count <> 24) Or (i_actverss = 1 And tab2.Columns.Count <> 26) Or (i_actverss = 2 And tab2.Columns.Count <> 29) Then
                Call blad("Brak danych w pliku EDI++ *.epp lub błędny format", Nothing, Nothing, Nothing)
                Exit Sub
            End If

            ' The prompt shows the sender details read from the first [INFO] row and uses the same
            ' <cr>, <c> and <b> tokens as the other FlexibleMessageBox prompts.
            eppConnectionStr = "Czy wczytać dane z pliku komunikacji pochodzące z podmiotu:<cr>"

            eppConnectionStr = eppConnectionStr & "<cr>Nazwa firmy: " & Lewo(tab1.Rows(0).Item(6), 50)
            eppConnectionStr = eppConnectionStr & "<cr>Dane z okresu: " & Dateconv2(tab1.Rows(0).Item(16)) & " - " & Dateconv2(tab1.Rows(0).Item(17))
            eppConnectionStr = eppConnectionStr & "<cr>Wykonany przez: " & Lewo(tab1.Rows(0).Item(18), 50)
            eppConnectionStr = eppConnectionStr & "<cr>Wykonana dnia: " & Dateconv2(tab1.Rows(0).Item(19))
            If i_actverss > 0 Then eppConnectionStr = eppConnectionStr & "<cr>Wersja EPP z danymi Podzielonej Płantości"
            eppConnectionStr = eppConnectionStr & "<cr><cr><c><b>Czy wykonać import ?</b>"
            ' Any answer other than No continues; No is the default button, so pressing Enter
            ' cancels.
            If FlexibleMessageBox.Show(eppConnectionStr, "Pytanie", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.No Then
                ''' wyświetl informację do importowanego modułu
                If cmb_epp_sfera.SelectedIndex = 2 Then
                    ' The second prompt warns that counterparties must be added from the same file
                    ' first, because rows whose ordinary counterparty is missing stop the whole
                    ' import at the first pass.
                    eppConnectionStr = "Wybrano import rozrachunków bez użycia Sfery dla Subiekta/Rewizora." & "<cr>"
                    eppConnectionStr = eppConnectionStr & "W przypadku wystąpienia błędów proszę spróbować zaimportować rozrachunki" & "<cr>"
                    eppConnectionStr = eppConnectionStr & "z wykorzystaniem Sfery."
                Else
                    eppConnectionStr = "Aby dodać rozrachunki z pliku EDI++ (*.epp) w podmiocie docelowym musi być aktywna" & "<cr>"
                    eppConnectionStr = eppConnectionStr & "SFERA dla Subiekta/Rewizora GT (może być w wersji próbnej)."
                End If
                eppConnectionStr = eppConnectionStr & "<cr><cr>Przed dodaniem rozrachunków należy z pliku EDI++" & "<cr>"
                eppConnectionStr = eppConnectionStr & "dodać wszystkich kontrahentów. Należy dodać ich opcją:" & "<cr>"
                eppConnectionStr = eppConnectionStr & NewLine(1) & "1. Będąc w module <b>Kontrahenci</b>, z Menu <b>Operacje</b> -> <b>Dodaj na podstawie</b>"
                eppConnectionStr = eppConnectionStr & NewLine(1) & "2. Wybrać żądany plik i wcisnąć <b>Wczytaj</b>, następnie: <b>Zaznacz wszystkie elementy</b> i <b>Wykonaj</b>"
                eppConnectionStr = eppConnectionStr & NewLine(1) & "Niewykonanie tej operacji spowoduje błąd dodawania rozrachunków<cr><cr>"
                If use_sfera Then
                    eppConnectionStr = eppConnectionStr & "Po wybraniu Tak zostanie uruchomiony Subiekt/Rewizor GT,<cr>należy się zalogować użytkownikiem z uprawnieniami do rozrachunków"
                End If
                eppConnectionStr = eppConnectionStr & "<cr><cr><cr><c><b>Czy kontynuować ?</b>"

                If FlexibleMessageBox.Show(eppConnectionStr, "Pytanie co dalej", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.No Then
                    ' With Sfera the program is started under the operator read from pd_Uzytkownik
                    ' and connected to the same server and database as the form's SQL login.
                    If use_sfera Then
                        Try
                            If _subb = True Then
                                sfera.Produkt = InsERT.ProduktEnum.gtaProduktSubiekt
                            Else
                                sfera.Produkt = InsERT.ProduktEnum.gtaProduktRewizor
                            End If
                            sfera.Baza = podmioty.Rows(cmb_pdm4_eppExport.SelectedIndex).Item("pd_licEmail").ToString.Trim
                            sfera.Serwer = tx_SqlSrv.Text.Trim

                            ' Checked means Windows authentication; otherwise mixed mode with the
                            ' SQL login and password typed on the form.
                            If ch_sqlauth.CheckState = CheckState.Checked Then
                                'Windows Authorisation Autentication
                                sfera.Autentykacja = InsERT.AutentykacjaEnum.gtaAutentykacjaWindows
                            Else
                                'Mixed mode SQL and Windows Autentication
                                sfera.Autentykacja = InsERT.AutentykacjaEnum.gtaAutentykacjaMieszana
                                sfera.Uzytkownik = tx_SqlLogin.Text.Trim
                                sfera.UzytkownikHaslo = tx_SqlPasswd.Text.Trim
                            End If
                            sfera.Operator = operatorLogin.Trim
                            sfera.OperatorHaslo = operatorHaslo.Trim
                        Catch ex As Exception
                            Call blad("Błąd", ex, Nothing, Nothing)
                            Exit Sub
                        End Try
                        subiekt = Nothing
                        rewizor = Nothing
                        Try
                            If _subb = True Then
                                ' A Nothing result ends the import without touching the database.
                                subiekt = DirectCast(sfera.Uruchom(0, 18), InsERT.Subiekt)
                                If IsNothing(subiekt) Then
                                    Call blad("Nie wybrano podmiotu mającego uruchomioną Sferę GT", Nothing, Nothing, Nothing)
                                    If Not (subiekt Is Nothing) Then
                                        subiekt.Zakoncz()
                                    End If
                                    Exit Sub
                                Else
                                    ' From here on SqlConnSubiekt is the running program's own
                                    ' ADO.NET connection, so the lookups and the
                                    ' odblokuj_zablokuj_kh calls run on that connection.
                                    SqlConnSubiekt = DirectCast(subiekt.Baza.PolaczenieAdoNet4_0, System.Data.SqlClient.SqlConnection)
                                    wersja_gt_id = WersjaGT(subiekt.WersjaTekst)
                                    sferaNazwa2 = subiekt.PodmiotNazwa
                                    set_program_active_sgt(False, subiekt)
                                End If
                            Else
                                rewizor = DirectCast(sfera.Uruchom(0, 18), InsERT.Rewizor)
                                If IsNothing(rewizor) Then
                                    Call blad("Nie wybrano podmiotu mającego uruchomioną Sferę GT", Nothing, Nothing, Nothing)
                                    If Not (rewizor Is Nothing) Then
                                        rewizor.Zakoncz()
                                    End If
                                    Exit Sub
                                Else
                                    SqlConnSubiekt = DirectCast(rewizor.Baza.PolaczenieAdoNet4_0, System.Data.SqlClient.SqlConnection)

                                    ' Rewizor's version is read from two characters starting at
                                    ' index 2 of its version string; for "1.57" that is "57",
                                    ' giving 5700. A non-numeric pair leaves wersja_gt_id at -1.
                                    If IsNumeric(rewizor.Wersja.Substring(2, 2)) = True AndAlso Integer.TryParse(rewizor.Wersja.Substring(2, 2), wersja_gt_id) Then wersja_gt_id = wersja_gt_id * 100

                                    sferaNazwa2 = rewizor.PodmiotNazwa
                                    set_program_active_rgt(False, rewizor)
                                End If
                            End If
                        Catch ex As Exception
                            Call blad("Błąd uruchomienia Insert GT", ex, Nothing, Nothing)
                            Exit Sub
                        End Try
                        ' Every exit after a successful start ends the running program with
                        ' Zakoncz and disposes its connection, so no Subiekt or Rewizor instance
                        ' is left open.
                        If wersja_gt_id < WersjaMin Then   'COMPTIBILITY
                            Call blad("Zbyt stara wersja Insert GT. Minimalna wymagana wersja to 1.57", Nothing, Nothing, Nothing)
                            Try
                                If Not (subiekt Is Nothing) Then
                                    subiekt.Zakoncz()
                                End If
                                If Not (rewizor Is Nothing) Then
                                    rewizor.Zakoncz()
                                End If
                                If Not (SqlConnSubiekt Is Nothing) Then
                                    SqlConnSubiekt.Dispose()
                                End If
                                ProgressBar.Visible = False
                                Exit Sub
                            Catch ex As Exception
                            End Try
                            Exit Sub
                        End If

                        ' The podmiot opened by Sfera may differ from the one chosen on the form;
                        ' the user may still go on, and everything below then writes to the
                        ' podmiot that Sfera opened.
                        If sferaNazwa2.Trim <> cmb_pdm4_eppExport.Text.Trim Then
                            eppConnectionStr = "Podmiot wybrany do dodania rozrachuków oraz ten uruchomiony przez Sferę są różne!"
                            eppConnectionStr = eppConnectionStr & NewLine(1) & "Podmiot wybrany w programie CynoZa: " & cmb_pdm4_eppExport.Text.Trim
                            eppConnectionStr = eppConnectionStr & NewLine(1) & "Podmiot wybrany przez Sfera GT             : " & sferaNazwa2.Trim
                            If FlexibleMessageBox.Show(eppConnectionStr & "<cr><cr><c><b>Czy kontynuować ?</b>", "Pytanie co dalej", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                                Try
                                    If Not (subiekt Is Nothing) Then
                                        subiekt.Zakoncz()
                                    End If
                                    If Not (rewizor Is Nothing) Then
                                        rewizor.Zakoncz()
                                    End If
                                    If Not (SqlConnSubiekt Is Nothing) Then
                                        SqlConnSubiekt.Dispose()
                                    End If
                                    ProgressBar.Visible = False
                                    Exit Sub
                                Catch ex As Exception
                                End Try
                                Exit Sub
                            End If
                        End If

                        'blokada wprowadzania dokumentów z okresu zamkniętego dla podmiotu dodawania

                        If sql_Select_Value(SqlConnSubiekt, True, blokada_db, "SELECT bl_id, bl_BlokadaSubiekt FROM dbo.pd_Blokada WHERE bl_id=1", "bl_BlokadaSubiekt", "Błąd odczytu daty blokady", Nothing, 1500, Nothing) Then
                            ' A lock date after the year-1980 cutoff triggers a warning; if the
                            ' user goes on, rows dated on or before it are skipped one by one in
                            ' the Sfera path. Values before the cutoff are reset to the 1900
                            ' value, which skips nothing.
                            If Not IsDBNull(blokada_db) _
                                AndAlso blokada_db > New DateTime(1980, 1, 1) AndAlso _
                                MsgBox("Uwaga !!! Jest ustawiona w Subiekcie GT blokada okresu do dnia: " & dt2str(blokada_db, Daty2StrEnum.Dt2StrPolska) & NewLine(1) _
                                       & "Dodanie rozrachunku z okresu blokady spowoduje wygnerowanie błędu. Zaleca się zdjęcie blokady okresu na czas dodawania rozrachunków" & NewLine(1) & NewLine(1) _
                                       & "Czy kontynuować dodawanie rozrachunków ?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "PYTANIE") = MsgBoxResult.No Then
                                Try
                                    If Not (subiekt Is Nothing) Then
                                        subiekt.Zakoncz()
                                    End If
                                    If Not (rewizor Is Nothing) Then
                                        rewizor.Zakoncz()
                                    End If
                                    If Not (SqlConnSubiekt Is Nothing) Then
                                        SqlConnSubiekt.Dispose()
                                    End If
                                    ProgressBar.Visible = False
                                    Exit Sub
                                Catch ex As Exception
                                End Try
                                Exit Sub
                            End If
                            If blokada_db < New DateTime(1980, 1, 1) Then blokada_db = New DateTime(1900, 1, 1)
                        End If
                    Else   ' Nie Sferowa

                        ' Without Sfera the minimum version is checked against the podmiot's
                        ' stored pd_Wersja, since no running program can report it.
                        wersja_gt_id = WersjaGT(podmioty.Rows(cmb_pdm4_eppExport.SelectedIndex).Item("pd_Wersja").ToString) 'COMPTIBILITY
                        If wersja_gt_id < WersjaMin Then
                            Call blad("Zbyt stara wersja Insert GT. Minimalna wymagana wersja to 1.57", Nothing, Nothing, Nothing)
                            Exit Sub
                        End If

                        ' Pools are cleared before a new connection is made for the direct writes,
                        ' so older pooled connections to the database are dropped first.
                        SqlConnection.ClearAllPools()
                        SqlConnSubiekt = NewSqlConn(podmioty.Rows(cmb_pdm4_eppExport.SelectedIndex).Item("pd_licEmail").ToString.Trim, 0)
                        Try
                            If SqlConnSubiekt.State <> ConnectionState.Open Then SqlConnSubiekt.Open()
                        Catch ex As Exception
                            Call blad("Błąd otwarcia połączenia do SQL", Nothing, Nothing, Nothing)
                            Exit Sub
                        End Try

                        ' When pracuje_subiekt reports that the database is in use, the import
                        ' stops before the first pass.
                        If pracuje_subiekt(SqlConnSubiekt, podmioty.Rows(cmb_pdm4_eppExport.SelectedIndex).Item("pd_licEmail"), True) = True Then
                            Call tipshowtbc(bt_wczytaj_Rozrach, "Baza jest w użyciu", True)
                            Exit Sub
                        End If

                    End If

                    ''''''''''''''''''''''''''
                    ' PETLA PO PLIKU (sprawdzanie kontrahentów)
                    ''''''''''''''''''''''''''

                    ProgressBar.Value = 0
                    ProgressBar.Visible = True
                    count1 = 0
                    plik_SQL_erase = tab2.Rows.Count
                    off1 = True
                    eppConnectionStr = ""
                    txt_mag = st_mag.Text
                    st_mag.Visible = True
                    st_mag.Text = "Testowanie kontrahentów"
                    MainStatusStrip.Refresh()
                    Application.DoEvents()

                    ' The first pass only reads; it checks each row with a non-empty symbol and
                    ' rr_jednorazowy = 0, while one-off and invalid rows are left to the second
                    ' pass.
                    For Each eppRow In tab2.Rows
                        count1 = count1 + 1
                        ' This pass fills the bar from 0 to 20; with 50 rows, row 25 gives Int(25
                        ' / 50 * 20) = 10.
                        ProgressBar.Value = Int(count1 / plik_SQL_erase * 20)
                        'kontrahent - symbol
                        If Not IsDBNull(eppRow(1)) Then
                            rr_symbol = Strings.Left(eppRow(1).ToString, 20)
                        Else
                            rr_symbol = ""
                        End If
                        'NIP kontrahenta
                        If Not IsDBNull(eppRow(15)) AndAlso String.IsNullOrEmpty(eppRow(15).ToString.Trim) = False Then
                            rr_nip = Strings.Left(eppRow(15).ToString.Trim, 20)
                        Else
                            rr_nip = ""
                        End If

                        ' nazwa kontrahenta
                        If Not IsDBNull(eppRow(16)) AndAlso String.IsNullOrEmpty(eppRow(16).ToString) = False Then
                            rr_nazwa = Strings.Left(eppRow(16).ToString.Trim, 50)
                        Else
                            rr_nazwa = ""
                        End If

                        ' rodzaj kontrahenta
                        If Not IsDBNull(eppRow(17)) AndAlso eppRow(17).GetType Is Type.GetType("System.Byte") Then
                            rr_jednorazowy = eppRow(17)
                        Else
                            rr_jednorazowy = -1    ' wartość ignorowana lub błędna
                        End If

                        tmpStrD = ""

                        ' Strips dashes, spaces and every "PL" from the NIP, so "PL 111-22-33-444"
                        ' becomes "1112233444"; the SQL side applies the same REPLACE chain to
                        ' adr_NIP so both forms compare equal.
                        tzz = rr_nip.Replace("-", "").Replace(" ", "").Replace("PL", "")
                        'warunek wyszukiwania kontrahenta - nip lub symbol
                        If String.IsNullOrEmpty(rr_symbol) = False AndAlso rr_jednorazowy = 0 Then
                            ' Mode 0 matches on symbol; mode 1 on normalised NIP among non one-off
                            ' counterparties, or on exact name when the file has no NIP; mode 2 on
                            ' symbol, confirmed by NIP when one exists.
                            Select Case cmb_epp_uzganianie.SelectedIndex
                                Case 0 ' uzgadnianie po symbolu kontrahenta
                                    tmpStrD = "kh_symbol=" & str2sqlQuot(rr_symbol, True)
                                Case 1 ' uzgadniając po NIPie, a w przypadku jego braku z nazwą kontrahenta
                                    If Not String.IsNullOrEmpty(tzz) Then
                                        tmpStrD = "kh_Jednorazowy=0 and REPLACE (REPLACE (REPLACE (adr_NIP,' ',''),'-',''),'PL','')=" & str2sqlQuot(tzz, True)
                                    Else
                                        tmpStrD = "kh_Jednorazowy=0 and adr_Nazwa=" & str2sqlQuot(rr_nazwa, True)
                                    End If
                                Case 2 'uzgadnianie po symbolu kontrahentów i potwierdzenie przez porównanie NIPu
                                    If Not String.IsNullOrEmpty(tzz) Then
                                        tmpStrD = "kh_symbol=" & str2sqlQuot(rr_symbol, True) & " AND REPLACE (REPLACE (REPLACE (adr_NIP,' ',''),'-',''),'PL','')=" & str2sqlQuot(tzz, True)
                                    Else 'brak NIPu
                                        tmpStrD = "kh_symbol=" & str2sqlQuot(rr_symbol, True)
                                    End If
                                Case Else ' gdy nie wybrano rodzaju uzgadniania kontrahenta
                                    tmpStrD = ""
                            End Select

                            id_kh = -1
                            ' A failed query or no kh_id found counts as a missing counterparty
                            ' and clears off1; the missing counterparties are collected into one
                            ' message, one line each.
                            If sql_Select_Value(SqlConnSubiekt, True, id_kh, "SELECT kh_id FROM dbo.kh__Kontrahent LEFT JOIN dbo.adr__Ewid ON (adr_IdObiektu=kh_id AND adr_TypAdresu=1) WHERE " & tmpStrD, "kh_id", "Błąd odczytu danych z bazy SQL.", Nothing, 1500, Nothing) = False OrElse id_kh < 0 Then
                                eppConnectionStr = eppConnectionStr & "Brak właściwego kontrahenta: " & rr_symbol & ", " & rr_nazwa & "  NIP: " & rr_nip & NewLine(1)
                                off1 = False
                            End If
                        End If
                    Next
                    st_mag.Text = txt_mag
                    st_mag.Visible = False
                    MainStatusStrip.Refresh()
                    Application.DoEvents()
                    ' A single missing counterparty cancels the whole import: the list is shown,
                    ' the running program is ended and the connection disposed before anything has
                    ' been written.
                    If off1 = False Then
                        eppConnectionStr = eppConnectionStr & NewLine(1) & NewLine(1) & "UWAGA ! Brakujących kontrahentów należy dodać opcją programu Subiekt GT/Rewizor GT: " & NewLine(1)
                        eppConnectionStr = eppConnectionStr & "1. Będąc w module Kontrahenci, z Menu Operacje - Dodaj na podstawie" & NewLine(1)
                        eppConnectionStr = eppConnectionStr & "2. Wybrać żądany plik i wcisnąć Wczytaj, następnie: Zaznacz wszystkie elementy i Wykonaj" & NewLine(1)
                        eppConnectionStr = eppConnectionStr & "Niewykonanie tej operacji spowoduje błąd dodawania rozrachunków" & NewLine(1) & NewLine(1)
                        Dim frmResult As New result
                        frmResult.tx_Opis.Text = ""
                        frmResult.DodajTekst("Lista brakujących kontrahentów w Insert GT" & NewLine(1) & NewLine(1))
                        frmResult.DodajTekst(eppConnectionStr)
                        frmResult.bt_zamknij.Show()
                        frmResult.bt_zamknij.Focus()
                        frmResult.ShowDialog(Me)
                        frmResult.Dispose()
                        Activate()

                        Try
                            If use_sfera Then
                                If Not (subiekt Is Nothing) Then
                                    subiekt.Zakoncz()
                                End If
                                If Not (rewizor Is Nothing) Then
                                    rewizor.Zakoncz()
                                End If
                            End If
                            If Not (SqlConnSubiekt Is Nothing) Then
                                SqlConnSubiekt.Dispose()
                            End If
                        Catch ex As Exception
                        End Try

                        ProgressBar.Visible = False
                        Exit Sub
                    End If
                    ''
                    count1 = 0

                    ' The log worker is started, and this thread waits in 100 ms steps, with no
                    ' time limit, until _cancelState exists and reports InitOK, because LogResult
                    ' and the Przerwij checks below need it.
                    _cancelState = Nothing
                    bgwLogResult = New System.ComponentModel.BackgroundWorker With {.WorkerSupportsCancellation = True}
                    bgwLogResult_work = True
                    bgwLogResult.RunWorkerAsync()

                    While _cancelState Is Nothing OrElse Not _cancelState.InitOK
                        System.Threading.Thread.Sleep(100)
                    End While
                    LogResult("Log importu rozrachunków" & NewLine(1) & vbNewLine)
                    ' Generated symbols start from JEDNORAZ_1 for each run.
                    wskaznik = 1

                    ''''''''''''''''''''''''''
                    ' PETLA PO PLIKU (dodawanie rozrachunków i płatności)
                    ''''''''''''''''''''''''''

                    For Each eppRow In tab2.Rows
                        ' Cancellation is checked at the start of each row and again after the
                        ' counterparty lookup, so a row already being saved is always finished.
                        If _cancelState.Przerwij = True Then
                            LogResult(vbNewLine & "Przerwano import")
                            Exit For
                        End If

                        ' Per-row values are reset so nothing from the previous row carries into a
                        ' row whose later columns are missing or whose format version lacks them.
                        tmpStrD = ""
                        _eppKwotaVatPierwotna = 0
                        _eppKwotaVatPozostala = 0
                        rr_mpp = 0
                        rr_kategoria = ""
                        rr_flaga = ""
                        ' typ rozliczenia
                        If Not IsDBNull(eppRow(0)) AndAlso eppRow(0).GetType Is Type.GetType("System.Byte") Then
                            ' Each numeric column is accepted only with the exact runtime type the
                            ' schema gives it; any other value becomes -1 so that the record check
                            ' below rejects the row.
                            _eppTypRozrachunku = eppRow(0)
                        Else
                            _eppTypRozrachunku = -1   ' wartość ignorowana lub błędna
                        End If

                        ' symbol kontrahenta
                        If Not IsDBNull(eppRow(1)) Then
                            rr_symbol = Strings.Left(eppRow(1).ToString, 20)
                        Else
                            rr_symbol = ""
                        End If

                        ' data rozrachunku
                        If Not IsDBNull(eppRow(2)) AndAlso eppRow(2).GetType Is Type.GetType("System.DateTime") AndAlso eppRow(2) > New DateTime(1970, 1, 1) Then
                            ' Dates must be DateTime values after 1970; otherwise the 1900 value
                            ' marks them missing, which the record check rejects for the
                            ' settlement date.
                            actual_data_sys = eppRow(2)
                        Else
                            actual_data_sys = New DateTime(1900, 1, 1)
                        End If

                        ' termin płatności
                        If Not IsDBNull(eppRow(3)) AndAlso eppRow(3).GetType Is Type.GetType("System.DateTime") AndAlso eppRow(3) > New DateTime(1970, 1, 1) Then
                            ' A term earlier than the settlement date is replaced by the
                            ' settlement date. A missing term keeps the 1900 value; for a
                            ' receivable or payable in the Sfera path that value is earlier than
                            ' the date, so the row is logged as unsupported and not saved.
                            If eppRow(3) >= actual_data_sys Then
                                actual_data_dokum = eppRow(3)
                            Else
                                'termin płatności wcześniejszy niż data rozrachunku nie jest stosowany
                                actual_data_dokum = actual_data_sys
                            End If
                        Else
                            actual_data_dokum = New DateTime(1900, 1, 1)
                        End If

                        ' numer dokumentu
                        If Not IsDBNull(eppRow(4)) Then
                            ' The document number is trimmed and cut to 144 characters before
                            ' becoming the document's full number.
                            rr_dokument = Strings.Left(eppRow(4).ToString.Trim, 144)
                        Else
                            rr_dokument = ""
                        End If

                        ' waluta
                        If Not IsDBNull(eppRow(5)) AndAlso String.IsNullOrEmpty(eppRow(5).ToString.Trim) = False Then
                            ' The currency code is cut to 3 characters; an empty code rejects the
                            ' row.
                            rr_waluta = Strings.Left(eppRow(5).ToString.Trim, 3)
                        Else
                            rr_waluta = ""
                        End If

                        'Kwota pierwotna i pozostała
                        If Not IsDBNull(eppRow(6)) AndAlso eppRow(6).GetType Is Type.GetType("System.Decimal") Then
                            kwota_pierwotna = eppRow(6)
                        Else
                            ' A missing amount becomes -1, and because the check rejects anything
                            ' below 0, a negative amount in the file is rejected in the same way.
                            kwota_pierwotna = -1   ' wartość ignorowana lub błędna
                        End If

                        If Not IsDBNull(eppRow(7)) AndAlso eppRow(7).GetType Is Type.GetType("System.Decimal") Then
                            kwota_pozostala = eppRow(7)
                        Else
                            kwota_pozostala = -1  ' wartość ignorowana lub błędna
                        End If

                        'odsetki typ
                        If Not IsDBNull(eppRow(8)) AndAlso eppRow(8).GetType Is Type.GetType("System.Byte") Then
                            _eppOdsetkiTyp = eppRow(8)
                        Else
                            ' Interest type, rate, status and correction flag are all required; a
                            ' missing rate rejects the row even when the interest type does not
                            ' use it.
                            _eppOdsetkiTyp = -1
                        End If

                        'odsetki stopa
                        If Not IsDBNull(eppRow(9)) AndAlso eppRow(9).GetType Is Type.GetType("System.Decimal") Then
                            _eppOdsetkiSTopa = eppRow(9)
                        Else
                            _eppOdsetkiSTopa = -1  ' NULL
                        End If

                        ' status rozrachunku
                        If Not IsDBNull(eppRow(10)) AndAlso eppRow(10).GetType Is Type.GetType("System.Byte") Then
                            _eppStatusRozrach = eppRow(10)
                        Else
                            _eppStatusRozrach = -1
                        End If

                        ' skorygowany
                        If Not IsDBNull(eppRow(11)) AndAlso eppRow(11).GetType Is Type.GetType("System.Byte") Then
                            _eppSkorygowany = eppRow(11)
                        Else
                            _eppSkorygowany = -1
                        End If

                        ' Waluta Data
                        If Not IsDBNull(eppRow(12)) AndAlso eppRow(12).GetType Is Type.GetType("System.DateTime") AndAlso eppRow(12) > New DateTime(1970, 1, 1) Then
                            ' Only the currency date lands here; it is never used by the Sfera
                            ' path.
                            _eppTermin = eppRow(12)
                        Else
                            _eppTermin = New DateTime(1900, 1, 1)
                        End If

                        ' rodzaj kursu waluty
                        If Not IsDBNull(eppRow(13)) AndAlso eppRow(13).GetType Is Type.GetType("System.Byte") Then
                            idx_val = eppRow(13)
                        Else
                            ' A missing rate kind defaults to 1, the average rate, and a missing
                            ' rate to 1.
                            idx_val = 1
                        End If

                        ' kurs waluty
                        If Not IsDBNull(eppRow(14)) AndAlso eppRow(14).GetType Is Type.GetType("System.Decimal") Then
                            _eppWalutaKurs = eppRow(14)
                        Else
                            _eppWalutaKurs = 1
                        End If

                        'NIP Kontrahent
                        If Not IsDBNull(eppRow(15)) AndAlso String.IsNullOrEmpty(eppRow(15).ToString.Trim) = False Then
                            ' Contact fields are trimmed and cut to fixed lengths: NIP 20, name
                            ' 50, full name 254, town 40, postcode 8, street 60, phone 35.
                            rr_nip = Strings.Left(eppRow(15).ToString.Trim, 20)
                        Else
                            rr_nip = ""
                        End If

                        ' nazwa kontrahenta
                        If Not IsDBNull(eppRow(16)) AndAlso String.IsNullOrEmpty(eppRow(16).ToString.Trim) = False Then
                            rr_nazwa = Strings.Left(eppRow(16).ToString, 50)
                        Else
                            rr_nazwa = ""
                        End If

                        ' rodzaj kontrahenta
                        If Not IsDBNull(eppRow(17)) AndAlso eppRow(17).GetType Is Type.GetType("System.Byte") Then
                            rr_jednorazowy = eppRow(17)
                        Else
                            rr_jednorazowy = -1    ' wartość ignorowana lub błędna
                        End If

                        'NazwaPelna Kontrahent
                        If Not IsDBNull(eppRow(18)) AndAlso String.IsNullOrEmpty(eppRow(18).ToString.Trim) = False Then
                            ' The escapes \#13 and \#10 in the full name are turned back into
                            ' carriage return and line feed before truncation.
                            rr_nazwaPelna = Strings.Left(eppRow(18).ToString.Replace("\#13", vbCr).Replace("\#10", vbLf), 254)
                        Else
                            rr_nazwaPelna = ""
                        End If

                        'Kontrahent Miejscowosc
                        If Not IsDBNull(eppRow(19)) AndAlso String.IsNullOrEmpty(eppRow(19).ToString.Trim) = False Then
                            rr_miasto = Strings.Left(eppRow(19).ToString.Trim, 40)
                        Else
                            rr_miasto = ""
                        End If

                        'Kontrahent KOD
                        If Not IsDBNull(eppRow(20)) AndAlso String.IsNullOrEmpty(eppRow(20).ToString.Trim) = False Then
                            rr_kodPocztowy = Strings.Left(eppRow(20).ToString.Trim, 8)
                        Else
                            rr_kodPocztowy = ""
                        End If

                        ' Adres Kontrahenta
                        If Not IsDBNull(eppRow(21)) AndAlso String.IsNullOrEmpty(eppRow(21).ToString.Trim) = False Then
                            rr_adres = Strings.Left(eppRow(21).ToString.Trim, 60)
                        Else
                            rr_adres = ""
                        End If

                        'Numer telefonu kontrahenta
                        If Not IsDBNull(eppRow(22)) AndAlso String.IsNullOrEmpty(eppRow(22).ToString.Trim) = False Then
                            rr_telefon = Strings.Left(eppRow(22).ToString.Trim, 35)
                        Else
                            rr_telefon = ""
                        End If

                        'jednostka waluty
                        If Not IsDBNull(eppRow(23)) AndAlso eppRow(23).GetType Is Type.GetType("System.Decimal") Then
                            ' A missing currency unit defaults to 1; a unit of zero or less
                            ' rejects the row.
                            _eppWalutaJedn = eppRow(23)
                        Else
                            _eppWalutaJedn = 1
                        End If


                        ' Assigning Nothing to a Decimal gives 0, so the VAT amounts stay 0 unless
                        ' the file's version provides them.
                        _eppKwotaVatPierwotna = Nothing
                        _eppKwotaVatPozostala = Nothing

                        ' Columns 24 and 25 exist only in layouts 1 and 2, and columns 26 to 28
                        ' only in layout 2, so reading them is gated by i_actverss to stay inside
                        ' tab2's column range.
                        If i_actverss = 1 Or i_actverss = 2 Then
                            If Not IsDBNull(eppRow(24)) AndAlso eppRow(24).GetType Is Type.GetType("System.Decimal") Then
                                _eppKwotaVatPierwotna = eppRow(24)
                            End If

                            If Not IsDBNull(eppRow(25)) AndAlso eppRow(25).GetType Is Type.GetType("System.Decimal") Then
                                _eppKwotaVatPozostala = eppRow(25)
                            End If
                        End If


                        If i_actverss = 2 Then
                            ' od wersji 1.05.02

                            If Not IsDBNull(eppRow(26)) AndAlso eppRow(26).GetType Is Type.GetType("System.Byte") Then
                                rr_mpp = eppRow(26)
                            End If

                            If Not IsDBNull(eppRow(27)) AndAlso String.IsNullOrEmpty(eppRow(27).ToString.Trim) = False Then
                                rr_kategoria = Strings.Left(eppRow(27).ToString, 50) 'kategoria
                            Else
                                rr_kategoria = ""
                            End If

                            If Not IsDBNull(eppRow(28)) AndAlso String.IsNullOrEmpty(eppRow(28).ToString.Trim) = False Then
                                rr_flaga = Strings.Left(eppRow(28).ToString, 50) 'flaga
                            Else
                                rr_flaga = ""
                            End If
                        End If


                        ' Builds the log suffix from type and remaining amount; for type 39 and
                        ' 1234.5 in PLN it is " Nal: PLN 1 234.50". The spaces in the format are
                        ' literals, hence the Trim that drops those left over before short
                        ' numbers.
                        txx = " "
                        Select Case _eppTypRozrachunku
                            Case 17
                                txx = txx & "KP/SpNal"
                            Case 18
                                txx = txx & "KW/SpZob"
                            Case 19
                                txx = txx & "BP/SpNal"
                            Case 20
                                txx = txx & "BW/SpZob"
                            Case 39
                                txx = txx & "Nal"
                            Case 40
                                txx = txx & "Zob"
                            Case 41
                                txx = txx & "SpNal"
                            Case 42
                                txx = txx & "SpZob"
                            Case Else
                                txx = txx & "TYP ??"
                        End Select

                        txx = txx & ": " & rr_waluta & " " & kwota_pozostala.ToString("### ### ### ### ##0.00").Trim

                        'Kontrola rekordów
                        If (_eppTypRozrachunku < 0) _
                            OrElse (actual_data_sys = New DateTime(1900, 1, 1)) _
                            OrElse (String.IsNullOrEmpty(rr_waluta)) _
                            OrElse (kwota_pierwotna < 0) _
                            OrElse (kwota_pozostala < 0) _
                            OrElse (_eppOdsetkiTyp < 0) _
                            OrElse (_eppOdsetkiSTopa < 0) _
                            OrElse (_eppStatusRozrach < 0) _
                            OrElse (_eppSkorygowany < 0) _
                            OrElse (rr_jednorazowy < 0) _
                            OrElse (_eppWalutaJedn <= 0) _
                            Then
                            ' Setting both markers to -1 makes the next test skip the row after
                            ' this single error line; a type of 0 passes the check but fails the
                            ' next test, so it is skipped without a log line.
                            _eppTypRozrachunku = -1
                            rr_jednorazowy = -1
                            LogResult("BŁĄD: Pominięto rozrachunek (Błędne dane w pliku EPP) dla dokumentu: " & rr_dokument & " kontrahent: " & rr_nazwa & " (" & rr_symbol & ")" & txx & NewLine(1))
                        End If

                        If _eppTypRozrachunku > 0 And rr_jednorazowy >= 0 Then
                            kontrahent_ok = True

                            ' Receivables (39) depend on cb_nal, payables (40) on cb_zob,
                            ' receivable payments (17, 19, 41) on cb_snal and payable payments
                            ' (18, 20, 42) on cb_szob; a row of an unchecked type is logged as
                            ' skipped.
                            If _eppTypRozrachunku = 39 And cb_nal.Checked = False Then
                                kontrahent_ok = False
                            End If
                            If _eppTypRozrachunku = 40 And cb_zob.Checked = False Then
                                kontrahent_ok = False
                            End If
                            If (_eppTypRozrachunku = 17 Or _eppTypRozrachunku = 19 Or _eppTypRozrachunku = 41) And cb_snal.Checked = False Then
                                kontrahent_ok = False
                            End If
                            If (_eppTypRozrachunku = 18 Or _eppTypRozrachunku = 20 Or _eppTypRozrachunku = 42) And cb_szob.Checked = False Then
                                kontrahent_ok = False
                            End If

                            If kontrahent_ok Then
                                'warunek wyszukiwania kontrahenta - nip lub symbol
                                If rr_jednorazowy = 0 Then
                                    ' The second pass repeats the matching rules of the first
                                    ' pass, but keeps the result rows in tabKlineta because the
                                    ' Sfera path needs the kh_id.
                                    tzz = rr_nip.Replace("-", "").Replace(" ", "").Replace("PL", "")
                                    Select Case cmb_epp_uzganianie.SelectedIndex
                                        Case 0 ' uzgadnianie po symbolu kontrahenta
                                            tmpStrD = "kh_symbol=" & str2sqlQuot(rr_symbol, True)
                                        Case 1 ' uzgadniając po NIPie, a w przypadku jego braku z nazwą kontrahenta
                                            If Not String.IsNullOrEmpty(tzz) Then
                                                tmpStrD = "kh_Jednorazowy=0 AND REPLACE (REPLACE (REPLACE (adr_NIP,' ',''),'-',''),'PL','')=" & str2sqlQuot(tzz, True)
                                            Else
                                                tmpStrD = "kh_Jednorazowy=0 AND adr_Nazwa=" & str2sqlQuot(rr_nazwa, True)
                                            End If
                                        Case 2 'uzgadnianie po symbolu kontrahentów i potwierdzenie przez porównanie NIPu
                                            If Not String.IsNullOrEmpty(tzz) Then
                                                tmpStrD = "kh_symbol=" & str2sqlQuot(rr_symbol, True) & " AND REPLACE (REPLACE (REPLACE (adr_NIP,' ',''),'-',''),'PL','')=" & str2sqlQuot(tzz, True)
                                            Else 'brak NIPu
                                                tmpStrD = "kh_symbol=" & str2sqlQuot(rr_symbol, True)
                                            End If
                                        Case Else ' gdy nie wybrano rodzaju uzgadniania kontrahenta
                                            tmpStrD = ""
                                    End Select

                                    ' A failed query empties tabKlineta, so the row is logged as
                                    ' having no counterparty instead of using stale data.
                                    If sql_Select(SqlConnSubiekt, True, tabKlineta, "SELECT kh_id FROM dbo.kh__Kontrahent LEFT JOIN dbo.adr__Ewid ON (adr_IdObiektu=kh_id AND adr_TypAdresu=1) WHERE " & tmpStrD, "Błąd wyszukania danych kontrahenta: " & rr_nazwa & "(" & tzz & ")", Nothing, 1500, Nothing) = False Then
                                        tabKlineta.Rows.Clear()
                                    End If
                                Else
                                    ' One-off rows do not search here; the table is emptied and
                                    ' the counterparty is resolved or created inside the Sfera
                                    ' branch.
                                    tabKlineta.Clear()
                                    tabKlineta.Rows.Clear()
                                End If
                                ' count1 counts only rows that reach this point, so this pass
                                ' fills the bar from 20 to 100; with 50 rows, the 25th counted row
                                ' gives 20 + Int(25 / 50 * 80) = 60.
                                count1 = count1 + 1

                                ProgressBar.Value = 20 + Int(count1 / plik_SQL_erase * 80)
                                LogProcent(20 + Int(count1 / plik_SQL_erase * 80))
                                If _cancelState.Przerwij = True Then
                                    LogResult(vbNewLine & "Przerwano import")
                                    Exit For
                                End If

                                ' An ordinary row needs at least one match; when several
                                ' counterparties match, the Sfera path takes the first row.
                                If tabKlineta.Rows.Count > 0 Or (rr_jednorazowy = 1) Then

                                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                    ' wstawianie płatności i ewentualnego kontrahenta
                                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                                    If use_sfera AndAlso actual_data_sys <= blokada_db Then
                                        ' The lock check applies only with Sfera, and marking the
                                        ' type -1 makes the range test below skip the row.
                                        _eppTypRozrachunku = -1
                                        LogResult("BŁĄD: Pominięto rozrachunek (data z okresu blokady) dla dokumentu: " & rr_dokument & " kontrahent: " & rr_nazwa & " (" & rr_symbol & ")" & txx & NewLine(1))
                                    End If

                                    ' And binds tighter than Or, so this reads as types 39 to 42
                                    ' or types 17 to 20; any other type is skipped here without a
                                    ' log line.
                                    If _eppTypRozrachunku >= 39 And _eppTypRozrachunku <= 42 Or _eppTypRozrachunku >= 17 And _eppTypRozrachunku <= 20 Then
                                        ' Without Sfera every parsed field, the dictionaries, the
                                        ' user id, the login and tabKlineta are passed to
                                        ' DodajWpisRozrachunkiBezSfery, and the lock date is not
                                        ' checked.
                                        If use_sfera Then
                                            'Tworzenie rozrachunków przy użyciu Sfera GT
                                            Try
                                                ' off1 is reused per row as permission to save; it
                                                ' is cleared below when a receivable or payable has
                                                ' no usable payment term.
                                                off1 = True
                                                '' DODAWANIE ROZRACHUNKU
                                                If _subb = True Then
                                                    ' With Subiekt, 39 and 40 create a receivable or
                                                    ' payable and 17/19/41 or 18/20/42 a payment of one;
                                                    ' with Rewizor only 17/19 and 18/20 are mapped to
                                                    ' payments.
                                                    If _eppTypRozrachunku = 39 Then finman = subiekt.FinManager.DodajRozrachunek(InsERT.DokFinTypEnum.gtaDokFinTypNal)
                                                    If _eppTypRozrachunku = 40 Then finman = subiekt.FinManager.DodajRozrachunek(InsERT.DokFinTypEnum.gtaDokFinTypZob)
                                                    If _eppTypRozrachunku = 17 Or _eppTypRozrachunku = 19 Or _eppTypRozrachunku = 41 Then finman = subiekt.FinManager.DodajSplate(InsERT.DokFinTypEnum.gtaDokFinTypSplNal)
                                                    If _eppTypRozrachunku = 18 Or _eppTypRozrachunku = 20 Or _eppTypRozrachunku = 42 Then finman = subiekt.FinManager.DodajSplate(InsERT.DokFinTypEnum.gtaDokFinTypSplZob)
                                                Else
                                                    If _eppTypRozrachunku = 39 Then finman = rewizor.FinManager.DodajRozrachunek(InsERT.DokFinTypEnum.gtaDokFinTypNal)
                                                    If _eppTypRozrachunku = 40 Then finman = rewizor.FinManager.DodajRozrachunek(InsERT.DokFinTypEnum.gtaDokFinTypZob)
                                                    If _eppTypRozrachunku = 17 Or _eppTypRozrachunku = 19 Then finman = rewizor.FinManager.DodajSplate(InsERT.DokFinTypEnum.gtaDokFinTypSplNal)
                                                    If _eppTypRozrachunku = 18 Or _eppTypRozrachunku = 20 Then finman = rewizor.FinManager.DodajSplate(InsERT.DokFinTypEnum.gtaDokFinTypSplZob)
                                                End If

                                                ' ewentualny kontrahent
                                                If rr_jednorazowy = 1 Then
                                                    'kontrahent jednorazowy nie istnieje wiec przeszukiwanie kontrahentów pod kątem identycznego NIPu
                                                    id_kh = -1
                                                    ' For a one-off row with a NIP, ordinary
                                                    ' counterparties with the same NIP (spaces, dashes
                                                    ' and quotes removed, "PL" kept) are offered, one
                                                    ' question per row; Yes links the document to the
                                                    ' first match.
                                                    If String.IsNullOrEmpty(rr_nip) = False Then
                                                        tzz = rr_nip.Replace("-", "").Replace(" ", "").Replace("'", "")
                                                        If sql_Select(SqlConnSubiekt, True, tabNip, "SELECT kh_id, kh_symbol, adr_nazwa, adr_nip FROM dbo.kh__Kontrahent LEFT JOIN adr__ewid ON (kh_id=adr_IdObiektu and adr_TypAdresu=1) WHERE kh_jednorazowy=0 and replace (replace (adr_nip,' ',''),'-','')='" & tzz & "'", "Błąd sprawdzania NIPu", Nothing, 1500, Nothing) = True AndAlso tabNip.Rows.Count > 0 Then
                                                            If MsgBox("Istnieje już kontrahent o takim samym NIP jak dodawany kontrahent jednorazowy" & NewLine(1) & _
                                                                   "Nazwa Kontrahenta jednorazowego: " & rr_nazwa & NewLine(1) & _
                                                                   "NIP Kontrahetna jednorazowego: " & rr_nip & NewLine(1) & vbNewLine & _
                                                                   "Nazwa w bazie: " & tabNip.Rows(0).Item("adr_Nazwa").ToString.Trim & NewLine(1) & _
                                                                   "NIP w bazie: " & tabNip.Rows(0).Item("adr_nip").ToString.Trim & NewLine(1) & vbNewLine & _
                                                                   "Czy użyć kontrahenta w bazie ?", MsgBoxStyle.YesNo, "Pytanie") = MsgBoxResult.Yes Then
                                                                id_kh = tabNip.Rows(0).Item("kh_id")
                                                            End If
                                                        End If
                                                    End If


                                                    ' tworzy nowego jednorazowego lub używa istniejącego z NIPu (id_kh)
                                                    If id_kh < 0 Then
                                                        ' A new one-off counterparty is created only when no
                                                        ' existing one was accepted.
                                                        If _subb = True Then
                                                            kh_Class = subiekt.KontrahenciManager.DodajKontrahenta
                                                        Else
                                                            kh_Class = rewizor.KontrahenciManager.DodajKontrahenta
                                                        End If

                                                        ' The symbol number grows until Istnieje reports a
                                                        ' free symbol and then once more; with JEDNORAZ_1
                                                        ' and JEDNORAZ_2 taken and wskaznik 1, JEDNORAZ_3 is
                                                        ' used and wskaznik becomes 4.
                                                        kh_symbol = "JEDNORAZ_" & wskaznik.ToString

                                                        If _subb = True Then
                                                            While subiekt.KontrahenciManager.Istnieje(kh_symbol) = True
                                                                wskaznik = wskaznik + 1
                                                                kh_symbol = "JEDNORAZ_" & wskaznik.ToString
                                                            End While
                                                        Else
                                                            While rewizor.KontrahenciManager.Istnieje(kh_symbol) = True
                                                                wskaznik = wskaznik + 1
                                                                kh_symbol = "JEDNORAZ_" & wskaznik.ToString
                                                            End While
                                                        End If
                                                        wskaznik = wskaznik + 1
                                                        kh_Class.Symbol = kh_symbol
                                                        ' Only non-empty fields from the file are assigned,
                                                        ' so empty columns never overwrite defaults of the
                                                        ' new counterparty.
                                                        If String.IsNullOrEmpty(rr_nip) = False Then kh_Class.NIP = rr_nip
                                                        If String.IsNullOrEmpty(rr_nazwa) = False Then kh_Class.Nazwa = rr_nazwa
                                                        If String.IsNullOrEmpty(rr_nazwaPelna) = False Then kh_Class.NazwaPelna = rr_nazwaPelna
                                                        If String.IsNullOrEmpty(rr_miasto) = False Then kh_Class.Miejscowosc = rr_miasto
                                                        If String.IsNullOrEmpty(rr_kodPocztowy) = False Then kh_Class.KodPocztowy = rr_kodPocztowy
                                                        If String.IsNullOrEmpty(rr_adres) = False Then kh_Class.Ulica = rr_adres
                                                        If String.IsNullOrEmpty(rr_telefon) = False Then
                                                            Dim khTel1 As InsERT.KhTelefon
                                                            khTel1 = kh_Class.Telefony.Dodaj("Telefon")
                                                            khTel1.Numer = rr_telefon
                                                        End If
                                                        ' The counterparty has to be saved before its
                                                        ' Identyfikator can be read and linked to the
                                                        ' document.
                                                        kh_Class.Zapisz()
                                                        If IsDBNull(kh_Class.Identyfikator) = False Then
                                                            id_kh = CInt(kh_Class.Identyfikator)
                                                        End If
                                                        kh_Class.Zamknij()
                                                    End If

                                                    'Jeżeli udało się sprecyzować kontrahenta z bazy to nadawane są mu uprawienia umożliwiające wygenerowanie płatności
                                                    If id_kh > 0 Then
                                                        ' odblokuj_zablokuj_kh is called with False before
                                                        ' the counterparty is attached to the document; its
                                                        ' result decides whether it is called again with
                                                        ' True once the document is saved.
                                                        _subrew = odblokuj_zablokuj_kh(SqlConnSubiekt, id_kh, False)
                                                        finman.ObiektPowiazanyWstaw(InsERT.DokFinObiektTypEnum.gtaDokFinObiektKontrahent, id_kh)
                                                    End If
                                                Else
                                                    ' An ordinary row uses the first kh_id found by the
                                                    ' lookup above.
                                                    id_kh = CInt(tabKlineta.Rows(0).Item("kh_id"))
                                                    _subrew = odblokuj_zablokuj_kh(SqlConnSubiekt, id_kh, False)
                                                    finman.ObiektPowiazanyWstaw(InsERT.DokFinObiektTypEnum.gtaDokFinObiektKontrahent, id_kh)
                                                End If

                                                ' The settlement date, the full number and the
                                                ' currency come straight from the file; the
                                                ' exchange-rate kind follows idx_val and defaults to
                                                ' the average rate.
                                                finman.Data = actual_data_sys
                                                finman.NumerPelny = rr_dokument
                                                finman.Waluta = rr_waluta
                                                Select Case idx_val
                                                    Case 0
                                                        finman.WalutaRodzajKursu = InsERT.WalutaRodzajKursuEnum.gtaWalutaKursZakup  ' Kurs zakupu
                                                    Case 1
                                                        finman.WalutaRodzajKursu = InsERT.WalutaRodzajKursuEnum.gtaWalutaKursSredni  ' Kurs średni
                                                    Case 2
                                                        finman.WalutaRodzajKursu = InsERT.WalutaRodzajKursuEnum.gtaWalutaKursSprzedaz  ' Kurs sprzedaży
                                                    Case Else
                                                        finman.WalutaRodzajKursu = InsERT.WalutaRodzajKursuEnum.gtaWalutaKursSredni  ' Kurs średni
                                                End Select
                                                finman.WalutaKurs = _eppWalutaKurs

                                                ' Payment term, interest and correction apply only
                                                ' to receivables and payables; payments ignore them.
                                                If _eppTypRozrachunku = 39 Or _eppTypRozrachunku = 40 Then
                                                    If actual_data_dokum < actual_data_sys Then
                                                        off1 = False
                                                    Else
                                                        finman.TerminPlatnosci = actual_data_dokum
                                                        ' Interest type 1 means statutory interest with rate
                                                        ' 0, type 2 own interest with the file's rate, and
                                                        ' any other value falls back to statutory.
                                                        Select Case _eppOdsetkiTyp
                                                            Case 1
                                                                finman.Odsetki = InsERT.OdsetkiTypEnum.gtaOdsetkiUstawowe ' Stopa dla odsetek ustawowych
                                                                finman.OdsetkiStopa = 0D
                                                            Case 2
                                                                finman.Odsetki = InsERT.OdsetkiTypEnum.gtaOdsetkiWlasne ' Stopa dla odsetek własnych
                                                                finman.OdsetkiStopa = _eppOdsetkiSTopa
                                                            Case Else
                                                                finman.Odsetki = InsERT.OdsetkiTypEnum.gtaOdsetkiUstawowe ' Stopa dla odsetek ustawowych
                                                                finman.OdsetkiStopa = 0D
                                                        End Select
                                                        If _eppSkorygowany = 1 Then
                                                            finman.Korekta = True
                                                        Else
                                                            finman.Korekta = False
                                                        End If
                                                    End If
                                                End If
                                                ' The document's starting value is the remaining
                                                ' amount, not the original one; the original amount
                                                ' is only validated on this path.
                                                finman.WartoscPoczatkowaWaluta = kwota_pozostala

                                                '''''''''''''''''''''''''''''''''''''''''''''
                                                ' zakładanie FLAG  WERSJA 1.05.02
                                                '''''''''''''''''''''''''''''''''''''''''''''
                                                'wyszukiwanie kategorii
                                                id_kk = -1
                                                'sl_kategoria - kat_id, kat_nazwa (z tego kat_id wybieramy przy zakładaniu kategorii)
                                                If String.IsNullOrEmpty(rr_kategoria) = False Then
                                                    ' The first category whose trimmed, upper-cased name
                                                    ' equals the file's value wins, and its kat_id is
                                                    ' used only when it is above 0.
                                                    For Each drow4 As DataRow In tab_Kategoria.Rows
                                                        If Not IsDBNull(drow4.Item("kat_nazwa")) Then
                                                            If StrComp(drow4.Item("kat_nazwa").ToString.Trim.ToUpper, rr_kategoria.Trim.ToUpper) = 0 Then
                                                                id_kk = CInt(drow4.Item("kat_id"))
                                                                Exit For
                                                            End If
                                                        End If
                                                    Next
                                                End If

                                                ' PODZIELONA PLATNOSC
                                                If i_actverss > 0 AndAlso actver_Strukt > 0 Then
                                                    ' VAT starting values are set only when the file
                                                    ' carries VAT columns and the database is at level 1
                                                    ' or higher.
                                                    UstawFinWartoscPoczatkowa(finman, _eppKwotaVatPozostala)
                                                End If


                                                ' A category is assigned only for layout 2 when a
                                                ' matching kat_id was found.
                                                If i_actverss = 2 AndAlso String.IsNullOrEmpty(rr_kategoria) = False AndAlso id_kk > 0 Then
                                                    finman.KategoriaId = id_kk
                                                End If


                                                ' Split payment needs layout 2, a database at level
                                                ' 2 and a non-zero MPP value in the row.
                                                If i_actverss = 2 AndAlso actver_Strukt = 2 AndAlso rr_mpp <> 0 Then
                                                    UstawPodzielonaPlatnosc(finman)
                                                End If

                                                '''''''''''''''''''''''''''''''''''''''''''''
                                                'Koniec obsługi PODZIELONEJ PLATNOŚCI
                                                '''''''''''''''''''''''''''''''''''''''''''''
                                                If off1 = True Then
                                                    ' The document is saved first so its Identyfikator
                                                    ' exists; the flag is then assigned by name and
                                                    ' saved a second time.
                                                    finman.Zapisz()
                                                    iddok = CInt(finman.Identyfikator)

                                                    If i_actverss = 2 AndAlso String.IsNullOrEmpty(rr_flaga) = False Then
                                                        Try
                                                            ' A flag that cannot be set is only logged, and the
                                                            ' row still counts as imported.
                                                            finman.FlagaNazwa = rr_flaga
                                                            finman.Zapisz()
                                                        Catch ex As Exception
                                                            LogResult("Błąd Ustawienia flagi dla dokumentu: " & rr_dokument & "  Kontrahent: " & rr_nazwa & " (" & rr_symbol & ")" & txx & NewLine(1))
                                                        End Try
                                                    End If

                                                    finman.Zamknij()
                                                    LogResult("OK: Rozrachunek zaimportowany poprawnie dla dokumentu: " & rr_dokument & "  Kontrahent: " & rr_nazwa & " (" & rr_symbol & ")" & txx & NewLine(1))
                                                Else
                                                    ' Reached when the payment term check cleared off1;
                                                    ' the document is closed without saving.
                                                    LogResult("BŁĄD: Brak takiego typu dla dokumentu: " & rr_dokument & " kontrahent: " & rr_nazwa & " (" & rr_symbol & ")" & txx & NewLine(1))
                                                End If

                                                ' Calls odblokuj_zablokuj_kh with True when the
                                                ' earlier call with False returned True.
                                                If _subrew Then
                                                    odblokuj_zablokuj_kh(SqlConnSubiekt, id_kh, True)
                                                End If

                                                'wygenerowano rozrachunek
                                                'jeżeli definicja płatności to
                                                ' właściwy kontrahent został wybrany albo dodany i nadano mu właściwe uprawnienia
                                                If _eppTypRozrachunku = 39 Or _eppTypRozrachunku = 40 Then
                                                    ' A receivable or payable with status 0 is reloaded
                                                    ' by iddok and marked uncollectable in a separate
                                                    ' save, because the status is set on the stored
                                                    ' document.
                                                    If _eppStatusRozrach = 0 Then
                                                        Try
                                                            If _subb = True Then
                                                                finman = subiekt.FinManager.Wczytaj(iddok)
                                                            Else
                                                                finman = rewizor.FinManager.Wczytaj(iddok)
                                                            End If
                                                            finman.StatusSciagalnosci = InsERT.RozStatusSciagalnosciEnum.gtaRozNiesciagalny
                                                            finman.Zapisz()
                                                            finman.Zamknij()
                                                        Catch ex As Exception
                                                            LogResult("BŁĄD: ustawienia statusu ściągalności. Prawdopodobnie błąd Sfery w wersji <1.21" & NewLine(1) & "          dla dokumentu: " & rr_dokument & " kontrahent: " & rr_nazwa & " (" & rr_symbol & ")" & txx & NewLine(1))
                                                        End Try
                                                    End If
                                                End If
                                            Catch ex As Exception
                                                ' Any error while building or saving one row is
                                                ' logged with its message, and the loop goes on with
                                                ' the next row.
                                                LogResult("BŁĄD: Błąd zapisu dokumentu: " & rr_dokument & rr_nazwa & " (" & rr_symbol & ")" & txx & NewLine(1) & "  OPIS: " & ex.Message & NewLine(1))
                                            End Try
                                        Else

                                            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                            'Wstawianie rozrachunków bez użycia SFERY GT
                                            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                            DodajWpisRozrachunkiBezSfery(SqlConnSubiekt, _eppTypRozrachunku, rr_symbol, actual_data_sys, actual_data_dokum, rr_dokument, rr_waluta, kwota_pierwotna, kwota_pozostala, _eppOdsetkiTyp, _eppOdsetkiSTopa, _eppStatusRozrach, _eppSkorygowany, _eppTermin, idx_val, _eppWalutaKurs, rr_nip, rr_nazwa, rr_jednorazowy, rr_nazwaPelna, rr_miasto, rr_kodPocztowy, rr_adres, rr_telefon, _eppWalutaJedn, _eppKwotaVatPierwotna, _eppKwotaVatPozostala, rr_mpp, rr_kategoria, rr_flaga, actver_Strukt, i_actverss, txx, tab_Flagi, tab_Kategoria, id_uz, operatorLogin, tabKlineta)

                                        End If
                                    End If
                                Else
                                    ' No matching ordinary counterparty was found for this row, so
                                    ' nothing is written for it.
                                    LogResult("BŁĄD: Nie ustalono jednoznacznego kontrahneta dla dokumentu: " & rr_dokument & " kontrahent: " & rr_nazwa & " (" & rr_symbol & ")" & txx & NewLine(1))
                                End If
                            Else
                                ' The row's type is switched off by its checkbox.
                                LogResult("POMINIĘTO: Pominięto dokument: " & rr_dokument & " kontrahent: " & rr_nazwa & " (" & rr_symbol & ")" & txx & NewLine(1))
                            End If  'kontrahent ok
                        End If ' rodz dok

                    Next
                    ' The bar is forced to 100 because count1 only counts rows that reached the
                    ' lookup.
                    ProgressBar.Value = 100
                    LogProcent(100)
                    MainStatusStrip.Refresh()
                    ' The handler then waits for the log worker to finish, sleeping 500 ms at a
                    ' time and pumping messages every fourth step, about every two seconds, so the
                    ' log window stays usable.
                    LogPrzyciski()
                    timer_count = 0
                    While bgwLogResult_work = True
                        System.Threading.Thread.Sleep(500)
                        timer_count = timer_count + 1
                        If timer_count = 4 Then
                            System.Windows.Forms.Application.DoEvents()
                            timer_count = 0
                        End If
                    End While

                    ' Only the program that was started is ended, chosen by _subb.
                    If use_sfera Then
                        Try
                            If _subb Then
                                If Not (subiekt Is Nothing) Then
                                    subiekt.Zakoncz()
                                End If
                            Else
                                If Not (rewizor Is Nothing) Then
                                    rewizor.Zakoncz()
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    End If

                    Try
                        ' In Sfera mode SqlConnSubiekt is the program's connection, and it is
                        ' closed here only after Zakoncz.
                        If Not (SqlConnSubiekt Is Nothing) Then SqlConnSubiekt.Close()
                        If Not (SqlConnSubiekt Is Nothing) Then
                            SqlConnSubiekt.Dispose()
                        End If
                        ' Clearing the pools after disposal releases the pooled connections this
                        ' run made to the podmiot's database.
                        SqlConnection.ClearAllPools()
                    Catch ex As Exception
                    End Try
                    ' Brings the form back to the front after the Sfera program and the log
                    ' window.
                    Activate()
                    ProgressBar.Visible = False
                End If
            End If
        End If
    End Sub

End Class
