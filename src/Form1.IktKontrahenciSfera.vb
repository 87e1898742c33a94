' Writes a list of imported contractor records into the InsERT Sfera contractor register, and
' resolves feature names to ids with direct SQL on the same database. IKT_Zapisz_KontrahenciSfera
' walks Firmy once. For each record it decides whether to skip it, edit the contractor found by
' its symbol, or create a new one. It then copies the record's scalar fields, phones, e-mails,
' bank accounts and dictionary ids onto the Sfera object and saves it. Dictionary helpers such as
' GKIdCechy look a name up in a table and insert it when it is missing. Progress fills the upper
' half of the progress bar (50 to 100), and _cancelState.Przerwij is polled before each record so
' the user can stop the run.
Imports System.String
Imports System
Imports System.Data.SqlClient
Imports System.Data

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    '-----------------------------------------------------------------------------------------------
    Private Function IKT_Zapisz_KontrahenciSfera(ByVal oSGT As InsERT.Subiekt, ByVal oNav As InsERT.Navireo, ByVal CzyNavireo As Boolean, ByVal Firmy As List(Of CImportKH), ByVal myConn As SqlConnection, ByVal TylkoPoprawaSfera As Boolean) As Boolean
        ' Licznik is the 1-based position of the current record. It drives both the DoEvents
        ' throttle and the progress value, and it only advances when a record finishes without an
        ' exception.
        Dim Licznik As Integer
        Dim ile As Integer
        ' b is the return value. It becomes False only when the run is interrupted, so a run in
        ' which records failed still returns True; those errors reach the user only through the
        ' log.
        Dim b As Boolean = True
        ' bSymbol gates the write block after the NiZapisujKontrahenta label. It is reset for
        ' every record and set to True only when an editable existing contractor was loaded or a
        ' new one was created with a valid type.
        Dim bSymbol As Boolean = False
        Dim Przerwano As Boolean = False

        ' oKH holds the contractor currently being edited. Paths that finish with it set it to
        ' Nothing, and the write block and the Catch block both test it against Nothing.
        Dim oKH As InsERT.Kontrahent = Nothing
        Dim oKR As InsERT.KhRachunek
        Dim twk As InsERT.KhTelefon
        ' UIL is reused for every dictionary id lookup (country, group, feature, payment term) and
        ' later for the progress step, so its value only matters right after it is assigned.
        Dim UIL As Integer


        Dim SlownikRezultat As Wspolne_RALSAZA.SlownikRezultat
        Dim PodmiotZwolniony As Boolean
        ' Created once and refilled by sql_Select for every record that goes through the NIP
        ' check.
        Dim dtKh As New DataTable
        Dim CzyAktywny As Boolean
        ' Snapshot of the 'update existing records' option. In update mode, an empty source field
        ' clears the Sfera field only when CzyJestMapowanie returns True for that field's number;
        ' otherwise an empty field leaves the current value alone.
        Dim PoprawIstniejace As Boolean = ch_ikt_PoprawIstniejaceRekordy.Checked
        ' When this option is set, a record whose NIP already appears on a contractor address row
        ' (adr_TypAdresu=1) is skipped before any symbol lookup.
        PodmiotZwolniony = ch_ikt_PominKhNIP.Checked

        Licznik = 1
        ile = Firmy.Count
        Dim CzyJuzIstniejePracownik As Boolean
        Dim CzyJuzIstniejeRachunek As Boolean
        Dim JestWyniknaBlad As Boolean = False

        For Each impKH As CImportKH In Firmy
            ' Licznik/5 equals its integer part only on multiples of 5, so the message pump runs
            ' on every fifth record. For example, 10/5 = 2 = Int(2), but 11/5 = 2.2 is not 2. This
            ' keeps the form responsive and lets a cancel click be seen.
            If Licznik / 5 = Int(Licznik / 5) Then Application.DoEvents()
            ' Checked before each record is touched. On cancel, the current and later records are
            ' left alone, no summary line is written, and the function returns False.
            If _cancelState.Przerwij Then
                LogResult(Wspolne_RALSAZA.NewLine(1) & Wspolne_RALSAZA.NewLine(1) & "!!! PRZERWANO !!!")
                Przerwano = True
                Exit For
            End If
            Try
                bSymbol = False
                CzyAktywny = True
                ' Only non-blank NIPs are checked. Spaces and dashes are stripped on both sides,
                ' so a source value '123-456 78 90' matches a stored '1234567890'.
                If PodmiotZwolniony = True AndAlso Not String.IsNullOrEmpty(impKH.khNIP.Trim) Then
                    If Wspolne_RALSAZA.sql_Select(myConn, True, dtKh, "SELECT adr_IdObiektu, adr_Nazwa, adr_NazwaPelna, adr_Symbol FROM dbo.adr__Ewid WHERE adr_TypAdresu=1 AND LTRIM (RTRIM (REPLACE (REPLACE (adr_NIP,' ',''),'-','')))=" & Wspolne_RALSAZA.str2sqlQuot(impKH.khNIP.Replace("-", "").Replace(" ", "").Trim, True), Nothing, Nothing, 1500, Nothing) = True AndAlso dtKh.Rows.Count > 0 Then
                        LogResult("Uwaga kontrahent o NIP: " & impKH.khNIP & " już istnieje, pominięto" & Wspolne_RALSAZA.NewLine(1))
                        JestWyniknaBlad = True
                        ' Jumps past the symbol lookup. bSymbol is still False from the start of
                        ' the iteration, so the write block is skipped and only the progress
                        ' update runs.
                        GoTo NiZapisujKontrahenta
                    End If
                End If

                ' Existing contractors are matched by symbol only. The result chooses between
                ' editing (update mode), skipping with an error, and creating a new record.
                If SferaKhManager(oNav, oSGT, CzyNavireo).IstniejeWg(impKH.khSymbol, InsERT.KontrahentParamWyszukEnum.gtaKontrahentWgSymbolu) Then
                    'istniejacy kontrahent 
                    If ch_ikt_PoprawIstniejaceRekordy.Checked Then
                        bSymbol = True
                        oKH = SferaKhManager(oNav, oSGT, CzyNavireo).WczytajKontrahentaWg(impKH.khSymbol, InsERT.KontrahentParamWyszukEnum.gtaKontrahentWgSymbolu)
                        ' The original active flag is remembered so that a contractor forced
                        ' active for editing can be set back to inactive just before the final
                        ' save.
                        CzyAktywny = oKH.Aktywny
                        ' A non-editable contractor is edited only if it is inactive: it is
                        ' activated first. Any other non-editable contractor is closed, dropped
                        ' and counted as an error.
                        If oKH.MoznaEdytowac = True Then
                            LogResult("Uwaga kontrahent o symbolu: " & impKH.khSymbol & " już istnieje, poprawiam" & Wspolne_RALSAZA.NewLine(1))
                        Else
                            'Jesli rekord jest nieaktywny, dajemy taka mozliwosc ze na sile go aktywujemy i idziemy dalej i go edytujemy
                            If CzyAktywny = False Then
                                Try
                                    ' The activation is saved at once, so it persists even if a
                                    ' later step for this record throws before the final save
                                    ' restores the inactive flag.
                                    oKH.Aktywny = True
                                    oKH.Zapisz()
                                    LogResult("Uwaga kontrahent o symbolu: " & impKH.khSymbol & " już istnieje, poprawiam (jest nieaktywny)" & Wspolne_RALSAZA.NewLine(1))
                                Catch ex As Exception
                                    ' If activation fails, the object is closed and set to Nothing
                                    ' with bSymbol False, so the write block does not run for this
                                    ' record.
                                    oKH.Zamknij()
                                    oKH = Nothing
                                    JestWyniknaBlad = True
                                    bSymbol = False
                                    LogResult("Uwaga kontrahent o symbolu: " & impKH.khSymbol & " już istnieje, nie można edytować, nieaktywny" & Wspolne_RALSAZA.NewLine(1))
                                End Try
                            Else
                                LogResult("Uwaga kontrahent o symbolu: " & impKH.khSymbol & " już istnieje, nie można edytować" & Wspolne_RALSAZA.NewLine(1))
                                oKH.Zamknij()
                                oKH = Nothing
                                JestWyniknaBlad = True
                                bSymbol = False
                            End If
                        End If
                    Else
                        ' Without the update option, a symbol clash counts as an error and the
                        ' record is skipped entirely.
                        LogResult("Błąd kontrahent o symbolu: " & impKH.khSymbol & " już istnieje, pominięto" & Wspolne_RALSAZA.NewLine(1))
                        JestWyniknaBlad = True
                        bSymbol = False
                    End If
                Else
                    ' In correction-only mode no contractor is ever created. A missing symbol is
                    ' logged, but JestWyniknaBlad is left unchanged, so it does not by itself turn
                    ' the summary into an error summary.
                    If TylkoPoprawaSfera Then
                        bSymbol = False
                        LogResult("Nie istnieje kontrahent o symbolu: " & impKH.khSymbol & " Brak wszystkich wymaganych pól aby dodać nowego kontrahenta." & Wspolne_RALSAZA.NewLine(1))
                    Else
                        bSymbol = True
                        'Dodaje kontrahenta
                        oKH = SferaKhManager(oNav, oSGT, CzyNavireo).DodajKontrahenta()
                        ' An empty source symbol leaves whatever symbol the new object already
                        ' has.
                        If Not String.IsNullOrEmpty(impKH.khSymbol) Then oKH.Symbol = impKH.khSymbol
                        ' Any khRodzaj outside 0..2 abandons the new object unsaved: it is closed,
                        ' its COM reference is released, and the record is counted as an error.
                        Select Case impKH.khRodzaj
                            Case 0 'obaj
                                oKH.Typ = InsERT.KontrahentTypEnum.gtaKontrahentTypDostOdb
                            Case 1 'dostawca
                                oKH.Typ = InsERT.KontrahentTypEnum.gtaKontrahentTypDostawca
                            Case 2 'odbiorca
                                oKH.Typ = InsERT.KontrahentTypEnum.gtaKontrahentTypOdbiorca
                            Case Else
                                bSymbol = False
                                oKH.Zamknij()
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(oKH)
                                oKH = Nothing
                                LogResult("Błąd kontrahent o symbolu: " & impKH.khSymbol & " nieznany typ kontrahenta" & Wspolne_RALSAZA.NewLine(1))
                                JestWyniknaBlad = True
                        End Select
                    End If
                End If
' Both the NIP skip path and the normal path arrive here. Writing happens only when bSymbol is
' True and oKH is set.
NiZapisujKontrahenta:

                If bSymbol = True AndAlso Not oKH Is Nothing Then
                    oKH.PowielNIPBezUI = True
                    oKH.PowielPESELBezUI = True

                    ' A new record gets its symbol when created; otherwise the symbol is written
                    ' only when updating is off, because existing records are found by their symbol.
                    If Not String.IsNullOrEmpty(impKH.khSymbol) AndAlso Not PoprawIstniejace Then
                        oKH.Symbol = impKH.khSymbol
                    End If

                    ' Nazwa is written only when it is supplied. Unlike most fields below, an
                    ' empty name never clears the existing one, even in update mode.
                    If Not String.IsNullOrEmpty(impKH.khNazwa) Then
                        oKH.Nazwa = impKH.khNazwa
                    End If
                    ' Pattern shared by the scalar fields that follow: a non-empty source value is
                    ' always written. An empty one is written, clearing the field, only in update
                    ' mode and only when CzyJestMapowanie returns True for the field's number (3
                    ' here).
                    If Not String.IsNullOrEmpty(impKH.khNazwaPelna) OrElse (PoprawIstniejace AndAlso CzyJestMapowanie(3)) Then
                        oKH.NazwaPelna = impKH.khNazwaPelna
                    End If

                    If Not String.IsNullOrEmpty(impKH.khMiasto) OrElse (PoprawIstniejace AndAlso CzyJestMapowanie(4)) Then
                        oKH.Miejscowosc = impKH.khMiasto
                    End If
                    If Not String.IsNullOrEmpty(impKH.khKodP) OrElse (PoprawIstniejace AndAlso CzyJestMapowanie(5)) Then
                        oKH.KodPocztowy = impKH.khKodP
                    End If

                    If Not String.IsNullOrEmpty(impKH.khAdres) OrElse (PoprawIstniejace AndAlso CzyJestMapowanie(6)) Then
                        oKH.Ulica = impKH.khAdres
                    End If
                    If Not String.IsNullOrEmpty(impKH.khAdresNumerDomu) OrElse (PoprawIstniejace AndAlso CzyJestMapowanie(46)) Then
                        oKH.NrDomu = impKH.khAdresNumerDomu
                    End If
                    If Not String.IsNullOrEmpty(impKH.khAdresNumerLokalu) OrElse (PoprawIstniejace AndAlso CzyJestMapowanie(47)) Then
                        oKH.NrLokalu = impKH.khAdresNumerLokalu
                    End If

                    If Not String.IsNullOrEmpty(impKH.khNIP) OrElse (PoprawIstniejace AndAlso CzyJestMapowanie(7)) Then
                        oKH.NIP = impKH.khNIP
                    End If
                    If Not String.IsNullOrEmpty(impKH.khRegon) OrElse (PoprawIstniejace AndAlso CzyJestMapowanie(8)) Then
                        oKH.REGON = impKH.khRegon
                    End If

                    ' Voice numbers are compared against entries with Rodzaj False, after removing
                    ' spaces, dashes and dots and upper-casing. For example, '12 345-67.89'
                    ' matches an existing '123456789', so nothing is added.
                    ' CzyJuzIstniejePracownik stays True only when no match was found, so here it
                    ' means 'add'.
                    If Not (String.IsNullOrEmpty(impKH.khTelefon)) Then
                        CzyJuzIstniejePracownik = True
                        For Each twk In oKH.Telefony
                            If twk.Rodzaj = False Then
                                If String.Compare(twk.Numer.ToString.Replace(" ", "").Replace("-", "").Replace(".", "").ToUpper, impKH.khTelefon.Replace(" ", "").Replace("-", "").Replace(".", "").ToUpper) = 0 Then
                                    CzyJuzIstniejePracownik = False
                                End If
                            End If
                        Next
                        If CzyJuzIstniejePracownik = True Then
                            ' The new number becomes a primary business phone, named
                            ' khTelefonNazwa or "Telefon" by default. Existing phones are never
                            ' changed or removed by this code.
                            twk = oKH.Telefony.Dodaj(If(String.IsNullOrEmpty(impKH.khTelefonNazwa) = True, "Telefon", impKH.khTelefonNazwa))
                            twk.Numer = impKH.khTelefon
                            twk.Podstawowy = True
                            twk.Typ = InsERT.TelefonTypEnum.gtaTelefonTypSluzbowy
                            twk.Rodzaj = False
                        End If
                    End If
                    'Telefon dodatkowy
                    If impKH.khTelefonDodatk.Count > 0 Then
                        'telefony dodatkowe
                        For Each NrTel As String In impKH.khTelefonDodatk
                            ' Each non-empty extra number is compared the same way and added as a
                            ' non-primary business phone. When khTelefonNazwa is set it is used
                            ' for every extra number; otherwise the name is "Telefon dodatk.".
                            If Not String.IsNullOrEmpty(NrTel) Then
                                CzyJuzIstniejePracownik = True
                                For Each twk In oKH.Telefony
                                    If twk.Rodzaj = False Then
                                        If String.Compare(twk.Numer.ToString.Replace(" ", "").Replace("-", "").Replace(".", "").ToUpper, NrTel.Replace(" ", "").Replace("-", "").Replace(".", "").ToUpper) = 0 Then
                                            CzyJuzIstniejePracownik = False
                                        End If
                                    End If
                                Next
                                If CzyJuzIstniejePracownik = True Then
                                    twk = oKH.Telefony.Dodaj(If(String.IsNullOrEmpty(impKH.khTelefonNazwa) = True, "Telefon dodatk.", impKH.khTelefonNazwa))
                                    twk.Numer = NrTel
                                    twk.Podstawowy = False
                                    twk.Typ = InsERT.TelefonTypEnum.gtaTelefonTypSluzbowy
                                    twk.Rodzaj = False
                                End If
                            End If
                        Next
                    End If
                    ' Faxes are phone entries with Rodzaj True and are compared only against other
                    ' fax entries. A fax number equal to an existing voice number is therefore
                    ' still added.
                    If Not (String.IsNullOrEmpty(impKH.khFaks)) Then
                        CzyJuzIstniejePracownik = True
                        For Each twk In oKH.Telefony
                            If twk.Rodzaj AndAlso String.Compare(twk.Numer.ToString.Replace(" ", "").Replace("-", "").Replace(".", "").ToUpper, impKH.khFaks.Replace(" ", "").Replace("-", "").Replace(".", "").ToUpper) = 0 Then
                                CzyJuzIstniejePracownik = False
                            End If
                        Next
                        If CzyJuzIstniejePracownik = True Then
                            twk = oKH.Telefony.Dodaj("Faks")
                            twk.Numer = impKH.khFaks
                            twk.Podstawowy = True
                            twk.Typ = InsERT.TelefonTypEnum.gtaTelefonTypSluzbowy
                            twk.Rodzaj = True
                        End If
                    End If
                    ' E-mail matching removes spaces and ignores case only. A matching address
                    ' adds nothing; a new main address is marked primary.
                    If Not (String.IsNullOrEmpty(impKH.khEmail)) Then
                        CzyJuzIstniejePracownik = True
                        For Each twkEmail As InsERT.KhEmail In oKH.Emaile
                            If String.Compare(twkEmail.Email.ToString.Replace(" ", "").ToUpper, impKH.khEmail.Replace(" ", "").ToUpper) = 0 Then
                                CzyJuzIstniejePracownik = False
                            End If
                        Next
                        If CzyJuzIstniejePracownik = True Then
                            Dim NowyEmail As InsERT.KhEmail = oKH.Emaile.Dodaj(impKH.khEmail)
                            NowyEmail.Podstawowy = True
                        End If
                    End If
                    If impKH.khEmailDodatk.Count > 0 Then
                        'maile dodatkowe
                        For Each NrMail As String In impKH.khEmailDodatk
                            ' Extra addresses use the same comparison and are added as
                            ' non-primary. Empty entries in khEmailDodatk are ignored.
                            If Not String.IsNullOrEmpty(NrMail) Then
                                CzyJuzIstniejePracownik = True
                                For Each twkEmail As InsERT.KhEmail In oKH.Emaile
                                    If String.Compare(twkEmail.Email.ToString.Replace(" ", "").ToUpper, NrMail.Replace(" ", "").ToUpper) = 0 Then
                                        CzyJuzIstniejePracownik = False
                                    End If
                                Next
                                If CzyJuzIstniejePracownik = True Then
                                    Dim NowyEmail As InsERT.KhEmail = oKH.Emaile.Dodaj(NrMail)
                                    NowyEmail.Podstawowy = False
                                End If
                            End If
                        Next
                    End If

                    If Not String.IsNullOrEmpty(impKH.khWWW) OrElse (PoprawIstniejace AndAlso CzyJestMapowanie(14)) Then
                        oKH.WWW = impKH.khWWW
                    End If

                    If Not String.IsNullOrEmpty(impKH.khPanstwo) Then
                        ' Country name is resolved to an id. An id of 0 or less leaves the current
                        ' country unchanged; only an empty name, in update mode with mapping 17,
                        ' clears it.
                        UIL = GKIdPanstwa(impKH.khPanstwo, myConn)
                        If UIL > 0 Then
                            oKH.Panstwo = UIL
                        End If
                    ElseIf PoprawIstniejace AndAlso CzyJestMapowanie(17) Then
                        oKH.Panstwo = Nothing
                    End If

                    'Wczytywanie grupy Kontrahenta
                    If Not String.IsNullOrEmpty(impKH.khGrupa) Then
                        ' The group follows the same rule as the country: an unresolved name keeps
                        ' the current group, and clearing needs update mode with mapping 18.
                        UIL = GKIdGrupy(impKH.khGrupa, myConn)
                        If UIL > 0 Then
                            oKH.GrupaId = UIL
                        End If
                    ElseIf PoprawIstniejace AndAlso CzyJestMapowanie(18) Then
                        oKH.GrupaId = Nothing
                    End If
                    'Wczytywanie cech Kontrahenta
                    If impKH.khCecha.Count > 0 Then
                        'Cecha
                        For Each stCecha As String In impKH.khCecha
                            ' Features are only ever added, never removed. GKIdCechy inserts a
                            ' missing name into sl_CechaKh, so unknown source names grow that
                            ' dictionary. A result of -1 skips the feature.
                            If Not String.IsNullOrEmpty(stCecha) Then
                                UIL = GKIdCechy(stCecha, myConn)
                                If UIL > 0 Then
                                    oKH.Cechy.Dodaj(UIL)
                                End If
                            End If
                        Next
                    End If
                    'Wczytywanie płatności Kontrahenta
                    If impKH.khGotowka = True Then
                        ' Cash wins when both khGotowka and khKredyt are set. In update mode,
                        ' terms are written only when CzyJestMapowanie is True for 1002 or 2005
                        ' (for credit, 1006 or 2006).
                        If Not PoprawIstniejace OrElse (PoprawIstniejace AndAlso (CzyJestMapowanie(1002) OrElse CzyJestMapowanie(2005))) Then
                            ' Cash is stored as 100% cash and 0% merchant credit, with
                            ' KredytKupiecki still switched on.
                            oKH.GotowkaProcent = 100
                            oKH.KredytKupieckiProcent = 0
                            oKH.KredytKupiecki = True
                        End If
                    ElseIf impKH.khKredyt = True Then
                        If Not PoprawIstniejace OrElse (PoprawIstniejace AndAlso (CzyJestMapowanie(1006) OrElse CzyJestMapowanie(2006))) Then
                            oKH.GotowkaProcent = 0
                            oKH.KredytKupieckiProcent = 100
                            oKH.KredytKupiecki = True
                            ' The term is looked up by days and payment form. A result of 0 or
                            ' less leaves the current term id unchanged, while the percentages
                            ' above are still overwritten.
                            UIL = GKIdPlatnosci(impKH.khKredytDni, myConn, impKH.khFormaPlatnosci)
                            If UIL > 0 Then
                                oKH.KredytKupieckiTerminId = UIL
                            End If
                        End If
                    End If

                    ' A False khFirmaUE clears the EU flag only in update mode with mapping 22; a
                    ' new contractor keeps whatever default it was created with.
                    If impKH.khFirmaUE = True Then
                        oKH.PodatnikVatUE = True
                    ElseIf PoprawIstniejace AndAlso CzyJestMapowanie(22) Then
                        oKH.PodatnikVatUE = False
                    End If

                    If Not String.IsNullOrEmpty(impKH.khKontoNr) Then
                        ' Accounts are compared with spaces and dashes removed, so 'PL 61-1090'
                        ' matches a stored 'PL611090'. Existing accounts are never modified.
                        CzyJuzIstniejeRachunek = False
                        For Each oKR In oKH.Rachunki
                            If StrComp(oKR.Numer.ToString.Replace(" ", "").Replace("-", ""), impKH.khKontoNr.Replace(" ", "").Replace("-", "")) = 0 Then
                                CzyJuzIstniejeRachunek = True
                            End If
                        Next
                        If CzyJuzIstniejeRachunek = False Then
                            oKR = oKH.Rachunki.Dodaj(impKH.khKontoNr)
                            oKR.Numer = impKH.khKontoNr
                            ' The new main account is marked primary. Its bank name falls back to
                            ' "Bank" when khKontoBank is empty.
                            oKR.Podstawowy = True

                            If Not String.IsNullOrEmpty(impKH.khKontoBank) Then
                                oKR.Bank = impKH.khKontoBank
                            Else
                                oKR.Bank = "Bank"
                            End If
                        End If
                    End If

                    If impKH.khKontoNrDod.Count > 0 Then
                        'Rachunki dodatkowe
                        For Each NrKonta As String In impKH.khKontoNrDod
                            ' Extra accounts are added without setting the primary flag, and
                            ' always with the bank name "Bank"; khKontoBank is not used for them.
                            If Not String.IsNullOrEmpty(NrKonta) Then
                                CzyJuzIstniejeRachunek = False
                                For Each oKR In oKH.Rachunki
                                    If StrComp(oKR.Numer.ToString.Replace(" ", "").Replace("-", ""), NrKonta.Replace(" ", "").Replace("-", "")) = 0 Then
                                        CzyJuzIstniejeRachunek = True
                                    End If
                                Next
                                If CzyJuzIstniejeRachunek = False Then
                                    oKR = oKH.Rachunki.Dodaj(NrKonta)
                                    oKR.Numer = NrKonta
                                    oKR.Bank = "Bank"
                                End If
                            End If
                        Next
                    End If

                    If Not String.IsNullOrEmpty(impKH.khWojewodztwo) Then
                        ' The voivodeship name is resolved through the Sfera dictionary lookup. An
                        ' unmatched name (ID 0 or less) keeps the current value.
                        SlownikRezultat = Wspolne_RALSAZA.PodajGTSlownik(impKH.khWojewodztwo, Wspolne_RALSAZA.EnumSlownikGT.Wojewodztwo, myConn)
                        If SlownikRezultat.ID > 0 Then
                            oKH.Wojewodztwo = SlownikRezultat.ID
                        End If
                    ElseIf PoprawIstniejace AndAlso CzyJestMapowanie(25) Then
                        oKH.Wojewodztwo = Nothing
                    End If

                    If Not String.IsNullOrEmpty(impKH.khPESEL) OrElse (PoprawIstniejace AndAlso CzyJestMapowanie(26)) Then
                        oKH.WlascicielPesel = impKH.khPESEL
                    End If

                    If Not String.IsNullOrEmpty(impKH.khKorNazwa) OrElse (PoprawIstniejace AndAlso CzyJestMapowanie(27)) Then
                        ' Writing any correspondence field switches the correspondence address on.
                        oKH.CrmAdresKorespondencyjny = True
                        oKH.CrmNazwa = impKH.khKorNazwa
                    End If
                    If Not String.IsNullOrEmpty(impKH.khKorMiasto) OrElse (PoprawIstniejace AndAlso CzyJestMapowanie(28)) Then
                        oKH.CrmAdresKorespondencyjny = True
                        oKH.CrmMiejscowosc = impKH.khKorMiasto
                    End If
                    If Not String.IsNullOrEmpty(impKH.khKorKodP) OrElse (PoprawIstniejace AndAlso CzyJestMapowanie(29)) Then
                        oKH.CrmAdresKorespondencyjny = True
                        oKH.CrmKodPocztowy = impKH.khKorKodP
                    End If
                    If Not String.IsNullOrEmpty(impKH.khKorAdres) OrElse (PoprawIstniejace AndAlso CzyJestMapowanie(30)) Then
                        oKH.CrmAdresKorespondencyjny = True
                        oKH.CrmUlica = impKH.khKorAdres
                    End If
                    ' In update mode the correspondence flag is switched off when name, city and
                    ' street are all empty. The postal code is not part of this test, so a record
                    ' that supplies only a postal code ends up with the flag off.
                    If PoprawIstniejace AndAlso String.IsNullOrEmpty(impKH.khKorAdres) AndAlso String.IsNullOrEmpty(impKH.khKorMiasto) AndAlso String.IsNullOrEmpty(impKH.khKorNazwa) Then
                        oKH.CrmAdresKorespondencyjny = False
                    End If

                    If Not String.IsNullOrEmpty(impKH.khDstNazwa) OrElse (PoprawIstniejace AndAlso CzyJestMapowanie(31)) Then
                        ' Delivery address fields follow the same switch-on rule as the
                        ' correspondence fields.
                        oKH.AdresDostawy = True
                        oKH.AdrDostNazwa = impKH.khDstNazwa
                    End If
                    'Max wartosc kredytu i maksymalna liczba dni spoznienia
                    If impKH.khMaxKredytKwota > 0 OrElse (PoprawIstniejace AndAlso CzyJestMapowanie(43)) Then
                        ' A value of 0 is treated as 'not given'. Only in update mode with mapping
                        ' 43 (45 for days overdue) is a 0 written over the current limit.
                        oKH.KredytMaksWartosc = impKH.khMaxKredytKwota
                    End If
                    If impKH.khMaxKredytDniSpoznienia > 0 OrElse (PoprawIstniejace AndAlso CzyJestMapowanie(45)) Then
                        oKH.KredytMaksLiczbaDniSpoznienia = impKH.khMaxKredytDniSpoznienia
                    End If

                    If Not String.IsNullOrEmpty(impKH.khDstMiasto) OrElse (PoprawIstniejace AndAlso CzyJestMapowanie(32)) Then
                        oKH.AdresDostawy = True
                        oKH.AdrDostMiejscowosc = impKH.khDstMiasto
                    End If
                    If Not String.IsNullOrEmpty(impKH.khDstKodP) OrElse (PoprawIstniejace AndAlso CzyJestMapowanie(33)) Then
                        oKH.AdresDostawy = True
                        oKH.AdrDostKodPocztowy = impKH.khDstKodP
                    End If
                    If Not String.IsNullOrEmpty(impKH.khDstAdres) OrElse (PoprawIstniejace AndAlso CzyJestMapowanie(34)) Then
                        oKH.AdresDostawy = True
                        oKH.AdrDostUlica = impKH.khDstAdres
                    End If
                    ' As with the correspondence address, the delivery postal code is ignored
                    ' here: empty name, city and street in update mode turn the delivery address
                    ' off.
                    If PoprawIstniejace AndAlso String.IsNullOrEmpty(impKH.khDstAdres) AndAlso String.IsNullOrEmpty(impKH.khDstMiasto) AndAlso String.IsNullOrEmpty(impKH.khDstNazwa) Then
                        oKH.AdresDostawy = False
                    End If

                    'ceny 
                    If Not String.IsNullOrEmpty(impKH.khCenaSp) Then
                        ' Price level, discount and caretaker all follow the same rule: an
                        ' unmatched name keeps the current id, and only an empty name, in update
                        ' mode with its mapping number, clears it.
                        SlownikRezultat = Wspolne_RALSAZA.PodajGTSlownik(impKH.khCenaSp, Wspolne_RALSAZA.EnumSlownikGT.CenaSprzedazy, myConn)
                        If SlownikRezultat.ID > 0 Then
                            oKH.PoziomCenPrzySprzedazyId = SlownikRezultat.ID
                        End If
                    ElseIf PoprawIstniejace AndAlso CzyJestMapowanie(35) Then
                        oKH.PoziomCenPrzySprzedazyId = Nothing
                    End If

                    'Rabat
                    If Not String.IsNullOrEmpty(impKH.khRabat) Then
                        SlownikRezultat = Wspolne_RALSAZA.PodajGTSlownik(impKH.khRabat, Wspolne_RALSAZA.EnumSlownikGT.Rabat, myConn)
                        If SlownikRezultat.ID > 0 Then
                            oKH.RabatPrzySprzedazyId = SlownikRezultat.ID
                        End If
                    ElseIf PoprawIstniejace AndAlso CzyJestMapowanie(36) Then
                        oKH.RabatPrzySprzedazyId = Nothing
                    End If
                    'opiekun
                    If Not String.IsNullOrEmpty(impKH.khOpiekunKh) Then
                        SlownikRezultat = Wspolne_RALSAZA.PodajGTSlownik(impKH.khOpiekunKh, Wspolne_RALSAZA.EnumSlownikGT.Personel, myConn)
                        If SlownikRezultat.ID > 0 Then
                            oKH.OpiekunId = SlownikRezultat.ID
                        End If
                    ElseIf PoprawIstniejace AndAlso CzyJestMapowanie(37) Then
                        oKH.OpiekunId = Nothing
                    End If

                    'komunikat
                    If Not String.IsNullOrEmpty(impKH.khOpisDokum) Then
                        ' Text and flag are always set together, so a message is shown only when
                        ' text exists. Clearing empties both, in update mode with mapping 39.
                        oKH.KomunikatTekst = impKH.khOpisDokum
                        oKH.Komunikat = True
                    ElseIf PoprawIstniejace AndAlso CzyJestMapowanie(39) Then
                        oKH.KomunikatTekst = ""
                        oKH.Komunikat = False
                    End If

                    If Not String.IsNullOrEmpty(impKH.khUwagi) OrElse (PoprawIstniejace AndAlso CzyJestMapowanie(38)) Then
                        oKH.Uwagi = impKH.khUwagi
                    End If


                    'Nazwa pola:Pole dodatkowe (0 znaków)    
                    If Not String.IsNullOrEmpty(impKH.khPole1) OrElse (PoprawIstniejace AndAlso CzyJestMapowanie(201)) Then
                        ' Pole1 to Pole8 use mapping numbers 201 to 208 with the same
                        ' write-or-clear rule.
                        oKH.Pole1 = impKH.khPole1
                    End If
                    'Nazwa pola:Pole dodatkowe 2 (0 znaków)
                    If Not String.IsNullOrEmpty(impKH.khPole2) OrElse (PoprawIstniejace AndAlso CzyJestMapowanie(202)) Then
                        oKH.Pole2 = impKH.khPole2
                    End If
                    'Nazwa pola:Pole dodatkowe 3 (0 znaków)
                    If Not String.IsNullOrEmpty(impKH.khPole3) OrElse (PoprawIstniejace AndAlso CzyJestMapowanie(203)) Then
                        oKH.Pole3 = impKH.khPole3
                    End If
                    'Nazwa pola:Pole dodatkowe 4 (0 znaków)
                    If Not String.IsNullOrEmpty(impKH.khPole4) OrElse (PoprawIstniejace AndAlso CzyJestMapowanie(204)) Then
                        oKH.Pole4 = impKH.khPole4
                    End If
                    'Nazwa pola:Pole dodatkowe 5 (0 znaków)    
                    If Not String.IsNullOrEmpty(impKH.khPole5) OrElse (PoprawIstniejace AndAlso CzyJestMapowanie(205)) Then
                        oKH.Pole5 = impKH.khPole5
                    End If
                    'Nazwa pola:Pole dodatkowe 6 (0 znaków) 
                    If Not String.IsNullOrEmpty(impKH.khPole6) OrElse (PoprawIstniejace AndAlso CzyJestMapowanie(206)) Then
                        oKH.Pole6 = impKH.khPole6
                    End If
                    'Nazwa pola:Pole dodatkowe 7 (0 znaków)      
                    If Not String.IsNullOrEmpty(impKH.khPole7) OrElse (PoprawIstniejace AndAlso CzyJestMapowanie(207)) Then
                        oKH.Pole7 = impKH.khPole7
                    End If
                    'Nazwa pola:Pole dodatkowe 8 (0 znaków) 
                    If Not String.IsNullOrEmpty(impKH.khPole8) OrElse (PoprawIstniejace AndAlso CzyJestMapowanie(208)) Then
                        oKH.Pole8 = impKH.khPole8
                    End If

                    'czy aktywny 
                    If CzyAktywny = False Then
                        ' Only a contractor that was inactive when loaded is put back to inactive.
                        ' New contractors start with CzyAktywny True, so this step never applies
                        ' to them.
                        oKH.Aktywny = CzyAktywny
                    End If

                    ' Save, then close and release the COM object. If Zapisz throws, the Catch
                    ' block closes and releases the object instead.
                    oKH.Zapisz()
                    oKH.Zamknij()
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(oKH)
                    oKH = Nothing
                End If


                ' Progress fills the second half of the bar. For example, record 3 of 12 gives
                ' Int(3/12*50) = 12, so the bar shows 62, and the last record gives 50, so the bar
                ' shows 100. The clamp keeps the bar from passing 100.
                UIL = CInt(Int(CDbl(Licznik) / CDbl(ile) * 50))
                If UIL > 50 Then UIL = 50
                ProgressBar.Value = 50 + UIL
                LogProcent(50 + UIL)


                Licznik = Licznik + 1
            Catch ex As Exception
                ' A failing record is logged with its symbol, name and message, and the loop moves
                ' on to the next record. Licznik is not advanced on this path, so the progress bar
                ' lags by one for each failure.
                LogResult("Błąd zapisu kontrahenta: " & "Symbol: " & impKH.khSymbol & " / " & impKH.khNazwa & " " & "Opis błędu:  " & ex.Message & Wspolne_RALSAZA.NewLine(1))
                JestWyniknaBlad = True
                Try
                    ' Closing and releasing are wrapped so that a second failure during cleanup
                    ' cannot stop the loop.
                    If Not oKH Is Nothing Then
                        oKH.Zamknij()
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(oKH)
                    End If
                Catch
                End Try
            End Try
        Next
        ' An interruption returns False with no summary line. Otherwise the summary depends only
        ' on whether any record set JestWyniknaBlad.
        If Przerwano Then
            b = False
        ElseIf JestWyniknaBlad Then
            LogResult("Zakończono wczytywanie kontrahentów. UWAGA ! Wystąpiły błędy." & Wspolne_RALSAZA.NewLine(1))
        Else
            LogResult("Kontrahentów wczytano poprawnie" & Wspolne_RALSAZA.NewLine(1))
        End If
        Return b
    End Function


    ''' <summary>
    ''' Finds a partner feature by trimmed, case-insensitive name, or inserts it with the next id
    ''' from tbl_insIdent_max_id. The first matching row is reused. Returns -1 when the query,
    ''' the id or the insert fails.
    ''' </summary>
    Function GKIdCechy(ByVal KhCecha As String, ByVal MyConnSQL As SqlConnection) As Integer
        Dim rl As Integer = -1
        Dim ndt As New DataTable
        ' The name is cut to 50 characters and stripped of CR and LF before both the lookup and
        ' the insert. For example, "Stały" + CrLf + "klient" becomes "Stałyklient".
        KhCecha = Strings.Left(KhCecha, 50)
        KhCecha = KhCecha.Replace(vbCr, "").Replace(vbLf, "")
        ' Both sides are trimmed and upper-cased, so " vip " finds a stored "VIP". If several rows
        ' match, the first row returned is used.
        If Wspolne_RALSAZA.sql_Select(MyConnSQL, True, ndt, "SELECT * FROM dbo.sl_CechaKh WHERE UPPER (LTRIM (RTRIM (ckh_nazwa)))=" & Wspolne_RALSAZA.str2sqlQuot(KhCecha.Trim.ToUpper, False), "Błąd odczytu danych z bazy SQL.", Nothing, 1500, Nothing) = True Then
            If ndt.Rows.Count >= 1 Then
                rl = ndt.Rows(0).Item("ckh_id")
            Else
                ' The new id is taken from tbl_insIdent_max_id for sl_CechaKh with increment 1. A
                ' result of 0 or less is logged and -1 is returned.
                Dim UID As Integer = Wspolne_RALSAZA.tbl_insIdent_max_id(MyConnSQL, "sl_CechaKh", 1, Nothing)
                If UID > 0 Then
                    ' Only the trimmed name is stored, in its original case.
                    If Wspolne_RALSAZA.sql_Exec(MyConnSQL, True, "INSERT INTO dbo.sl_CechaKh (ckh_id, ckh_Nazwa) VALUES (" & UID.ToString & "," & Wspolne_RALSAZA.str2sqlQuot(KhCecha.Trim(), False) & ")", "Błąd wykonania skryptu SQL.", Nothing, Nothing, 1500) = True Then
                        rl = UID
                    Else
                        LogResult("Błąd dodawania cechy SQL: " & KhCecha & Wspolne_RALSAZA.NewLine(1))
                    End If
                Else
                    LogResult("Błąd dodawania cechy SQL: " & KhCecha & Wspolne_RALSAZA.NewLine(1))
                End If
            End If
        End If
        ' A failed select logs nothing here and returns -1.
        Return rl
    End Function

    ''' <summary>
    ''' Same find-or-insert logic as GKIdCechy, but against dbo.sl_CechaTw with ctw_ columns. It
    ''' returns the id of the first row whose trimmed, upper-cased name matches, or a new id from
    ''' tbl_insIdent_max_id after an insert, and -1 when the select, the id or the insert fails.
    ''' </summary>
    Function GTIdCechy(ByVal TwCecha As String, ByVal MyConnSQL As SqlConnection) As Integer
        Dim rl As Integer = -1
        Dim ndt As New DataTable
        ' Truncation to 50 characters and CR/LF removal happen before both the lookup and the
        ' insert, so a name that was stored once is found again on later calls.
        TwCecha = Strings.Left(TwCecha, 50)
        TwCecha = TwCecha.Replace(vbCr, "").Replace(vbLf, "")
        If Wspolne_RALSAZA.sql_Select(MyConnSQL, True, ndt, "SELECT * FROM dbo.sl_CechaTw WHERE UPPER (LTRIM (RTRIM (ctw_nazwa)))=" & Wspolne_RALSAZA.str2sqlQuot(TwCecha.Trim.ToUpper, False), "Błąd odczytu danych z bazy SQL.", Nothing, 1500, Nothing) = True Then
            If ndt.Rows.Count >= 1 Then
                rl = ndt.Rows(0).Item("ctw_id")
            Else
                Dim UID As Integer = Wspolne_RALSAZA.tbl_insIdent_max_id(MyConnSQL, "sl_CechaTw", 1, Nothing)
                If UID > 0 Then
                    If Wspolne_RALSAZA.sql_Exec(MyConnSQL, True, "INSERT INTO dbo.sl_CechaTw (ctw_id, ctw_Nazwa) VALUES (" & UID.ToString & "," & Wspolne_RALSAZA.str2sqlQuot(TwCecha.Trim(), False) & ")", "Błąd wykonania skryptu SQL.", Nothing, Nothing, 1500) = True Then
                        rl = UID
                    Else
                        LogResult("Błąd dodawania cechy SQL: " & TwCecha & Wspolne_RALSAZA.NewLine(1))
                    End If
                Else
                    LogResult("Błąd dodawania cechy SQL: " & TwCecha & Wspolne_RALSAZA.NewLine(1))
                End If
            End If
        End If
        Return rl
    End Function


End Class
