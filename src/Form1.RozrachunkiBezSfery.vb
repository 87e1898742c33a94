' Imports one settlement (receivable or payable) into the nz__Finanse table of a SQL Server
' database, next to small holder classes for a parsed version, a warehouse, prices, stock rows and
' settlement rows. DodajWpisRozrachunkiBezSfery maps the incoming document type to a settlement
' direction and an nzf_Typ, and normalises rate kind, interest type and due date. It then resolves
' the partner: a one-time partner either reuses an existing partner with the same NIP, if the user
' agrees, or is inserted with address, address history and optional phone in one transaction. Next
' it reads the partner's main address, converts remaining amounts to PLN, matches category and
' flag names against the passed tables and runs one parameterised INSERT whose columns depend on
' the two version bytes. Each outcome is reported through LogResult.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form


#Region "Sekcja deklaracji"
    ''' <summary>
    ''' Holds a version read from a dotted version string; only the fourth dot-separated part is
    ''' parsed and kept as a number.
    ''' </summary>
    Public Class GTVersion
        Public iwer As Integer
        Public nwer, VersionText, data As String
        Public Sub New(lNWer As String, lwer As String, lData As String)
            nwer = ""
            VersionText = ""
            data = ""
            Dim DwerTab() As String
            DwerTab = lwer.Split("."c)
            Dim iwer_ As Integer = -1
            If Integer.TryParse(DwerTab(3), iwer_) Then
                iwer = iwer_
            Else
                ' A non-numeric fourth part aborts construction, so no object with an unparsed
                ' iwer is ever returned.
                Throw New Exception("Błąd parsowania wersji GT")
            End If

            nwer = lNWer
            VersionText = lwer
            data = lData
        End Sub
    End Class
    ''' <summary>
    ''' Plain holder for a warehouse; the id starts at -1 and DtRem starts as an empty table owned
    ''' by the instance.
    ''' </summary>
    Public Class cTermMag
        Public WarehouseId As Integer = -1
        Public MagSymbol As String = ""
        Public WarehouseName As String = ""
        Public DtRem As New DataTable()
    End Class
    ''' <summary>
    ''' Plain holder for one price row; net and gross prices start at -1 rather than 0.
    ''' </summary>
    Friend Class CImportTowaryCeny
        Public IdCeny As Integer = 0
        Public CenaNetto As Decimal = -1
        Public CenaBrutto As Decimal = -1
        Public NazwaCeny As String = ""
    End Class
    ''' <summary>
    ''' Plain holder for one stock row; the expiry date defaults to the first day of 1900 and all
    ''' amounts to 0.
    ''' </summary>
    Friend Class CImportStany
        Public stSymbol As String = ""
        Public stIlosc As Decimal = 0
        Public stCenaNetto As Decimal = 0
        Public stCenaBrutto As Decimal = 0
        Public stWartNetto As Decimal = 0
        Public stWartBrutto As Decimal = 0
        Public VatPercent As Decimal = 0
        Public stSeria As String = ""
        Public stTermin As Date = New Date(1900, 1, 1)
    End Class
    ''' <summary>
    ''' Plain holder for one settlement row to import; the field comments give each field's meaning
    ''' and default.
    ''' </summary>
    Friend Class CImportRozrachunki
        Public CounterpartyId As Integer = 0 'identyfikator kontrahenta
        Public SettlementType As Integer = 0 'Typ rozrachunku
        Public rzDataRozrachunku As Date = New Date(1900, 1, 1) 'Data dokumentu/wystawienia rozrachunku
        Public rzTerminPlatnosci As Date = New Date(1900, 1, 1)  'Termin płatności
        Public rzKwotaRozrachunkuWaluta As Decimal = 0  'Wartość rozrachunku w walucie rzWalutaSymbol. Domyślnie 0
        Public rzKwotaVATMPP As Decimal = 0 'kwota podatku - domyślnie 0
        Public SourceDocumentNumber As String = "" 'nr dokumentu źródłowego (faktury)
        Public CounterpartySymbol As String = "" 'symbol kontrahenta
        Public CounterpartyName As String = "" 'Nazwa kontrahenta
        Public CounterpartyTaxId As String = "" 'NIP kontrahenta
        Public rzWalutaSymbol As String = "PLN" 'Symbol waluty - domyślnie PLN
        Public rzWalutaKursData As Date = New Date(1900, 1, 1)  ' Data kursu
        Public rzWalutaLiczbaJednostek As Integer = 1 'Liczba jednostek waluty domyślnie 1
        Public rzWalutaKurs As Decimal = 1  'Kurs domyślnie 1
        Public SplitPaymentFlag As Byte = 0 '0 - brak mechanizmu podzielonej płatności
        Public TypRozrachunkuJakoZnak As Boolean = False
    End Class


#End Region


    ''' <summary>
    ''' Adds one settlement for the given document. The ip-numbered parameters are the raw values;
    ''' GTWersjaPP and EPPWersjaPP decide which optional columns the INSERT gets, DtKateg and
    ''' DtFlagi supply category and flag ids by name, and tblKh must hold the partner row when
    ''' ip17_Jednorazowy is not 1. The function can block on a message box for one-time partners.
    ''' </summary>
    Private Function DodajWpisRozrachunkiBezSfery(myConnSQL As SqlClient.SqlConnection, ip0_typ As Integer, ip1_KhSymbol As String,
                                                 ip2_DataRozrach As DateTime, ip3_TerminPlatn As System.DateTime,
                                                 ip4_NumerZrodlowy As String, ip5_WalutaSymbol As String, ip6_KwotaWalutaPierwotna As Decimal,
                                                 ip7_KwotaWalutaPozostalo As Decimal, ip8_OdsetkiTyp As Integer, ip9_OdsetkiWlasnePrc As Decimal,
                                                 ip10_RozrachunekSciagalny As Integer, ip11_KorektaRozrachunku As Integer, ip12_DataKurs As Date,
                                                 ip13_WalutaRodzajKursu As Integer, ip14_WalutaKurs As Decimal, ip15_NIP As String,
                                                 ip16_Nazwa As String, ip17_Jednorazowy As Integer,
                                                 ip18_NazwaPelna As String, ip19_Miasto As String, ip20_KodPocztowy As String,
                                                 ip21_Adres As String, ip22_Telefon As String, ip23_LiczbaJednostekWaluty As Decimal,
                                                 ip24_KwotaVATWalPierwot As Decimal, ip25_KwotaVATWalPozostalo As Decimal, ip26_MPP As Integer, ip27_Kategoria As String, ip28_Flaga As String,
                                                 GTWersjaPP As Byte, EPPWersjaPP As Byte, OpisRozrach As String, DtFlagi As DataTable, DtKateg As DataTable, PracId As Integer, PracIdStr As String, tblKh As DataTable) As Boolean
        Dim D1khsql As New DataTable
        Dim tabsql As New DataTable
        ' Return value; it is set to True here and not changed below, so callers learn the outcome
        ' only from the LogResult messages.
        Dim daf As Boolean = True
        'obsługa wartości ujemnych
        If ip6_KwotaWalutaPierwotna < 0 AndAlso ip24_KwotaVATWalPierwot < 0 Then
            tabsql.Rows.Clear()
        End If
#Region "Deklaracje zmiennych"
        Dim idTypRozrach, idKh, idAdres, idHistAdres, idNzFin As Integer
        Dim idAdresStan, idKatRozrach, idFlagaRozrach As Integer
        Dim typ_nzf_Typ As Integer
        Dim Warts, KwotaVATWalPozostaloPLN As Decimal
        Dim sqlRez As String
        Dim queryExec As String
        ' Twenty-seven parameters for the settlement INSERT. Their names do not match their
        ' indices (spAdresy(6) is @ip7, there is no @ip6), so check names when adding or
        ' reordering.
        Dim spAdresy(26) As SqlClient.SqlParameter
        ' Ten parameters, @P1 to @P10, shared by the address and address-history inserts of a new
        ' one-time partner.
        Dim SqlParamsKontrahenci(9) As SqlClient.SqlParameter
        Dim sqlLogTran As SqlClient.SqlTransaction
        Dim sqlLogParams() As SqlClient.SqlParameter
#End Region

#Region "Walidacja danych"

        Dim DaneOk As Boolean = True

        ' Maps the incoming document type to a direction and to the nzf_Typ written to the
        ' database: idTypRozrach 1 for sales types (17, 18, 19, 20, 41, 42), 0 for purchase types
        ' 39 and 40. Types 17 and 19 both become 41, types 18 and 20 both become 42.
        If ip0_typ = 17 Then 'faktura sprzedaży korekta in minus
            idTypRozrach = 1
            typ_nzf_Typ = 41
        ElseIf ip0_typ = 18 Then 'faktura sprzedaży korekta in minus
            idTypRozrach = 1
            typ_nzf_Typ = 42
        ElseIf ip0_typ = 19 Then 'FVKOREKTA in plus
            idTypRozrach = 1
            typ_nzf_Typ = 41
        ElseIf ip0_typ = 20 Then 'faktura sprzedaży korekta in plus
            idTypRozrach = 1
            typ_nzf_Typ = 42
        ElseIf ip0_typ = 39 Then 'faktura Zakupu
            idTypRozrach = 0
            typ_nzf_Typ = 39
        ElseIf ip0_typ = 40 Then
            idTypRozrach = 0
            typ_nzf_Typ = 40
        ElseIf ip0_typ = 41 Then 'faktura sprzedaży
            idTypRozrach = 1
            typ_nzf_Typ = 41
        ElseIf ip0_typ = 42 Then  'faktura sprzedaży
            idTypRozrach = 1
            typ_nzf_Typ = 42
        Else
            idTypRozrach = 0
            typ_nzf_Typ = -1
            ' Any other type clears DaneOk, which skips all database work and only logs the
            ' message at the end of the function.
            DaneOk = False
            LogResult("BŁĄD: Nie rozpoznany typ rozrachunku: " & ip0_typ.ToString & " dla dokumentu: " & ip4_NumerZrodlowy & " kontrahent: " & ip16_Nazwa & " (" & ip1_KhSymbol & ")" & OpisRozrach & NewLine(1))

        End If
        ' From here on ip0_typ holds the nzf_Typ value (39 to 42 or -1), not the caller's original
        ' code; the @ip0 parameter uses this mapped value.
        ip0_typ = typ_nzf_Typ
        ' Rate kind outside 0..2 falls back to 1.
        If ip13_WalutaRodzajKursu < 0 Or ip13_WalutaRodzajKursu > 2 Then ip13_WalutaRodzajKursu = 1
        ' Only for purchase settlements, a due date before the document date is logged as a
        ' warning and moved to the document date.
        If (ip0_typ = 39 Or ip0_typ = 40) AndAlso ip3_TerminPlatn < ip2_DataRozrach Then
            LogResult("    UWAGA: Termin płatności (" & ip3_TerminPlatn.ToString("yyyy/MM/dd") & ") wcześniejszy niż data dokumentu (" & ip2_DataRozrach.ToString("yyyy/MM/dd") & ") dla: " & ip4_NumerZrodlowy & " kontrahent: " & ip16_Nazwa & " (" & ip1_KhSymbol & ")" & OpisRozrach & NewLine(1))
            ip3_TerminPlatn = ip2_DataRozrach
        End If
        ' Interest type outside 1..2 falls back to 1.
        If ip8_OdsetkiTyp < 1 Or ip8_OdsetkiTyp > 2 Then ip8_OdsetkiTyp = 1
        ' The Integer Or Boolean expression is nonzero when idTypRozrach is 1 or the caller passed
        ' 1 (True converts to -1), so sales settlements are always stored with 1 and everything
        ' else with 2.
        If (idTypRozrach Or ip10_RozrachunekSciagalny = 1) Then
            ip10_RozrachunekSciagalny = 1
        Else
            ip10_RozrachunekSciagalny = 2
        End If

#End Region
        '------------------------------------
        If DaneOk Then
#Region "Ustalenie kontrahenta"
            'Rozrachunek dla kontrahenta jednorazowego
            If ip17_Jednorazowy = 1 Then ' JEŚLI jest to kontrahent jednorazowy ('bez kontrahenta)
                ' -1 means no partner chosen yet; the NIP check below may replace it with an
                ' existing partner id.
                idKh = -1
                '1) Sprawdzenie czy istnieje kontrahent o takim samym NIP-ie
                If Not String.IsNullOrEmpty(ip15_NIP) Then
                    ' Dashes, spaces and apostrophes are stripped so "123-456 78 90" matches a
                    ' stored NIP with any spacing; the SQL side strips spaces and dashes from
                    ' adr_nip the same way.
                    Dim NIP_wartosc As String = ip15_NIP.Replace("-", "").Replace(" ", "").Replace("'", "")
                    ' Searches only regular partners (kh_jednorazowy=0) through their main address
                    ' (adr_TypAdresu=1); with several matches only the first row is offered to the
                    ' user.
                    If sql_Select(myConnSQL, True, D1khsql, "SELECT kh_id, kh_symbol, adr_nazwa, adr_nip FROM dbo.kh__Kontrahent LEFT JOIN adr__ewid ON (kh_id=adr_IdObiektu and adr_TypAdresu=1) WHERE kh_jednorazowy=0 and replace (replace (adr_nip,' ',''),'-','')='" & NIP_wartosc & "'", "Błąd sprawdzania NIPu", Nothing, 1500, Nothing) Then
                        If D1khsql.Rows.Count > 0 Then
                            If MsgBox("Istnieje już kontrahent o takim samym NIP jak dodawany kontrahent jednorazowy" & NewLine(1) &
                                      "Nazwa Kontrahenta jednorazowego: " & ip16_Nazwa & NewLine(1) &
                                      "NIP Kontrahetna jednorazowego: " & ip15_NIP & NewLine(1) &
                                      NewLine(1) &
                                      "Nazwa w bazie: " & D1khsql.Rows(0)("adr_Nazwa").ToString.Trim & NewLine(1) &
                                      "NIP w bazie: " & D1khsql.Rows(0)("adr_nip").ToString.Trim & NewLine(1) &
                                      NewLine(1) &
                                      "Czy użyć kontrahenta w bazie ?", MsgBoxStyle.YesNo, "Pytanie") = MsgBoxResult.Yes Then
                                'Należy sprawdzić czy użytkownik wie co chce zrobić
                                idKh = D1khsql.Rows(0)("kh_id")
                            End If
                        End If
                    End If
                End If
                '2)Jeżeli użytkownik się nie zgodził lub nie ma takiego kontrahenta to należy go stworzyć
                If idKh < 0 Then
                    ' Starts as Nothing so the Commit/Rollback after the Try can tell whether
                    ' BeginTransaction was reached.
                    sqlLogTran = Nothing
                    Try
                        sqlLogTran = myConnSQL.BeginTransaction
                        ' Partner, address-history and address ids are all obtained inside the
                        ' same transaction, so a rollback covers them together with the inserts.
                        idKh = tbl_insIdent_max_id(myConnSQL, "kh__kontrahent", 1, sqlLogTran) 'pobieranie ID kontrhanta
                        idHistAdres = tbl_insIdent_max_id(myConnSQL, "adr_Historia", 1, sqlLogTran) 'pobieranie ID HistoriaAdresu
                        idAdres = tbl_insIdent_max_id(myConnSQL, "adr__Ewid", 1, sqlLogTran) 'pobieranie ID adresu
                        ' A blank phone leaves idAdresStan at -1, which later skips the tel__Ewid
                        ' insert.
                        If String.IsNullOrEmpty(ip22_Telefon.Trim) Then
                            idAdresStan = -1
                        Else
                            idAdresStan = tbl_insIdent_max_id(myConnSQL, "tel__Ewid", 1, sqlLogTran) 'pobieranie ID Telefonu
                        End If
                        ' All three ids must be positive; otherwise nothing is inserted and sqlRez
                        ' becomes False, which rolls back and logs the failure.
                        If idKh > 0 And idAdres > 0 And idHistAdres > 0 Then
                            ' kontrahent dodawany bez symbolu
                            queryExec = "INSERT INTO dbo.kh__kontrahent (kh_Id,kh_Symbol,kh_Rodzaj,kh_Jednorazowy) VALUES (" & idKh.ToString & ",'" & "********************" & "',0,1)"
                            sqlRez = sql_Exec(myConnSQL, True, queryExec, "Błąd dodania kontrahenta jednorazowego", sqlLogTran, Nothing, 1500)
                            'dodawanie adresów
                            SqlParamsKontrahenci(0) = New SqlClient.SqlParameter("@P1", idAdres) With {
                                .SqlDbType = SqlDbType.Int
                                }
                            SqlParamsKontrahenci(1) = New SqlClient.SqlParameter("@P2", idKh) With {
                                .SqlDbType = SqlDbType.Int
                                }
                            ' Each text value is trimmed and cut with Left to its column limit:
                            ' name 51, full name 255, street 60, postcode 8, city 40, phone 35,
                            ' NIP 20 characters.
                            SqlParamsKontrahenci(2) = New SqlClient.SqlParameter("@P3", Microsoft.VisualBasic.Left(ip16_Nazwa.Trim, 51)) With {
                                .SqlDbType = SqlDbType.NVarChar
                                }
                            SqlParamsKontrahenci(3) = New SqlClient.SqlParameter("@P4", Microsoft.VisualBasic.Left(ip18_NazwaPelna.Trim, 255)) With {
                                .SqlDbType = SqlDbType.NVarChar
                                }
                            SqlParamsKontrahenci(4) = New SqlClient.SqlParameter("@P5", Microsoft.VisualBasic.Left(ip21_Adres.Trim, 60)) With {
                                .SqlDbType = SqlDbType.NVarChar
                                }
                            SqlParamsKontrahenci(5) = New SqlClient.SqlParameter("@P6", Microsoft.VisualBasic.Left(ip20_KodPocztowy.Trim, 8)) With {
                                .SqlDbType = SqlDbType.NVarChar
                                }
                            SqlParamsKontrahenci(6) = New SqlClient.SqlParameter("@P7", Microsoft.VisualBasic.Left(ip19_Miasto.Trim, 40)) With {
                                .SqlDbType = SqlDbType.NVarChar
                                }
                            ' adres bez symbolu kontrahenta
                            SqlParamsKontrahenci(7) = New SqlClient.SqlParameter("@P8", Microsoft.VisualBasic.Left("********************", 20)) With {
                                .SqlDbType = SqlDbType.NVarChar
                                }
                            SqlParamsKontrahenci(8) = New SqlClient.SqlParameter("@P9", Microsoft.VisualBasic.Left(ip22_Telefon.Trim, 35)) With {
                                .SqlDbType = SqlDbType.NVarChar
                                }
                            SqlParamsKontrahenci(9) = New SqlClient.SqlParameter("@P10", Microsoft.VisualBasic.Left(ip15_NIP.Trim, 20)) With {
                                .SqlDbType = SqlDbType.NVarChar
                                }
                            sqlLogParams = New SqlClient.SqlParameter() {}
                            ' sqlLogParams is refreshed from SqlParamsKontrahenci before each
                            ' command that uses it, so the address and history inserts each get
                            ' their own parameter array.
                            CopySqlParameters(SqlParamsKontrahenci, sqlLogParams)

                            ' Each following insert runs only if the previous step returned
                            ' success, and the success flag is passed on to sql_Exec as well; the
                            ' first failure stops the chain.
                            If CBool(sqlRez) Then
                                ' The address row gets adr_TypAdresu 1, the same main-address type
                                ' that the lookup after this block searches for.
                                queryExec = "INSERT INTO dbo.adr__Ewid (adr_Id,adr_IdObiektu,adr_TypAdresu,adr_Nazwa,adr_NazwaPelna,adr_Ulica,adr_NrDomu,adr_NrLokalu,adr_Kod,adr_Miejscowosc,adr_IdPanstwo,adr_Symbol,adr_Telefon,adr_NIP) VALUES (@P1,@P2,1,@P3,@P4,@P5,'','',@P6,@P7,NULL,@P8,@P9,@P10)"
                                sqlRez = sql_Exec(myConnSQL, CBool(sqlRez), queryExec, "Błąd dodania adresu kontrahenta", sqlLogTran, sqlLogParams, 1500)
                            End If
                            If CBool(sqlRez) Then
                                queryExec = "INSERT INTO dbo.adr_Historia (adrh_Id,adrh_IdAdresu,adrh_Nazwa,adrh_NazwaPelna,adrh_Telefon,adrh_Faks,adrh_Ulica,adrh_NrDomu,adrh_NrLokalu,adrh_Adres,adrh_Kod,adrh_Miejscowosc,adrh_IdWojewodztwo,adrh_IdPanstwo,adrh_NIP,"
                                queryExec = queryExec & "adrh_Poczta,adrh_Gmina,adrh_Powiat,adrh_Skrytka,adrh_Symbol) "
                                ' In this statement @P2 is the history id and @P1 the address id,
                                ' so adrh_Id receives the history id and adrh_IdAdresu points at
                                ' the new address; @P5 fills both street and full address.
                                queryExec = queryExec & "VALUES (@P2,@P1,@P3,@P4,@P9,'',@P5,'','',@P5,@P6,@P7,NULL,NULL,@P10,'','','','',@P8)"
                                CopySqlParameters(SqlParamsKontrahenci, sqlLogParams)
                                ' Replaces slot 1 (@P2, the partner id in the address insert) with
                                ' the history id, since the history row does not refer to the
                                ' partner.
                                sqlLogParams(1) = New SqlClient.SqlParameter("@P2", idHistAdres) With {
                                    .SqlDbType = SqlDbType.Int
                                }
                                sqlRez = sql_Exec(myConnSQL, CBool(sqlRez), queryExec, "Błąd dodania historii adresu kontahenta", sqlLogTran, sqlLogParams, 1500)
                            End If
                            If CBool(sqlRez) And idAdresStan > 0 Then 'telefon
                                ' The phone row is linked to the new address id; the number goes
                                ' through str2sqlQuot because this statement is concatenated
                                ' rather than parameterised.
                                queryExec = "INSERT INTO dbo.tel__Ewid (tel_Id,tel_IdAdresu,tel_Faks,tel_Rodzaj,tel_Nazwa,tel_Numer,tel_Podstawowy) VALUES (" & idAdresStan.ToString & "," & idAdres.ToString & ",0,1,'',"
                                queryExec = queryExec & str2sqlQuot(ip22_Telefon.Trim, False) & ",1)"
                                sqlRez = sql_Exec(myConnSQL, CBool(sqlRez), queryExec, "Błąd dodania telefonu", sqlLogTran, Nothing, 1500)
                            End If
                        Else
                            sqlRez = False
                        End If
                    Catch ex As Exception
                        ' Any exception during the inserts is reported via blad and turns into a
                        ' rollback below.
                        blad("Błąd dodania kontrahenta jednorazowego", ex, Nothing, Nothing)
                        sqlRez = False
                    End Try
                    ' Partner, address, history and phone are committed or rolled back together,
                    ' so a partial one-time partner is not left behind.
                    If CBool(sqlRez) Then
                        If Not sqlLogTran Is Nothing Then sqlLogTran.Commit()
                    Else
                        If Not sqlLogTran Is Nothing Then sqlLogTran.Rollback()
                        LogResult("BŁĄD: Błąd dodania kontrahenta jednorazowego dla dokumentu: " & ip4_NumerZrodlowy & "  Kontrahent: " & ip16_Nazwa & " (" & ip1_KhSymbol & ")" & OpisRozrach & NewLine(1))
                        ' On failure idKh is set to -999999 and processing still continues into
                        ' the address lookup below with that id.
                        idKh = -999999
                    End If
                End If
            Else ' kontrahent normalny
                ' For a regular partner the id is taken from the first row of tblKh; an empty
                ' table throws here.
                idKh = tblKh.Rows(0)("kh_id")

            End If
#End Region
#Region "Ustalenie adresu kontrahnta"
            ' Only the main address is read (adr_TypAdresu 1, the type inserted for one-time
            ' partners above), together with its highest history id. Zero or several main
            ' addresses, or a main address without history, stop the entry and log it as
            ' partner not found.
            queryExec = "SELECT adr_Id, max (adrh_Id) As adrh_Id FROM dbo.adr__Ewid A LEFT JOIN dbo.adr_Historia H On A.adr_id=H.adrh_IdAdresu WHERE adr_TypAdresu=1 And adr_IdObiektu=" & idKh.ToString & " GROUP BY adr_id"
            ' A partner whose single main address has no history row is treated like a missing
            ' partner, because adrh_Id comes back as DBNull from the LEFT JOIN.
            If sql_Select(myConnSQL, True, tabsql, queryExec, "Błąd sprawdzania ID adresu kontrahenta", Nothing, 1500, Nothing) AndAlso tabsql.Rows.Count = 1 AndAlso Not IsDBNull(tabsql.Rows(0)("adrh_Id")) Then
                idHistAdres = tabsql.Rows(0)("adrh_Id")
                idAdres = tabsql.Rows(0)("adr_Id")
                ' Remaining amount in PLN = amount × rate / currency units, rounded to 2 places.
                ' Example: 100 at rate 4.3215 per 1 unit gives 432.15; 10000 at rate 2.8 per 100
                ' units gives 280.00. A units value of 0 throws DivideByZeroException.
                Warts = Math.Round(ip7_KwotaWalutaPozostalo * ip14_WalutaKurs / ip23_LiczbaJednostekWaluty, 2)
                ' The remaining VAT is converted to PLN with the same formula.
                KwotaVATWalPozostaloPLN = Math.Round(ip25_KwotaVATWalPozostalo * ip14_WalutaKurs / ip23_LiczbaJednostekWaluty, 2)
                ' The settlement id is obtained outside any transaction; a value of 0 or below
                ' skips the insert and logs a missing-id error.
                idNzFin = tbl_insIdent_max_id(myConnSQL, "nz__Finanse", 1, Nothing)
                If idNzFin > 0 Then
                    idFlagaRozrach = -1
                    idKatRozrach = -1
                    ' Category and flag names are matched trimmed and case-insensitively; the
                    ' first match wins, and an empty name or no match leaves -1, which later
                    ' becomes SQL NULL.
                    If Not String.IsNullOrEmpty(ip27_Kategoria) Then
                        For Each drKat As System.Data.DataRow In DtKateg.Rows
                            If Not IsDBNull(drKat("kat_nazwa")) AndAlso StrComp(drKat("kat_nazwa").ToString.Trim.ToUpper, ip27_Kategoria.Trim.ToUpper) = 0 Then
                                idKatRozrach = drKat("kat_id")
                                Exit For
                            End If
                        Next
                    End If
                    If Not String.IsNullOrEmpty(ip28_Flaga) Then
                        For Each drFlaga As System.Data.DataRow In DtFlagi.Rows
                            If Not IsDBNull(drFlaga("flg_Text")) AndAlso StrComp(drFlaga("flg_Text").ToString.Trim.ToUpper, ip28_Flaga.Trim.ToUpper) = 0 Then
                                idFlagaRozrach = drFlaga("flg_Id")
                                Exit For
                            End If
                        Next
                    End If
                    spAdresy(0) = New SqlClient.SqlParameter("@ip0", ip0_typ) With {
                        .SqlDbType = SqlDbType.Int
                    }
                    spAdresy(1) = New SqlClient.SqlParameter("@ip1", idKh) With {
                        .SqlDbType = SqlDbType.Int
                    }
                    spAdresy(2) = New SqlClient.SqlParameter("@ip2", ip2_DataRozrach) With {
                        .SqlDbType = SqlDbType.DateTime
                    }
                    ' Due date: NULL for sales settlements or any date before 1970; otherwise the
                    ' later of due date and document date, so a purchase due date before the
                    ' document date is stored as the document date.
                    spAdresy(3) = New SqlClient.SqlParameter("@ip3", If(idTypRozrach <> 0 OrElse IsDBNull(ip3_TerminPlatn) OrElse ip3_TerminPlatn < New DateTime(1970, 1, 1), DBNull.Value, If(ip3_TerminPlatn >= ip2_DataRozrach, ip3_TerminPlatn, ip2_DataRozrach))) With {
                        .SqlDbType = SqlDbType.DateTime
                    }
                    spAdresy(4) = New SqlClient.SqlParameter("@ip4", ip4_NumerZrodlowy) With {
                        .SqlDbType = SqlDbType.NVarChar
                    }
                    spAdresy(5) = New SqlClient.SqlParameter("@ip5", ip5_WalutaSymbol) With {
                        .SqlDbType = SqlDbType.NVarChar
                    }
                    ' Only the remaining currency amount is passed; ip6_KwotaWalutaPierwotna is
                    ' not used for the stored values.
                    spAdresy(6) = New SqlClient.SqlParameter("@ip7", ip7_KwotaWalutaPozostalo) With {
                        .SqlDbType = SqlDbType.Money
                    }
                    spAdresy(7) = New SqlClient.SqlParameter("@ip8", ip8_OdsetkiTyp) With {
                        .SqlDbType = SqlDbType.Int
                    }
                    spAdresy(8) = New SqlClient.SqlParameter("@ip9", ip9_OdsetkiWlasnePrc) With {
                        .SqlDbType = SqlDbType.Money
                    }
                    spAdresy(9) = New SqlClient.SqlParameter("@ip10", ip10_RozrachunekSciagalny) With {
                        .SqlDbType = SqlDbType.Int
                    }
                    spAdresy(10) = New SqlClient.SqlParameter("@ip11", ip11_KorektaRozrachunku) With {
                        .SqlDbType = SqlDbType.Int
                    }
                    ' Rate dates before 1970 are stored as NULL.
                    spAdresy(11) = New SqlClient.SqlParameter("@ip12", If(IsDBNull(ip12_DataKurs) OrElse ip12_DataKurs < New DateTime(1970, 1, 1), DBNull.Value, ip12_DataKurs)) With {
                        .SqlDbType = SqlDbType.DateTime
                    }
                    spAdresy(12) = New SqlClient.SqlParameter("@ip13", ip13_WalutaRodzajKursu) With {
                        .SqlDbType = SqlDbType.Int
                    }
                    spAdresy(13) = New SqlClient.SqlParameter("@ip14", ip14_WalutaKurs) With {
                        .SqlDbType = SqlDbType.Money
                    }
                    spAdresy(14) = New SqlClient.SqlParameter("@ip15", idAdres) With {
                        .SqlDbType = SqlDbType.Int
                    }
                    spAdresy(15) = New SqlClient.SqlParameter("@ip16", idHistAdres) With {
                        .SqlDbType = SqlDbType.Int
                    }
                    spAdresy(16) = New SqlClient.SqlParameter("@ip17", idTypRozrach) With {
                        .SqlDbType = SqlDbType.Int
                    }
                    spAdresy(17) = New SqlClient.SqlParameter("@ip18", Warts) With {
                        .SqlDbType = SqlDbType.Money
                    }
                    spAdresy(18) = New SqlClient.SqlParameter("@ip19", idNzFin) With {
                        .SqlDbType = SqlDbType.Int
                    }
                    spAdresy(19) = New SqlClient.SqlParameter("@ip20", ip23_LiczbaJednostekWaluty) With {
                        .SqlDbType = SqlDbType.Int
                    }
                    spAdresy(20) = New SqlClient.SqlParameter("@ip21", PracId) With {
                        .SqlDbType = SqlDbType.Int
                    }
                    spAdresy(21) = New SqlClient.SqlParameter("@ip22", PracIdStr) With {
                        .SqlDbType = SqlDbType.NVarChar
                    }
                    spAdresy(22) = New SqlClient.SqlParameter("@ip23", ip25_KwotaVATWalPozostalo) With {
                        .SqlDbType = SqlDbType.Money
                    }
                    spAdresy(23) = New SqlClient.SqlParameter("@ip24", KwotaVATWalPozostaloPLN) With {
                        .SqlDbType = SqlDbType.Money
                    }
                    ' Any positive split-payment value is stored as bit 1, zero or negative as 0.
                    spAdresy(24) = New SqlClient.SqlParameter("@ip25", (ip26_MPP > 0)) With {
                        .SqlDbType = SqlDbType.Bit
                    }
                    spAdresy(25) = New SqlClient.SqlParameter("@ip26", If(idKatRozrach > 0, idKatRozrach, DBNull.Value)) With {
                        .SqlDbType = SqlDbType.Int
                    }
                    spAdresy(26) = New SqlClient.SqlParameter("@ip27", If(idFlagaRozrach > 0, idFlagaRozrach, DBNull.Value)) With {
                        .SqlDbType = SqlDbType.Int
                    }


                    ' The column list and the VALUES list are built in parallel; every optional
                    ' column appended here has a matching value appended in the same order further
                    ' down, and both sides must change together.
                    queryExec = "INSERT INTO dbo.nz__Finanse (nzf_Id, nzf_Data, nzf_TerminPlatnosci, nzf_Typ, nzf_WartoscPierwotna, nzf_WartoscPierwotnaWaluta, nzf_Wartosc, nzf_WartoscWaluta, nzf_Splata, nzf_SplataWaluta, nzf_IdWaluty, nzf_Kurs, nzf_RodzajKursu, nzf_Tytulem, nzf_TypOdsetek, nzf_StopaOdsetek, " & NewLine(1)
                    queryExec = queryExec & "nzf_IdAdresu, nzf_IdHistoriiAdresu, nzf_IdObiektu, nzf_TypObiektu, nzf_Status, nzf_IdWystawil, nzf_Wystawil, nzf_Przeniesiony, nzf_Nota, nzf_Zrodlo, nzf_Program, nzf_Powiazanie, nzf_Korekta, nzf_NumerPelny, nzf_Import, nzf_GenerujTytulem, nzf_Zaliczka, nzf_DlaNieznany, " & NewLine(1)
                    queryExec = queryExec & "nzf_WyslanaHB, nzf_Wydrukowana, nzf_ObslugaRachunku, nzf_Gotowkowa, nzf_TypPrzelewu, nzf_Transfer, nzf_DataKursu, nzf_IdBanku, nzf_LiczbaJednostek"
                    ' VAT columns need both version bytes above 0, the category column needs
                    ' EPPWersjaPP 2, and the split-payment column needs both bytes equal to 2.
                    If EPPWersjaPP > 0 AndAlso GTWersjaPP > 0 Then queryExec = queryExec & ",nzf_VATPierwotnyWaluta,nzf_VATPierwotny,nzf_VATPozostaloWaluta,nzf_VATPozostalo"
                    If EPPWersjaPP = 2 Then
                        queryExec = queryExec & ",nzf_IdKategorii"
                    End If
                    If EPPWersjaPP = 2 AndAlso GTWersjaPP = 2 Then
                        queryExec = queryExec & ",nzf_MechanizmPodzielonejPlatnosci"
                    End If
                    queryExec = queryExec & ") " & NewLine(1)

                    ' Sales settlements store 0 as original PLN and currency amounts, while
                    ' purchase settlements store the remaining amounts there too; both kinds store
                    ' the remaining amounts in nzf_Wartosc and nzf_WartoscWaluta.
                    queryExec = queryExec & "VALUES (@ip19,@ip2,@ip3,@ip0," & If(idTypRozrach <> 0, "0,0", "@ip18,@ip7") & ",@ip18,@ip7,0,0,@ip5,@ip14,@ip13,'',@ip8,@ip9, " & NewLine(1)
                    queryExec = queryExec & "@ip15,@ip16,@ip1,1,@ip10,@ip21,@ip22,0,0,13,8,0,@ip11,@ip4,0,0,@ip17,0, " & NewLine(1)
                    queryExec = queryExec & "0,0,0,0,'N',0,@ip12,NULL,@ip20"

                    ' The same remaining VAT pair (@ip23 currency, @ip24 PLN) fills both the
                    ' original and the remaining VAT columns.
                    If EPPWersjaPP > 0 AndAlso GTWersjaPP > 0 Then queryExec = queryExec & ",@ip23,@ip24,@ip23,@ip24"
                    If EPPWersjaPP = 2 Then queryExec = queryExec & ",@ip26"
                    If EPPWersjaPP = 2 AndAlso GTWersjaPP = 2 Then queryExec = queryExec & ",@ip25"
                    queryExec = queryExec & ")"
                    ' A flag found by name adds a second statement to the same batch, linking
                    ' fl_Wartosc to the new settlement id @ip19; it is added only when EPPWersjaPP
                    ' is 2.
                    If EPPWersjaPP = 2 AndAlso idFlagaRozrach > 0 Then
                        queryExec = queryExec & "; INSERT INTO dbo.fl_Wartosc (flw_IdGrupyFlag,flw_TypObiektu,flw_IdObiektu,flw_IdFlagi,flw_Komentarz,flw_IdUzytkownika,flw_CzasOstatniejZmiany) "
                        queryExec = queryExec & " VALUES (1,0,@ip19,@ip27,'',@ip21,GETDATE ())"
                    End If
                    ' The batch runs without a transaction, so a failure is only logged; the
                    ' one-time partner committed earlier stays in the database.
                    If sql_Exec(myConnSQL, True, queryExec, "Błąd dodania rozrachunku dla dokumentu: " & ip4_NumerZrodlowy, Nothing, spAdresy, 1500) Then
                        LogResult("OK: Rozrachunek zaimportowany poprawnie dla dokumentu: " & ip4_NumerZrodlowy & "  Kontrahent: " & ip16_Nazwa & " (" & ip1_KhSymbol & ")" & OpisRozrach & NewLine(1))
                    Else
                        LogResult("BŁĄD: Błąd dodania rozrachunku dla dokumentu: " & ip4_NumerZrodlowy & "  Kontrahent: " & ip16_Nazwa & " (" & ip1_KhSymbol & ")" & OpisRozrach & NewLine(1))

                    End If
                Else
                    LogResult("BŁĄD: Nie nadano identyfikatora ID dla rozrachunku dokumentu: " & ip4_NumerZrodlowy & "  Kontrahent: " & ip16_Nazwa & " (" & ip1_KhSymbol & ")" & OpisRozrach & NewLine(1))
                End If

            Else
                LogResult("BŁĄD: Nie odnaleziono kontrahenta dla dokumentu: " & ip4_NumerZrodlowy & "  Kontrahent: " & ip16_Nazwa & " (" & ip1_KhSymbol & ")" & OpisRozrach & NewLine(1))
            End If
#End Region
        Else
            ' DaneOk is false only when the document type was not recognised, so this message
            ' covers that case.
            LogResult("BŁĄD: Kontrahent jednorazowy lub brak takiego typu dla dokumentu: " & ip4_NumerZrodlowy & " kontrahent: " & ip16_Nazwa & " (" & ip1_KhSymbol & ")" & OpisRozrach & NewLine(1))
        End If

        ' Returns daf, which is True on every path through this function.
        DodajWpisRozrachunkiBezSfery = daf
    End Function

End Class
