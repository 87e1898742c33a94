Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Import do Symfonii"

    ''' <summary>
    ''' Writes TOWARY, then CENNIK, GRUPYTOWAROW and CECHYTOWAROW only when some product has that
    ''' data, then the always-empty DODATKOWETOWAROW, then TOWARYKODYCN when some product has a CN
    ''' code. After a cancel or a failed section, later sections get no headers or rows.
    ''' </summary>
    Private Function IKT_EPPZapisz_TowaryPozycje(SW As System.IO.StreamWriter, TowList As List(Of CImportTowary)) As Boolean
        Dim pskok As Boolean
        Dim LZap As Boolean = True

        'to ma być zapisane w każdej pozycji      
        Dim twRodzaj As Integer 'int – Rodzaj (Towar = 1, Usługa = 2, Transport = 3, Akcyza = 4)      Domyślne = 1
        Dim twSymbol As String 'varchar(20) - Symbol
        Dim twSymboltwUDostawcy As String 'varchar(20) - symbol towaru u dostawcy 
        Dim twKodKreskPodst As String 'kod kreskowy podstawowy
        Dim twNazwa As String 'varchar(50) - Nazwa        
        Dim twOpis As String 'varchar(255) - Opis 
        Dim twNazwaUF As String 'varchar(50)
        Dim twSymbolSWW As String 'varchar(20) - symbol SWW
        Dim twSymbolPKWiU As String 'varchar(20) - symbol PKWiU
        Dim twJM As String 'Jednostka miary
        Dim twStVatSymbol As String 'varchar(6)  - symbol stawki Vat dla sprzedaży
        Dim twStVat As Decimal
        Dim twVatZakupuSymbol As String 'varchar(6)  - symbol stawki Vat dla zakupu
        Dim twVatZakup As Decimal
        Dim twCenaKart As Decimal ' Decimal - Cena
        Dim twCena1 As Decimal
        Dim twWal As String
        Dim twCena1Typ As Integer
        Dim twWalSymbol As String
        Dim twCena1Przelicz As String
        Dim twCena1JM As String
        Dim twStanMin As Decimal 'Decimal - Zapas minimalny
        Dim twZrodlo As Integer
        Dim twSymbolDostawcy As String 'varchar(20) - Symbol dostawcy
        Dim twDataOstZakupu As Date '- Data ostatniego zakupu
        Dim twRodzajAkcyzy As Integer
        Dim twjmStawki As String 'Jednostka miary stawki
        Dim twObjetosc As Decimal
        Dim twKodPKWiU As Decimal
        Dim twS_Wykaz As String 'varchar(50) - wykaz
        Dim twCzyEwidencjaCeny As Integer
        Dim twUwagi As String 'varchar(255) - Uwagi    
        Dim twUserPole1 As Integer
        Dim twUserPole2 As Integer
        Dim twPole1 As String 'varchar(50) - Pole użytkownika 1
        Dim twPole2 As String 'varchar(50) - Pole użytkownika 2
        Dim twPole3 As String 'varchar(50) - Pole użytkownika 3
        Dim twPole4 As String 'varchar(50) - Pole użytkownika 4
        Dim twPole5 As String 'varchar(50) - Pole użytkownika 5
        Dim twPole6 As String 'varchar(50) - Pole użytkownika 6
        Dim twPole7 As String 'varchar(50) - Pole użytkownika 7
        Dim twPole8 As String 'varchar(50) - Pole użytkownika 8

        ' Set while the rows are written. Each flag decides whether the matching section, header
        ' included, is written at all, so a file without any prices has no CENNIK section. twCecha
        ' and twCeny must not be Nothing, since Count is read directly.
        Dim PrzeznaczeniemCeny As Boolean = False
        Dim PrzeznaczenieGrupy As Boolean = False
        Dim PrzeznaczenieCechyt As Boolean = False
        Dim PrzeznaczenieKodCN As Boolean = False

        Try

            ' CENNIK	
            'Struktura pliku:
            '   Pierwsza linia - Nagłówek czyli nazwa typu
            '       [NAGLOWEK]
            '       "CENNIK"
            '       (pusta linia)        
            'Pole	Typ CynoZa	Maksymalna długość (liczba znaków)	Przykład
            'SymbolTowaru    varchar(20) - Symbol towaru    20  't-shirt01'
            'NazwaCeny  varchar(20) - Nazwa ceny 20  'HURTOWA'
            'CenaNetto  Numeric - Cena netto  0   '50,12'
            'CenaBrutto Numeric - Cena brutto    0   '62'
            'CenaMin    Numeric - Cena minimalna 0   '40'
            'CzyDomyslna    Integer - czy domyślna - wartość   0   '1' lub '0' (domyślna cena sprzedaży) - tylko dla cenników klientów
            'Marza  Numeric - Marza  0   '43,2' tylko dla cenników klientów

            '   [NAGLOWEK]
            '   "GRUPYTOWAROW"
            '   (pusta linia)
            'Pole	Typ CynoZa	Maksymalna długość (liczba znaków)	Przykład
            'SymbolTowaru    varchar(20) - Symbol towaru    20  'SKOKI01'
            'Grupa varchar(50) - Grupa towarowa 50  'Sport'

            '   [NAGLOWEK]
            '   "CECHYTOWAROW"
            '   (pusta linia)
            'Pole	Typ CynoZa	Maksymalna długość (liczba znaków)	Przykład
            'SymbolTowaru    varchar(20) - Symbol towaru    20  'SKOKI01'
            'Cecha  varchar(50) - Cecha towaru  50  'Letnie'

            '   [NAGLOWEK]
            '   "DODATKOWETOWAROW"
            '   (pusta linia)

            '   [NAGLOWEK]
            '   "TOWARYKODYCN"
            '   (pusta linia)
            'Pole	Typ CynoZa	Maksymalna długość (liczba znaków)	Przykład
            'SymbolTowaru    varchar(20) - Symbol towaru    20  'SKOKI01'
            'KodCN  varchar(10) - Kod wg nomenklatury scalonej 10  '22030000'

            SW.WriteLine("[NAGLOWEK]")
            ' Each section is [NAGLOWEK], the quoted section name, [ZAWARTOSC], the rows, and a
            ' closing blank line.
            SW.WriteLine(lewo2("TOWARY", 20) & NewLine(1))
            SW.WriteLine("[ZAWARTOSC]")
            'Wypełnienie danymi z bazy danych
            Dim iloscrow As Integer = 1
            Dim liczbarekord As Integer = TowList.Count
            ' With one record the count is raised to 2, so the progress divisor liczbarekord - 1
            ' is never zero. With zero records the loop does not run.
            If liczbarekord = 1 Then
                liczbarekord += 1
            End If
            For Each LPoz As CImportTowary In TowList


                ' / is floating division here, so the test is true only on every fifth row.
                ' DoEvents lets the form process input, so a cancel request can reach _cancelState
                ' before the next check.
                If iloscrow / 5 = Int(iloscrow / 5) Then
                    Application.DoEvents()
                End If
                ' Cancel stops before the current row is written. Rows already written stay in SW,
                ' the result becomes False, and no later section gets rows or headers, only blank
                ' separator lines.
                If _cancelState.Przerwij = True Then
                    LogResult(NewLine(1) & NewLine(1) & "!!! PRZERWANO !!!")
                    pskok = True
                    Exit For
                End If


                'sprawdzanie czy choć jeden twCecha nie jest pusty
                If LPoz.twCecha.Count > 0 Then
                    PrzeznaczenieCechyt = True
                End If

                'sprawdzanie czy choć jeden twCeny nie jest pusty
                If LPoz.twCeny.Count > 0 Then
                    PrzeznaczeniemCeny = True
                End If

                'sprawdzanie czy choć jeden twGrupa nie jest pusty
                If Not String.IsNullOrEmpty(LPoz.twGrupa) Then
                    PrzeznaczenieGrupy = True
                End If

                ' twKodCN must not be Nothing. Trim on Nothing raises an exception, which the
                ' Catch below logs and turns into a False result. A whitespace-only code does not
                ' set the flag.
                If LPoz.twKodCN.Trim.Length > 0 Then
                    PrzeznaczenieKodCN = True
                End If

                twRodzaj = LPoz.twRodzaj 'int – Rodzaj (Towar = 1, Usługa = 2, Transport = 3, Akcyza = 4)      Domyślne = 1
                twSymbol = LPoz.twSymbol 'varchar(20) - Symbol
                twSymboltwUDostawcy = LPoz.twSymboltwUDostawcy 'varchar(20) - symbol towaru u dostawcy 
                twKodKreskPodst = LPoz.twKodKreskPodst 'kod kreskowy podstawowy
                twNazwa = LPoz.twNazwa 'varchar(50) - Nazwa        
                twOpis = LPoz.twOpis 'varchar(255) - Opis 
                twNazwaUF = LPoz.twNazwaUF 'varchar(50)
                twSymbolSWW = LPoz.twSymbolSWW 'varchar(20) - symbol SWW
                twSymbolPKWiU = LPoz.twSymbolPKWiU 'varchar(20) - symbol PKWiU
                twJM = LPoz.twJM 'Jednostka miary
                twStVatSymbol = LPoz.twStVatSymbol 'varchar(6)  - symbol stawki Vat dla sprzedaży
                twStVat = LPoz.twStVat
                ' The purchase VAT symbol and rate always repeat the sales ones.
                twVatZakupuSymbol = twStVatSymbol
                twVatZakup = twStVat
                ' A negative price, minimum stock or volume is written as 0.
                twCenaKart = If(LPoz.twCenaKart < 0, 0, LPoz.twCenaKart) ' Decimal - Cena
                twCena1 = 0
                twWal = LPoz.twJM
                twCena1Typ = 0
                twWalSymbol = "PLN"
                twCena1Przelicz = ""
                twCena1JM = LPoz.twJM
                twStanMin = If(LPoz.twStanMin < 0, 0, LPoz.twStanMin) 'Decimal - Zapas minimalny
                twZrodlo = 0
                twSymbolDostawcy = LPoz.twSymbolDostawcy 'varchar(20) - Symbol dostawcy
                ' The same fixed date, 1 January 1900, is written as the last purchase date for
                ' every row.
                twDataOstZakupu = New Date(1900, 1, 1) '- Data ostatniego zakupu 
                twRodzajAkcyzy = 0
                twjmStawki = LPoz.twJM
                twObjetosc = If(LPoz.twObjetosc < 0, 0, LPoz.twObjetosc)
                twKodPKWiU = 0
                twS_Wykaz = ""
                twCzyEwidencjaCeny = 0
                twUwagi = LPoz.twUwagi 'varchar(255) - Uwagi    
                twUserPole1 = 0
                twUserPole2 = 0
                twPole1 = LPoz.twPole1
                twPole2 = LPoz.twPole2
                twPole3 = LPoz.twPole3
                twPole4 = LPoz.twPole4
                twPole5 = LPoz.twPole5
                twPole6 = LPoz.twPole6
                twPole7 = LPoz.twPole7
                twPole8 = LPoz.twPole8


                ' Fields are positional: the row has 42 comma-separated values in this exact
                ' order, so adding, removing or reordering one shifts every later column. Text is
                ' quoted and cut by lewo2; numbers are written unquoted. twKodKreskPodst must not
                ' be Nothing, since ToString is called on it.
                SW.Write(twRodzaj.ToString & "," & lewo2(twSymbol, 20) & "," & lewo2(twSymboltwUDostawcy, 20) & "," & lewo2(twKodKreskPodst.ToString, 20) & "," & lewo2(twNazwa, 50) & "," & lewo2(twOpis, 255) & "," & lewo2(twNazwaUF, 50) & ",")
                SW.Write(lewo2(twSymbolSWW, 20) & "," & lewo2(twSymbolPKWiU, 20) & "," & lewo2(twJM, 10) & "," & lewo2(twStVatSymbol, 6) & "," & NFormat(twStVat) & "," & lewo2(twVatZakupuSymbol, 6) & "," & NFormat(twVatZakup) & ",")
                SW.Write(NFormat(twCenaKart) & "," & NFormat(twCena1) & "," & lewo2(twWal, 10) & "," & twCena1Typ.ToString & "," & lewo2(twWalSymbol, 3) & "," & lewo2(twCena1Przelicz, 20) & ",")
                SW.Write(lewo2(twCena1JM, 10) & "," & NFormat(twStanMin) & "," & twZrodlo.ToString & "," & lewo2(twSymbolDostawcy, 20) & "," & dt2str(twDataOstZakupu, Daty2StrEnum.Dt2StrEPP) & ",")
                SW.Write(twRodzajAkcyzy.ToString & "," & lewo2(twjmStawki, 10) & "," & NFormat(twObjetosc) & "," & NFormat(twKodPKWiU) & "," & lewo2(twS_Wykaz, 50) & "," & twCzyEwidencjaCeny.ToString & "," & lewo2(twUwagi, 255) & ",")
                SW.Write(twUserPole1.ToString & "," & twUserPole2.ToString & "," & lewo2(twPole1, 50) & "," & lewo2(twPole2, 50) & "," & lewo2(twPole3, 50) & "," & lewo2(twPole4, 50) & ",")
                SW.WriteLine(lewo2(twPole5, 50) & "," & lewo2(twPole6, 50) & "," & lewo2(twPole7, 50) & "," & lewo2(twPole8, 50))

                Dim tmppr As Integer
                ' Progress covers 50..100. Example with 11 records: row 5 gives Int(5 / 10 * 50) =
                ' 25, so the bar is at 75. Row 11 gives 55, which is capped to 50, so the bar is
                ' at 100.
                tmppr = Int(If(liczbarekord = 1, 0, (iloscrow / (liczbarekord - 1))) * 50)
                If tmppr > 50 Then tmppr = 50
                Me.ProgressBar.Value = 50 + tmppr
                LogProcent(50 + tmppr)
                iloscrow += 1
            Next
            ' A blank line closes the section; it is written here even after a cancel.
            SW.WriteLine()

        Catch ex As Exception
            LogResult("Bład zapisu pozycji towaru. Opis błędu: " & ex.Message & NewLine(1))
            LZap = False
        End Try

        If pskok = True Then
            LZap = False
        End If

        Try

            If LZap = True Then
                If PrzeznaczeniemCeny = True Then

                    SW.WriteLine("[NAGLOWEK]")
                    SW.WriteLine(lewo2("CENNIK", 20) & NewLine(1))
                    SW.WriteLine("[ZAWARTOSC]")
                    For Each LPoz As CImportTowary In TowList
                        If LPoz.twCeny.Count > 0 Then

                            For Each twCena As CImportTowaryCeny In LPoz.twCeny 'tylko dla pozycji z wypełnionymi Cenami

                                ' A negative VAT rate is treated as 0 in both directions of the
                                ' conversion.
                                Dim spvat As Decimal
                                If LPoz.twStVat < 0 Then
                                    spvat = 0
                                Else
                                    spvat = LPoz.twStVat
                                End If

                                Dim _twCB As Decimal
                                Dim _twCN As Decimal


                                ' If only a net price is known, gross is derived from it.
                                ' Otherwise gross is used and net is recomputed from it, so when
                                ' both are set the stored net price is ignored. Example at 23%
                                ' VAT: net 50.12 gives 50.12 + Round(11.5276, 2) = 62.65 gross.
                                If twCena.CenaNetto > 0 AndAlso twCena.CenaBrutto <= 0 Then
                                    _twCN = twCena.CenaNetto
                                    _twCB = _twCN + Math.Round(_twCN * spvat / 100, 2)
                                Else
                                    _twCB = If(twCena.CenaBrutto < 0, 0, twCena.CenaBrutto)
                                    ' Example at 23% VAT: gross 62 gives Round(62 / 1.23, 2) =
                                    ' 50.41 net. A negative gross becomes 0, and so does the net.
                                    ' Math.Round rounds midpoints to even by default.
                                    _twCN = Math.Round(_twCB / ((100 + spvat) / 100), 2)
                                End If

                                ' The last three values (minimum price, default flag, margin) are
                                ' always 0. The header comment above says they apply only to
                                ' customer price lists.
                                SW.WriteLine(lewo2(LPoz.twSymbol, 20) & "," & lewo2(twCena.NazwaCeny, 20) & "," & NFormat(_twCN) & "," & NFormat(_twCB) & "," & NFormat(0) & "," & NFormat(0) & "," & NFormat(0))

                            Next
                        End If

                    Next

                End If
            End If

            ' This blank line, like those after the group and feature sections, is written even
            ' when the section itself was skipped.
            SW.WriteLine()

        Catch ex As Exception
            LogResult("Bład zapisu pozycji towaru - Ceny. Opis błędu: " & ex.Message & NewLine(1))
            LZap = False
        End Try

        If pskok = True Then
            LZap = False
        End If

        Try

            If LZap = True Then
                If PrzeznaczenieGrupy = True Then 'tylko dla pozycji z wypełnionymi danymi Grupy   

                    SW.WriteLine("[NAGLOWEK]")
                    SW.WriteLine(lewo2("GRUPYTOWAROW", 20) & NewLine(1))
                    SW.WriteLine("[ZAWARTOSC]")
                    For Each LPoz As CImportTowary In TowList
                        If Not String.IsNullOrEmpty(LPoz.twGrupa) Then
                            SW.WriteLine(lewo2(LPoz.twSymbol, 20) & "," & lewo2(LPoz.twGrupa, 50) & ",")
                        End If
                    Next

                End If
            End If
            SW.WriteLine()

        Catch ex As Exception
            LogResult("Bład zapisu pozycji towaru - Grupy. Opis błędu: " & ex.Message & NewLine(1))
            LZap = False
        End Try

        If pskok = True Then
            LZap = False
        End If

        Try

            If LZap = True Then
                If PrzeznaczenieCechyt = True Then 'tylko dla pozycji z wypełnionymi danymi Cechy   

                    SW.WriteLine("[NAGLOWEK]")
                    SW.WriteLine(lewo2("CECHYTOWAROW", 20) & NewLine(1))
                    SW.WriteLine("[ZAWARTOSC]")

                    For Each LPoz As CImportTowary In TowList
                        If LPoz.twCecha.Count > 0 Then

                            For Each scecha As String In LPoz.twCecha

                                SW.WriteLine(lewo2(LPoz.twSymbol, 20) & "," & lewo2(scecha, 50) & ",")

                            Next

                        End If
                    Next

                End If
            End If
            SW.WriteLine()
        Catch ex As Exception
            LogResult("Bład zapisu pozycji towaru - Cechy. Opis błędu: " & ex.Message & NewLine(1))
            LZap = False
        End Try

        If pskok = True Then
            LZap = False
        End If

        ' An always-empty section, written only while LZap is True. Errors here are swallowed and
        ' do not change the result.
        Try
            If LZap = True Then
                SW.WriteLine()

                SW.WriteLine("[NAGLOWEK]")
                SW.WriteLine("""DODATKOWETOWAROW""")
                SW.WriteLine()
                SW.WriteLine("[ZAWARTOSC]")
                SW.WriteLine()
            End If
        Catch ex As Exception

        End Try

        If pskok = True Then
            LZap = False
        End If

        Try
            ' Codes longer than 10 characters are cut to 10.
            If LZap = True And PrzeznaczenieKodCN = True Then
                SW.WriteLine()

                SW.WriteLine("[NAGLOWEK]")
                SW.WriteLine(lewo2("TOWARYKODYCN", 20) & NewLine(1))
                SW.WriteLine("[ZAWARTOSC]")
                For Each LPoz As CImportTowary In TowList
                    If LPoz.twKodCN.Trim.Length > 0 Then
                        SW.WriteLine(lewo2(LPoz.twSymbol, 20) & "," & lewo2(LPoz.twKodCN, 10) & ",")
                    End If
                Next
                SW.WriteLine()
            End If
        Catch ex As Exception
            LogResult("Bład zapisu pozycji towaru - Kody CN. Opis błędu: " & ex.Message & NewLine(1))
            LZap = False
        End Try

        ' True only if nothing was cancelled and no section raised an error. SW is neither flushed
        ' nor closed here; text written before a failure stays in it.
        IKT_EPPZapisz_TowaryPozycje = LZap
    End Function
    ''' <summary>
    ''' Writes KONTRAHENCI, then GRUPYKONTRAHENTOW, CECHYKONTRAHENTOW and DODATKOWEKONTRAHENTOW.
    ''' Unlike the product writer, the group and feature headers are written even when there is no
    ''' data.
    ''' </summary>
    Private Function IKT_EPPZapisz_FirmyPozycje(SW As System.IO.StreamWriter, KhList As List(Of CImportKH)) As Boolean
        Dim LZap As Boolean = True

        'to ma być zapisane w każdej pozycji      
        Dim pRodzaj As Integer 'int – Rodzaj
        Dim pSymbol As String 'varchar(20) - Symbol
        Dim pNazwa As String 'varchar(40) - Nazwa
        Dim pNazwaPelna As String 'varchar(80) - Nazwa pełna
        Dim pMiejscowosc As String 'varchar(30) - Miejscowość
        Dim pKod As String 'varchar(6)  -  Kod pocztowy
        Dim pUlica As String 'varchar(50) - Ulica
        Dim pNIP As String 'varchar(20) - NIP
        Dim pREGON As String 'varchar(20) - REGON
        Dim pTelefon As String 'varchar(50) - Nr telefonu 1
        Dim pFax As String 'varchar(50) - Nr telefonu 2
        Dim pKomorka As String 'varchar(50) - Nr telefonu komórkowego
        Dim pEmail As String 'varchar(50) - E-mail
        Dim pWWW As String 'varchar(50) -Strona www 
        Dim pOsoba As String 'varchar(50) - Osoba
        Dim pAnalitykaD As String 'varchar(5) - Analityka 
        Dim pAnalitykaO As String 'varchar(5) - Analityka
        Dim pPole1 As String 'varchar(50) - Pole użytkownika 1
        Dim pPole2 As String 'varchar(50) - Pole użytkownika 2
        Dim pPole3 As String 'varchar(50) - Pole użytkownika 3
        Dim pPole4 As String 'varchar(50) - Pole użytkownika 4
        Dim pPole5 As String 'varchar(50) - Pole użytkownika 5
        Dim pPole6 As String 'varchar(50) - Pole użytkownika 6
        Dim pPole7 As String 'varchar(50) - Pole użytkownika 7
        Dim pPole8 As String 'varchar(50) - Pole użytkownika 8
        Dim pKontoBank As String 'varchar(50) -konto bankowe     
        Dim pKontoNr As String 'varchar(50) - numer konta bankowego
        Dim pPanstwo As String '	varchar(50) - Nazwa państwa     
        Dim pPrefixUE As String
        Dim pFirmaUE As Integer

        Dim PrzeznaczenieGrupy As Boolean = False
        Dim PrzeznaczenieCechykh As Boolean = False
        Dim pskok As Boolean = False

        Try

            ' KONTRAHENCI	
            'Struktura pliku:
            '   Pierwsza linia - Nagłówek czyli nazwa typu
            '       [NAGLOWEK]
            '       "KONTRAHENCI"
            '       (pusta linia)        
            'Pole	Typ CynoZa	Maksymalna długość (liczba znaków)
            'Rodzaj  int – Rodzaj
            'Symbol  varchar(20) - Symbol    20
            'Nazwa   varchar(40) - Nazwa    40
            'NazwaPelna  varchar(80) - Nazwa pełna    80
            'Miejscowosc varchar(30) - Miejscowość 30
            'Kod varchar(6)  -  Kod pocztowy 6
            'Ulica   varchar(50) - Ulica 50
            'NIP varchar(20) - NIP 20
            'REGON   varchar(20) - REGON 20
            'Telefon1    varchar(50) - Nr telefonu 1 50
            'Telefon2    varchar(50) - Nr telefonu 2 50
            'Komorka varchar(50) - Nr telefonu komórkowego 50
            'EMail   varchar(50) - E-mail    50
            'WWW varchar(50) -Strona www  50
            'Osoba   varchar(50) - Osoba 50
            'AnalitykaD  varchar(5) - Analityka 5
            'AnalitykaO  varchar(5) - Analityka 5
            'PoleUz1..PoleUz8 varchar(50) - Pola użytkownika   50
            'KontoBank, KontoNr, Panstwo, PrefiksUE varchar(50)
            'CzyPodmiotUE smallint - czy podmiot jest podmiotem UE (tak=1, nie=0)

            '   [NAGLOWEK]
            '   "GRUPYKONTRAHENTOW"
            '   (pusta linia)
            'Pole	Typ CynoZa	Maksymalna długość (liczba znaków)
            'Symbol  varchar(20) - Symbol    20
            'Grupa   varchar(50) - Grupa 50


            '   [NAGLOWEK]
            '   "CECHYKONTRAHENTOW"
            '   (pusta linia)
            'Pole	Typ CynoZa	Maksymalna długość (liczba znaków)
            'Symbol  varchar(20) - Symbol    20
            'Cecha   varchar(50) - Cecha 50


            SW.WriteLine("[NAGLOWEK]")
            SW.WriteLine(lewo2("KONTRAHENCI", 20) & NewLine(1))
            SW.WriteLine("[ZAWARTOSC]")
            'Wypełnienie danymi z bazy danych
            Dim iloscrow As Integer = 1
            Dim liczbarekord As Integer = KhList.Count
            If liczbarekord = 1 Then
                liczbarekord += 1
            End If

            For Each LPoz As CImportKH In KhList

                If iloscrow / 5 = Int(iloscrow / 5) Then
                    Application.DoEvents()
                End If
                If _cancelState.Przerwij = True Then
                    LogResult(NewLine(1) & NewLine(1) & "!!! PRZERWANO !!!")
                    pskok = True
                    Exit For
                End If
                'sprawdzanie czy choć jeden khCecha nie jest pusty
                If LPoz.khCecha.Count > 0 Then
                    PrzeznaczenieCechykh = True

                End If

                'sprawdzanie czy choć jeden khGrupa nie jest pusty
                If Not String.IsNullOrEmpty(LPoz.khGrupa) Then
                    PrzeznaczenieGrupy = True
                End If

                pRodzaj = LPoz.khRodzaj
                pSymbol = LPoz.khSymbol
                pNazwa = LPoz.khNazwa
                pNazwaPelna = LPoz.khNazwaPelna
                pMiejscowosc = LPoz.khMiasto
                pKod = LPoz.khKodP
                ' Examples: street "Długa", house "5", flat "3" gives "Długa 5/3". With no house
                ' number it gives "Długa /3", and with no flat "Długa 5". The result is cut to 50
                ' characters on output.
                pUlica = LPoz.khAdres & If(String.IsNullOrEmpty(LPoz.khAdresNumerDomu), "", " " & LPoz.khAdresNumerDomu) & If(String.IsNullOrEmpty(LPoz.khAdresNumerLokalu), "", If(String.IsNullOrEmpty(LPoz.khAdresNumerDomu), " ", "") & "/" & LPoz.khAdresNumerLokalu)
                pNIP = LPoz.khNIP
                pREGON = LPoz.khRegon
                pTelefon = LPoz.khTelefon
                pFax = LPoz.khFaks
                ' Mobile phone and contact person are always written empty.
                pKomorka = ""
                pEmail = LPoz.khEmail
                pWWW = LPoz.khWWW
                pOsoba = ""
                pAnalitykaD = LPoz.khAnalitykaD
                pAnalitykaO = LPoz.khAnalitykaO
                pPole1 = LPoz.khPole1
                pPole2 = LPoz.khPole2
                pPole3 = LPoz.khPole3
                pPole4 = LPoz.khPole4
                pPole5 = LPoz.khPole5
                pPole6 = LPoz.khPole6
                pPole7 = LPoz.khPole7
                pPole8 = LPoz.khPole8
                pKontoBank = LPoz.khKontoBank
                pKontoNr = LPoz.khKontoNr
                pPanstwo = LPoz.khPanstwo
                pPrefixUE = LPoz.khPrefixUE
                ' The flag is written as 1 or 0.
                pFirmaUE = If(LPoz.khFirmaUE = True, 1, 0)

                ' The row has 30 positional fields in this order; the last one is the EU flag,
                ' written unquoted.
                SW.Write(pRodzaj.ToString & "," & lewo2(pSymbol, 20) & "," & lewo2(pNazwa, 40) & "," & lewo2(pNazwaPelna, 80) & "," & lewo2(pMiejscowosc, 30) & "," & lewo2(pKod, 6) & "," & lewo2(pUlica, 50) & ",")
                SW.Write(lewo2(pNIP, 20) & "," & lewo2(pREGON, 20) & "," & lewo2(pTelefon, 50) & "," & lewo2(pFax, 50) & "," & lewo2(pKomorka, 50) & "," & lewo2(pEmail, 50) & "," & lewo2(pWWW, 50) & ",")
                SW.Write(lewo2(pOsoba, 50) & "," & lewo2(pAnalitykaD, 5) & "," & lewo2(pAnalitykaO, 5) & "," & lewo2(pPole1, 50) & "," & lewo2(pPole2, 50) & "," & lewo2(pPole3, 50) & ",")
                SW.Write(lewo2(pPole4, 50) & "," & lewo2(pPole5, 50) & "," & lewo2(pPole6, 50) & "," & lewo2(pPole7, 50) & "," & lewo2(pPole8, 50) & ",")
                SW.WriteLine(lewo2(pKontoBank, 50) & "," & lewo2(pKontoNr, 50) & "," & lewo2(pPanstwo, 50) & "," & lewo2(pPrefixUE, 50) & "," & pFirmaUE.ToString)

                Dim tmppr As Integer
                ' liczbarekord is at least 2 here, so the divisor is never zero; the bar moves
                ' from 50 to 100 as in the product writer.
                tmppr = Int(iloscrow / (liczbarekord - 1) * 50)
                If tmppr > 50 Then
                    tmppr = 50
                End If
                Me.ProgressBar.Value = 50 + tmppr
                LogProcent(50 + tmppr)
                iloscrow += 1
            Next
        Catch ex As Exception
            LogResult("Bład zapisu pozycji towaru. Opis błędu: " & ex.Message & NewLine(1))
            LZap = False
        End Try
        ' A cancel makes the result False; groups and features then get headers but no rows.
        If pskok = True Then
            LZap = False
        End If

        ' The header is written before LZap is checked, so this section appears, without rows,
        ' even after a cancel or a failed row loop.
        Try
            SW.WriteLine()
            SW.WriteLine("[NAGLOWEK]")
            SW.WriteLine(lewo2("GRUPYKONTRAHENTOW", 20) & NewLine(1))
            SW.WriteLine("[ZAWARTOSC]")


            If LZap = True Then
                If PrzeznaczenieGrupy = True Then 'tylko dla pozycji z wypełnionymi danymi Grupy

                    For Each LPoz As CImportKH In KhList
                        If Not String.IsNullOrEmpty(LPoz.khGrupa) Then
                            SW.WriteLine(lewo2(LPoz.khSymbol, 20) & "," & lewo2(LPoz.khGrupa, 50) & ",")
                        End If
                    Next

                End If
            End If

        Catch ex As Exception
            LogResult("Bład zapisu pozycji kontrahenta - Grupy. Opis błędu: " & ex.Message & NewLine(1))
            LZap = False


        End Try

        ' Same as the group section: the header is always written, and rows only while LZap is
        ' True.
        Try
            SW.WriteLine()
            SW.WriteLine("[NAGLOWEK]")
            SW.WriteLine(lewo2("CECHYKONTRAHENTOW", 20) & NewLine(1))
            SW.WriteLine("[ZAWARTOSC]")


            'tylko dla pozycji z wypełnionymi danymi Cechy   
            If LZap = True Then
                If PrzeznaczenieCechykh = True Then

                    For Each LPoz As CImportKH In KhList
                        If LPoz.khCecha.Count > 0 Then

                            For Each scecha As String In LPoz.khCecha

                                SW.WriteLine(lewo2(LPoz.khSymbol, 20) & "," & lewo2(scecha, 50) & ",")

                            Next

                        End If
                    Next
                End If
            End If


        Catch ex As Exception
            LogResult("Bład zapisu pozycji kontrahenta - Cechy. Opis błędu: " & ex.Message & NewLine(1))
            LZap = False
        End Try

        Try
            If LZap = True Then
                SW.WriteLine()
                SW.WriteLine("[NAGLOWEK]")
                SW.WriteLine("""DODATKOWEKONTRAHENTOW""")
                SW.WriteLine()
                SW.WriteLine("[ZAWARTOSC]")
                SW.WriteLine()

            End If

        Catch ex As Exception

        End Try
        IKT_EPPZapisz_FirmyPozycje = LZap
    End Function
    Public Shared Function lewo2(ByVal st As String, ByVal liczba As Integer) As String
        lewo2 = ""
        ' Null or empty gives an empty string with no quotes, so the field is nothing between two
        ' commas. Otherwise CRLF becomes CR+CRLF, the text is cut to liczba characters, then inner
        ' quotes are doubled and the whole is wrapped in quotes. The cut comes before the
        ' doubling, so the quoted text can be longer than liczba. Example: ab"cd with limit 3
        ' becomes "ab""" (6 characters). The added CR also counts toward the limit.
        If Not String.IsNullOrEmpty(st) Then

            'Do modyfikacji stringa, aby nie wywalało błędów po wstawieniu tekstu do pliku EPP
            lewo2 = """" & Strings.Left(st.Replace(vbCrLf, vbCr & vbCrLf), liczba).Replace("""", """""") & """"
        End If
    End Function
    Private Function IKT_EPPZapisz_Naglowek(SW As System.IO.StreamWriter, DtOd As Date, DtDo As Date, Optional WersjaEPP As String = "1.05", Optional StronaKodowa As String = "1250", Optional CelEPP As String = "3") As Boolean
        Return Zapisz_Naglowek_Epp(SW, Nothing, Nothing, DtOd, DtDo, Reg_Proj, WersjaEPP, StronaKodowa, CInt(CelEPP))
    End Function
    ''' <summary>
    ''' Writes the [INFO] line followed by a blank line. The company fields come from rwPodmiot (a
    ''' podmioty row) and the warehouse fields from rwMagazyn (an sl_Magazyn row); either may be
    ''' Nothing, and then the CynoZa defaults below are written. Values in this line are separated
    ''' by ", " (comma and space), unlike the section rows. StronaKodowa is only written as text; this
    ''' method does not set SW's encoding.
    ''' </summary>
    Friend Function Zapisz_Naglowek_Epp(SW As System.IO.StreamWriter, rwPodmiot As DataRow, rwMagazyn As DataRow, DtOd As Date, DtDo As Date, Program As String, WersjaEPP As String, StronaKodowa As String, CelEPP As Integer) As Boolean
        Dim LZap As Boolean = True

        Dim wEppCel As String 'Cel jaki ma służyć plik do wymiany danych
        Dim wSerwer As String
        Dim wTyp As String 'DOMYŚLNIE 'PLIK'
        Dim wFirmaNazwaSkr As String 'varchar(40) - Nazwa skrócona firmy
        Dim wFirmaNazwaPelna As String 'varchar(80) — Nazwa pełna firmy
        Dim wFirmaMiejscowosc As String 'varchar(30) — Miejscowość firmy
        Dim wFirmaLokal As String 'varchar(6) — Kod pocztowy firmy
        Dim wFirmaUlica As String 'varchar(50) — Ulica firmy
        Dim wFirmaNIP As String 'varchar(13) – NIP firmy
        Dim wMagazynSymbol As String 'varchar(20) — Symbol magazynu
        Dim wMagazynNazwa As String 'varchar(40) — Nazwa magazynu
        Dim wMagazynOpis As String 'varchar(255) — Opis magazynu
        Dim wAnalityka As String 'varchar(5) — Analityka – domyślnie pusta
        Dim wOkresOD As Date
        Dim wOkresDO As Date
        Dim wBazaDanych As String 'varchar(35)
        Dim wDataSystemowa As Date
        Dim wKraj As String 'varchar(50) — Kraj firmy, domyślnie „Polska”
        Dim wKrajISO As String 'varchar(2) — Identyfikator ISO kraju firmy, domyślnie „PL”
        Dim wNazwaSerwisu As String 'varchar(20) — Nazwa serwisu
        Dim wFlaga As Byte

        wEppCel = CelEPP.ToString
        ' Program fills both the server and the database fields, cut to 255 and 35 characters.
        wSerwer = Program
        wTyp = "PLIK"
        wFirmaNazwaSkr = "CynoZa Import Danych"
        wFirmaNazwaPelna = "CynoZa Import Danych"
        wFirmaMiejscowosc = ""
        wFirmaLokal = ""
        wFirmaUlica = ""
        wFirmaNIP = ""
        wMagazynSymbol = "MAG"
        wMagazynNazwa = "CynoZa Import Danych"
        wMagazynOpis = ""
        wAnalityka = ""
        wOkresOD = DtOd
        wOkresDO = DtDo
        wBazaDanych = Program
        ' The system date is the day of writing, independent of DtOd and DtDo.
        wDataSystemowa = Date.Today
        wKraj = "Polska"
        wKrajISO = "PL"
        wNazwaSerwisu = ""
        wFlaga = 1
        If rwPodmiot IsNot Nothing Then
            wFirmaNazwaSkr = rwPodmiot("adr_Nazwa").ToString.Trim
            wFirmaNazwaPelna = rwPodmiot("adr_NazwaPelna").ToString.Trim
            wFirmaMiejscowosc = rwPodmiot("adr_Miejscowosc").ToString.Trim
            wFirmaLokal = rwPodmiot("adr_Kod").ToString.Trim
            wFirmaUlica = rwPodmiot("adr_Adres").ToString.Trim
            wFirmaNIP = rwPodmiot("adr_nip").ToString.Trim
        End If
        If rwMagazyn IsNot Nothing Then
            wMagazynSymbol = rwMagazyn("mag_symbol").ToString.Trim
            wMagazynNazwa = rwMagazyn("mag_nazwa").ToString.Trim
            wMagazynOpis = rwMagazyn("mag_opis").ToString.Trim
            wAnalityka = rwMagazyn("mag_analityka").ToString.Trim
        End If

        Try
            SW.WriteLine("[INFO]")
            SW.Write(lewo2(WersjaEPP, 50) & ", " & wEppCel & ", " & StronaKodowa & ", " & lewo2(wSerwer, 255) & ", " & lewo2(wTyp, 20) & ", ")
            SW.Write(lewo2(wFirmaNazwaSkr, 40) & ", " & lewo2(wFirmaNazwaPelna, 80) & ", " & lewo2(wFirmaMiejscowosc, 30) & ", " & lewo2(wFirmaLokal, 6) & ", " & lewo2(wFirmaUlica, 50) & ", " & lewo2(wFirmaNIP, 13) & ", " & lewo2(wMagazynSymbol, 20) & ", ")
            SW.Write(lewo2(wMagazynNazwa, 40) & ", " & lewo2(wMagazynOpis, 255) & ", " & lewo2(wAnalityka, 5) & ", 1, " & DateConv(wOkresOD) & ", " & DateConv(wOkresDO) & ", " & lewo2(wBazaDanych, 35) & ", " & DateConv(wDataSystemowa) & ", " & lewo2(wKraj, 50))
            SW.WriteLine(", " & lewo2(wKrajISO, 2) & ", " & lewo2(wNazwaSerwisu, 20) & ", " & wFlaga.ToString)

            SW.WriteLine("") 'pusta linia

        Catch ex As Exception
            ' Logs the full exception text including the stack trace, not only the message.
            LogResult("Bład zapisu pliku epp - nagłówka. Opis błędu:   " & ex.ToString & Environment.NewLine)
            LZap = False
        End Try

        Zapisz_Naglowek_Epp = LZap
    End Function
    ''' <summary>
    ''' Adds or updates the price with id CenaId on LPoz from column PoleDB. Values that are
    ''' missing, not numeric, zero or negative are ignored. Calling once with Netto True and once
    ''' with False for the same id fills both amounts on one entry; the writer then uses the gross
    ''' amount.
    ''' </summary>
    Private Sub IKT_DodajCene(ByRef LPoz As CImportTowary, CenaId As Integer, PoleDB As String, rw As DataRow, Netto As Boolean)
        Dim kwota As Decimal = 0
        If IKT_DBIsnumeric(rw(PoleDB), kwota) AndAlso kwota > 0 Then

            Dim polecena As Boolean = False
            For Each LP1C As CImportTowaryCeny In LPoz.twCeny
                If LP1C.IdCeny = CenaId Then
                    polecena = True
                    If Netto = True Then
                        ' For an existing entry only the named side is overwritten; the other
                        ' amount stays.
                        LP1C.CenaNetto = CDec(rw(PoleDB))
                    Else
                        LP1C.CenaBrutto = CDec(rw(PoleDB))
                    End If
                    Exit For
                End If

            Next
            If polecena = False Then

                Dim nowaCena As New CImportTowaryCeny

                If Netto = True Then
                    nowaCena.CenaNetto = kwota
                Else
                    nowaCena.CenaBrutto = kwota
                End If
                nowaCena.IdCeny = CenaId
                ' New entries are appended, so prices keep the order in which they were first
                ' seen.
                nowaCena.NazwaCeny = IKT_NazwaCeny(CenaId)

                LPoz.twCeny.Add(nowaCena)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Parses poleDB.ToString with the current culture, so "50,12" reads as 50.12 under a Polish
    ''' culture. DBNull gives an empty string and returns False. poleDB itself must not be Nothing.
    ''' Kwota is 0 whenever False is returned.
    ''' </summary>
    Private Function IKT_DBIsnumeric(ByVal poleDB As Object, ByRef Kwota As Decimal) As Boolean
        IKT_DBIsnumeric = False
        Kwota = 0
        Dim tempkwota As String = poleDB.ToString
        If Not String.IsNullOrEmpty(tempkwota) Then
            If Decimal.TryParse(tempkwota, Kwota) Then
                IKT_DBIsnumeric = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns False with 1 January 1900 for any type other than a string or a date, DBNull
    ''' included. An unparseable string leaves DateTime.MinValue instead, because TryParse
    ''' overwrites DataPoz on failure. Strings are parsed with the current culture.
    ''' </summary>
    Private Function IKT_DBIsDate(ByVal poleDB As Object, ByRef DataPoz As Date) As Boolean
        IKT_DBIsDate = False
        DataPoz = New Date(1900, 1, 1)
        Dim tempDate As String = poleDB.ToString
        If poleDB.GetType Is Type.GetType("System.String") Then
            If Not String.IsNullOrEmpty(tempDate) Then
                If Date.TryParse(tempDate, DataPoz) Then
                    IKT_DBIsDate = True
                End If
            End If
        ElseIf poleDB.GetType Is Type.GetType("System.Date") OrElse poleDB.GetType Is Type.GetType("System.DateTime") Then
            DataPoz = DirectCast(poleDB, Date)
            IKT_DBIsDate = True
        End If
    End Function

    ''' <summary>
    ''' Returns True when DTDane has at least one row with the same IdRALSAZAPlk as rw that also
    ''' meets Warunek. The id is inserted unquoted into the filter, so it works as written only for
    ''' numeric ids; DBNull gives an empty value and an invalid filter. Warunek must be valid
    ''' DataTable.Select syntax, otherwise Select throws.
    ''' </summary>
    Private Function IKT_SprawdzParametr(ByVal DTDane As DataTable, ByVal rw As DataRow, ByVal Warunek As String) As Boolean
        IKT_SprawdzParametr = False
        Dim CzyStr As Boolean = False

        If DTDane.Select("IdRALSAZAPlk=" & rw("IdRALSAZAPlk").ToString & " AND " & Warunek).Length > 0 Then
            CzyStr = True
        End If
        IKT_SprawdzParametr = CzyStr

    End Function

#End Region

End Class
