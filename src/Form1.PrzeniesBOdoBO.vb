' Copies opening-balance positions from a source accounting entity to a destination one, for
' source accounts whose numbers fall in a given range. It works through the InsERT Navireo or
' Rewizor objects picked by the two Czy flags, and reads raw data over two SQL connections. Plain
' accounts get their Wn/Ma amounts (and, for currency accounts, matching currency amounts and
' deliveries) copied to the same account number. Settlement accounts tied to a registry are mapped
' to a destination account, their open settlement documents for the source year are read by SQL,
' and those documents are recreated on the destination position. A log worker must report ready
' before the loop, its Przerwij flag is polled to cancel, the destination balance is saved once
' after the loop, and the function waits for the log worker before returning.
Imports System.Data.SqlClient
Imports System.Threading
Imports InsERT
Imports System.Windows.Forms
Imports System.Runtime.InteropServices


Partial Public Class Form1

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' KontoOd and KontoDo bound the source accounts to copy, IdRokSrc selects the source year in
    ''' the settlement query, KhUzgodnijSymbol chooses symbol or NIP matching for contractors,
    ''' KasujStareRozrachunki decides whether settlements already on a destination position are
    ''' deleted first, and PodmienKonta with KontoStare/KontoNowe rewrites the mapped settlement
    ''' account number. IdRokDst and GTWersjaPP are accepted but not read in this body.
    ''' </summary>
    Private Function PrzeniesBOdoBO(SqlConnSrc As SqlClient.SqlConnection, SqlConnDst As SqlClient.SqlConnection, _
                                    oRewSrc As InsERT.Rewizor, oRewDst As InsERT.Rewizor, oNavSrc As InsERT.Navireo, oNavDst As InsERT.Navireo, _
                                    CzyNavireoSrc As Boolean, CzyNavireoDst As Boolean, KontoOd As String, KontoDo As String, _
                                    IdRokSrc As Integer, IdRokDst As Integer, KhUzgodnijSymbol As Boolean, KasujStareRozrachunki As Boolean, PodmienKonta As Boolean, Optional KontoStare As String = "", Optional KontoNowe As String = "", Optional GTWersjaPP As Boolean = False) As Boolean

        Dim b As InsERT.Konto
        Dim Dt As New DataTable

        Dim KwotaWn, KwotaMa As Decimal
        Dim BOPosSrc, BOPosDst As InsERT.BOPozycja
        Dim FinDok As InsERT.FinDokument
        Dim kh_Src As InsERT.Kontrahent
        Dim bosrc, boDst As InsERT.BilansOtwarcia
        Dim KtoSrc, KtoDst, NumerDostawcy, NumerOdbiorcy, SymbolKontrahenta, NumerPelny, WalutaSymbol, Transakcja As String
        ' IdKtr holds the destination contractor id while it is being searched for; -1 means not
        ' found and any positive value is a candidate id.
        Dim IdKtr, KontrahentIdSrc, KontrahentIdDst, LiczbaZapisow, Status As Integer
        Dim TypRozrachunku As InsERT.DokFinTypEnum
        ' czyKasowaniePozycjiOK gates the recreation of settlements after old ones are deleted,
        ' and ZostawiacOstatniaPozycje skips the final amount comparison when existing settlements
        ' were kept.
        Dim KontoWZakresie, czyZapisRozrachunku, czyKasowaniePozycjiOK, ZostawiacOstatniaPozycje As Boolean
        Dim Dostawa As InsERT.BODostawa
        ' Start date of the destination fiscal year, set below from whichever destination object
        ' is active; it is the cutoff for settlement document dates.
        Dim Data As Date
        Dim KorektaDoRozrachunek As Boolean
        Dim DataSrc As Date
        Dim TerminPlatnosci As Date
        Dim Warunek As String
        Dim i As Integer

        ' Clearing _cancelState before starting the worker makes the wait loop below block until a
        ' fresh cancel-state object is assigned, so a leftover one from an earlier run cannot
        ' satisfy it.
        _cancelState = Nothing
        bgwLogResult = New System.ComponentModel.BackgroundWorker()
        bgwLogResult.WorkerSupportsCancellation = True
        bgwLogResult_work = True
        bgwLogResult.RunWorkerAsync(True)

        ' Polls every 100 ms until _cancelState exists and reports InitOK; the Przerwij check at
        ' the top of the main loop dereferences this object, so the loop must not start earlier.
        While _cancelState Is Nothing OrElse _cancelState.InitOK = False
            Thread.Sleep(100)
        End While

        LogResult("Log przenoszenia BO jako BO do nowego podmiotu" & Wspolne_RALSAZA.NewLine(1) & "Podmiot źródłowy:")
        If CzyNavireoSrc = True Then
            LogResult(oNavSrc.PodmiotNazwa & " Rok obrotowy: " & oNavSrc.RokObrotowy.Symbol)
        Else
            LogResult(oRewSrc.PodmiotNazwa & " Rok obrotowy: " & oRewSrc.RokObrotowy.Symbol)
        End If
        LogResult(Wspolne_RALSAZA.NewLine(1) & "Podmiot docelowy:")
        If CzyNavireoDst = True Then
            LogResult(oNavDst.PodmiotNazwa & " Rok obrotowy: " & oNavDst.RokObrotowy.Symbol)
            ' Data is taken from the destination year, not the source year, because it is compared
            ' with source document dates to decide whether they fit before the new opening
            ' balance.
            Data = oNavDst.RokObrotowy.DataOd
        Else
            LogResult(oRewDst.PodmiotNazwa & " Rok obrotowy: " & oRewDst.RokObrotowy.Symbol)
            Data = oRewDst.RokObrotowy.DataOd
        End If
        LogResult(Wspolne_RALSAZA.NewLine(1) & "Zakres kont: " & KontoOd & " - " & KontoDo & Wspolne_RALSAZA.NewLine(1) & vbCrLf)
        LogProcent(0)
        ProgressBar.Visible = True
        ProgressBar.Value = 0
        Me.Refresh()
        Application.DoEvents()

        Try
            ' Both opening-balance objects are obtained before any work, so a failure on either
            ' side ends the run with False before anything is copied.
            bosrc = SferaBilansOtwarcia(oNavSrc, oRewSrc, CzyNavireoSrc)
            boDst = SferaBilansOtwarcia(oNavDst, oRewDst, CzyNavireoDst)
        Catch ex As Exception
            Wspolne_RALSAZA.blad("Błąd przygotowania BO do przeniesienia", ex)
            ' On early failure the buttons are restored, and the loop pumps messages every 500 ms
            ' until bgwLogResult_work drops, so the log finishes before returning.
            LogPrzyciski()
            While bgwLogResult_work
                System.Threading.Thread.Sleep(500)
                System.Windows.Forms.Application.DoEvents()
            End While
            ProgressBar.Visible = False
            Return False
        End Try
        ProgressBar.Visible = True
        ProgressBar.Value = 0
        MainStatusStrip.Refresh()
        Application.DoEvents()

        ' Positions are addressed 1-based from 1 to Liczba; with zero positions the loop body
        ' never runs, but the save and wait steps below still happen.
        LiczbaZapisow = bosrc.Pozycje.Liczba
        For i = 1 To LiczbaZapisow
            ' Cancellation is checked once per position, so the position in progress always
            ' finishes; the run then continues to the save after the loop.
            If (_cancelState.Przerwij) Then
                LogResult(vbCrLf & Wspolne_RALSAZA.NewLine(1) & "Przerwano" & Wspolne_RALSAZA.NewLine(1))
                Application.DoEvents()
                Exit For
            End If

            BOPosSrc = bosrc.Pozycje.Item(i)

            ' The account is in range if it lies BETWEEN the two bounds as strings under the
            ' destination database's collation, or starts with either bound. For example, with
            ' bounds 200 and 202, account 202-1-00015 sorts after 202 and fails BETWEEN, but it
            ' matches LIKE '202%' and is included.
            Warunek = "SELECT CASE WHEN " & Wspolne_RALSAZA.str2sqlQuot(BOPosSrc.Konto, False) & " BETWEEN " & Wspolne_RALSAZA.str2sqlQuot(KontoOd.Trim, False) & " AND " & Wspolne_RALSAZA.str2sqlQuot(KontoDo.Trim, False) & " OR " & Wspolne_RALSAZA.str2sqlQuot(BOPosSrc.Konto, False) & " LIKE " & Wspolne_RALSAZA.str2sqlQuot(KontoOd.Trim & "%", False) & " OR " & Wspolne_RALSAZA.str2sqlQuot(BOPosSrc.Konto, False) & " LIKE " & Wspolne_RALSAZA.str2sqlQuot(KontoDo.Trim & "%", False) & " THEN CAST (1 AS BIT) ELSE CAST (0 AS BIT) END as Wynik"
            KontoWZakresie = False
            ' A failed range query counts as out of range, so that position is silently skipped
            ' apart from the progress update.
            If sql_Select_Value(SqlConnDst, True, KontoWZakresie, Warunek, "Wynik", "Błąd sprawdzania czy konto w zakresie", Nothing, 1500, Nothing) = False Then KontoWZakresie = False
            If KontoWZakresie Then
                ' Currency accounts are logged with their currency amounts and the account
                ' currency, other accounts with the PLN amounts and the symbol PLN; these values
                ' are used only for the log line.
                If BOPosSrc.Walutowe Then
                    WalutaSymbol = BOPosSrc.WalutaKonta
                    KwotaWn = BOPosSrc.KwotaWnWaluta
                    KwotaMa = BOPosSrc.KwotaMaWaluta
                Else
                    WalutaSymbol = "PLN"
                    KwotaWn = BOPosSrc.KwotaWn
                    KwotaMa = BOPosSrc.KwotaMa
                End If

                LogResultRTF("<blue>" & BOPosSrc.Konto.ToString & "</blue>   " & BOPosSrc.Nazwa.ToString & "  <b>Ma:</b> " & KwotaMa.ToString("### ### ### ##0.00") & "  <b>Wn:</b>" & KwotaWn.ToString("### ### ### ##0.00") & " " & WalutaSymbol)
                Try
                    ' The source account-plan entry is loaded by number; b stays open until the
                    ' cleanup after this Try, and every Exit Try below jumps straight to that
                    ' cleanup.
                    b = SferaPKManager(oNavSrc, oRewSrc, CzyNavireoSrc).WczytajKonto(BOPosSrc.Konto)
                    KtoSrc = b.Numer

                    ' Non-settlement accounts go to the same account number in the destination,
                    ' which must exist and be a leaf (no analytic sub-accounts), because only leaf
                    ' accounts can carry a balance position.
                    If (Not BOPosSrc.Rozrachunkowe) Then
                        ' Konto zwykle, Walutowe, Niepodlegające Wycenie i Podlegające Wycenie
                        LogResult("   Konto zwykłe" & If(BOPosSrc.Walutowe, ", Walutowe", "") & If(BOPosSrc.PodlegaWycenie, ", Podlega wycenie", ""))
                        BOPosDst = Nothing
                        KontrahentIdDst = -1
                        If SferaPKManager(oNavDst, oRewDst, CzyNavireoDst).Istnieje(b.Numer) Then
                            If SferaPKManager(oNavDst, oRewDst, CzyNavireoDst).WczytajKonto(b.Numer).JestLisciem Then
                                ' An existing destination position is reused and overwritten
                                ' rather than duplicated, so running the copy twice sets the same
                                ' amounts again instead of adding them.
                                If boDst.Pozycje.Istnieje(b.Numer) Then
                                    BOPosDst = boDst.Pozycje.Wczytaj(b.Numer)
                                Else
                                    BOPosDst = boDst.Pozycje.Dodaj(b.Numer)
                                End If

                                ' For currency accounts the PLN amounts are always copied, but
                                ' currency amounts only when both positions use the same currency;
                                ' otherwise a warning is logged and the position keeps only PLN
                                ' values.
                                If BOPosSrc.Walutowe Then
                                    BOPosDst.KwotaMa = BOPosSrc.KwotaMa
                                    BOPosDst.KwotaWn = BOPosSrc.KwotaWn
                                    If BOPosSrc.WalutaKonta = BOPosDst.WalutaKonta Then
                                        BOPosDst.UstawKwoteMaWaluta(BOPosSrc.WalutaKonta, BOPosSrc.KwotaMaWaluta)
                                        BOPosDst.UstawKwoteWnWaluta(BOPosSrc.WalutaKonta, BOPosSrc.KwotaWnWaluta)

                                        If BOPosSrc.PodlegaWycenie AndAlso BOPosDst.PodlegaWycenie Then
                                            ' otworzyłem konto Podlegajopwe wycenie, skasowałem pozycje dostaw - powinny powstać ponownie jak przeniose BO konta 
                                            If BOPosDst.Dostawy.Liczba > 0 Then
                                                ' Existing deliveries are removed from the last
                                                ' index down to 1, so removing one does not shift
                                                ' the indices still to be visited.
                                                For idx As Integer = BOPosDst.Dostawy.Liczba To 1 Step -1
                                                    DirectCast(BOPosDst.Dostawy(idx), InsERT.BODostawa).Usun()
                                                Next
                                            End If

                                            ' Only deliveries with a non-null, non-zero amount are
                                            ' recreated, carrying over their sequence number,
                                            ' document, amount and rate.
                                            For idx As Integer = 1 To BOPosSrc.Dostawy.Liczba
                                                Dostawa = BOPosSrc.Dostawy(idx)
                                                If Not IsDBNull(Dostawa.Kwota) AndAlso Dostawa.Kwota <> 0 Then
                                                    With BOPosDst.Dostawy.Dodaj()
                                                        .NumerPorzadkowy = Dostawa.NumerPorzadkowy
                                                        .Dokument = Dostawa.Dokument
                                                        .Kwota = Dostawa.Kwota
                                                        .Kurs = Dostawa.Kurs
                                                    End With
                                                End If
                                            Next
                                        End If
                                    Else
                                        LogResultRTF(" <r><b>UWAGA !</b></r> Różne waluty konta nie przeniesiono zapisów walutowych")
                                    End If
                                Else
                                    BOPosDst.KwotaMa = BOPosSrc.KwotaMa
                                    BOPosDst.KwotaWn = BOPosSrc.KwotaWn
                                End If

                                LogResultRTF("   <b><g>OK</g></b> Przeniesione" & Wspolne_RALSAZA.NewLine(1))
                            Else
                                LogResultRTF(Wspolne_RALSAZA.NewLine(1) & "        <b><r>BŁĄD</r></b> konto w bazie docelowej posiada analityki. Wprowadzanie BO nie możliwe")
                            End If
                        Else
                            LogResultRTF(Wspolne_RALSAZA.NewLine(1) & "        <b><r>BŁĄD</r></b> BRAK KONTA w bazie docelowej. Wprowadzanie BO nie możliwe")
                        End If
                    Else
                        ' A settlement account must be a registry-backed account with a registry
                        ' id; the source table then gives the registry kind in kw_IdZrodla, which
                        ' drives the Select Case below.
                        If b.Kartotekowe AndAlso (Not IsDBNull(b.IdKartoteki)) Then
                            If sql_Select_Value(SqlConnSrc, True, KontrahentIdSrc, "SELECT kw_IdZrodla FROM dbo.pk_Kartoteka WHERE kw_id=" & b.IdKartoteki.ToString, "kw_IdZrodla", "Błąd sprawdzania kartoteki konta", Nothing, 1500, Nothing) Then
                                LogResult("   Konto rozrachunkowe. ")

                                ' KtoDst starts empty, so a branch that never assigns it leads to
                                ' the missing-account error further on rather than a wrong
                                ' account.
                                KtoDst = ""
                                Dim KontrahentDst As InsERT.Kontrahent = Nothing
                                Select Case KontrahentIdSrc
                                    Case 1, 2
                                        LogResult("Kartoteka " & If(KontrahentIdSrc = 1, "Dostawcy", "Odbiorcy"))
                                        kh_Src = SferaKhManager(oNavSrc, oRewSrc, CzyNavireoSrc).WczytajKontrahenta(b.IdElementuKartoteki)
                                        ' Both analytic numbers are captured while the source
                                        ' contractor is still open, because it is closed before
                                        ' they are used to build the destination account number.
                                        NumerDostawcy = kh_Src.AnalitykaDostawcy.ToString
                                        NumerOdbiorcy = kh_Src.AnalitykaOdbiorcy.ToString
                                        IdKtr = kh_Src.Identyfikator
                                        SymbolKontrahenta = kh_Src.Symbol
                                        IdKtr = -1
                                        ' wyszukiwanie kontrahenta 1 - po symbolu, 2-jesli nie ma to po NIPie, 3- jsli nie ma to po NIPie nawet jezeli zablokowany symbol
                                        If KhUzgodnijSymbol Then
                                            Warunek = "SELECT kh_id, kh_symbol FROM dbo.kh__Kontrahent WHERE kh_jednorazowy=0 AND kh_symbol=" & Wspolne_RALSAZA.str2sqlQuot(SymbolKontrahenta, False)
                                        Else
                                            Warunek = "SELECT A.adr_IdObiektu as kh_id, A.adr_Symbol as kh_Symbol, replace (replace (adr_NIP,' ',''),'-','') as NIP FROM dbo.adr__Ewid A LEFT JOIN dbo.kh__kontrahent K ON A.adr_IdObiektu=K.kh_id WHERE kh_Jednorazowy=0 AND kh_zablokowany=0 AND adr_TypAdresu=1 AND replace (replace (adr_NIP,' ',''),'-','')=" & Wspolne_RALSAZA.str2sqlQuot(kh_Src.NIP.ToString.Replace(" ", "").Replace("-", ""), False)
                                        End If

                                        ' A candidate counts only when the query succeeds with a
                                        ' positive id and the destination contractor manager
                                        ' confirms that id exists.
                                        If sql_Select_Value(SqlConnDst, True, IdKtr, Warunek, "kh_id", "Błąd sprawdzania kontrahenta", Nothing, 1500, Nothing) AndAlso IdKtr > 0 Then
                                            If SferaKhManager(oNavDst, oRewDst, CzyNavireoDst).Istnieje(IdKtr) Then
                                                KontrahentDst = SferaKhManager(oNavDst, oRewDst, CzyNavireoDst).WczytajKontrahenta(IdKtr)
                                                ' When the NIPs differ after normalisation, the user
                                                ' decides whether the two contractors are the same;
                                                ' answering No closes the loaded one and resets
                                                ' IdKtr to -1 so the NIP fallback below runs.
                                                If StrComp(kh_Src.NIP.ToString.Replace(" ", "").Replace("-", ""), KontrahentDst.NIP.ToString.Replace(" ", "").Replace("-", "")) <> 0 Then
                                                    If MsgBox(("W bazie żródłowej kontrahent: " + kh_Src.Nazwa + " (" + SymbolKontrahenta + ") NIP: " + kh_Src.NIP.ToString + NewLine(1)) + ("W baze docelowej kontrahent : " + KontrahentDst.Nazwa + " (" + KontrahentDst.Symbol + ") NIP: " + KontrahentDst.NIP.ToString) + NewLine(1) & vbCrLf & "Czy to ten sam kontrahent bo są różne NIPy te same symbole ??", MsgBoxStyle.YesNo, "Pytanie") = Microsoft.VisualBasic.MsgBoxResult.No Then
                                                        KontrahentDst.Zamknij()
                                                        KontrahentDst = Nothing
                                                        IdKtr = -1
                                                    End If
                                                End If
                                            End If
                                        End If

                                        ' The NIP fallback runs only when no contractor is chosen
                                        ' yet and the source NIP is not empty after removing
                                        ' spaces and hyphens.
                                        If (IdKtr = -1) AndAlso kh_Src.NIP.ToString.Replace(" ", "").Replace("-", "").Length > 0 Then
                                            Warunek = "SELECT A.adr_IdObiektu as kh_id, replace (replace (adr_NIP,' ',''),'-','') as NIP FROM dbo.adr__Ewid A LEFT JOIN dbo.kh__kontrahent K ON A.adr_IdObiektu=K.kh_id WHERE kh_Jednorazowy=0 AND kh_zablokowany=0 AND adr_TypAdresu=1 AND replace (replace (adr_NIP,' ',''),'-','')="
                                            If sql_Select_Value(SqlConnDst, True, IdKtr, Warunek & Wspolne_RALSAZA.str2sqlQuot(kh_Src.NIP.ToString.Replace(" ", "").Replace("-", ""), False), "kh_id", "Błąd sprawdzania NIPu", Nothing, 1500, Nothing) = False OrElse IdKtr = -1 Then
                                                ' The retry drops the blocked filter by rewriting
                                                ' its text: kh_zablokowany=0 becomes 0=0, which is
                                                ' always true, so blocked contractors with that NIP
                                                ' are accepted as well.
                                                If sql_Select_Value(SqlConnDst, True, IdKtr, Warunek.Replace("kh_zablokowany=", "0=") & Wspolne_RALSAZA.str2sqlQuot(kh_Src.NIP.ToString.Replace(" ", "").Replace("-", ""), False), "kh_id", "Błąd sprawdzania NIPu", Nothing, 1500, Nothing) = False Then
                                                    IdKtr = -1
                                                End If
                                            End If

                                            If IdKtr > 0 Then
                                                If SferaKhManager(oNavDst, oRewDst, CzyNavireoDst).Istnieje(IdKtr) Then
                                                    KontrahentDst = SferaKhManager(oNavDst, oRewDst, CzyNavireoDst).WczytajKontrahenta(IdKtr)
                                                End If
                                            End If
                                        End If

                                        ' Adding a missing contractor requires the
                                        ' ch_bo_KontrahentBrak option and an explicit Yes, with No
                                        ' as the default button. A negative id from
                                        ' KopiowanieKontrahenta means the copy failed; the new
                                        ' contractor object is then closed and dropped.
                                        If (KontrahentDst Is Nothing) AndAlso (Not kh_Src Is Nothing) Then
                                            If ch_bo_KontrahentBrak.Checked Then
                                                If MsgBox(("Nie udało się znaleźć w bazie docelowej kontrahenta: " + kh_Src.Nazwa + "(" + kh_Src.Symbol + ")" + NewLine(1)) + NewLine(1) + ("Czy chcesz go dodać do nowej bazy (" + cmb_bo_RewDst.Text.Trim + ") ?"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "Pytanie") = Microsoft.VisualBasic.MsgBoxResult.Yes Then
                                                    LogResult(NewLine(1) + "  Dodaję kontrahenta: " + kh_Src.Nazwa + " (" + kh_Src.Symbol + ")" + NewLine(1))
                                                    KontrahentDst = SferaKhManager(oNavDst, oRewDst, CzyNavireoDst).DodajKontrahenta()
                                                    IdKtr = KopiowanieKontrahenta(kh_Src, KontrahentDst, SqlConnSrc, SqlConnDst)
                                                    If IdKtr < 0 Then
                                                        Try
                                                            KontrahentDst.Zamknij()
                                                            KontrahentDst = Nothing
                                                        Catch ex As Exception
                                                        End Try
                                                    End If
                                                End If
                                            End If
                                        End If

                                        Try
                                            ' The source contractor is no longer needed once its
                                            ' symbol, NIP and analytics have been used, so it is
                                            ' closed here and any error on closing is ignored.
                                            If Not (kh_Src Is Nothing) Then kh_Src.Zamknij()
                                        Catch ex As Exception

                                        End Try

                                        If KontrahentDst Is Nothing Then
                                            LogResultRTF(Wspolne_RALSAZA.NewLine(1) & "        <b><r>BŁĄD</b></r> " & KtoSrc & " Nazwa: " & b.Nazwa & " NIE ZNALEZIONO FIRMY W DOCELOWYM REWIZORZE. BO DLA TEGO KONTA NIE PRZENIESIONE")
                                            ' Exit Try leaves the whole per-account Try, so no
                                            ' destination position is created for this account and
                                            ' control goes to closing b.
                                            Exit Try ' i tak się strasznie rozrosło to podziała
                                        Else
                                            ' An inactive destination contractor is reactivated
                                            ' and saved first, because it is then used for a
                                            ' balance position; PowielNIPBezUI and
                                            ' PowielPESELBezUI are set to True before every Zapisz
                                            ' in this block.
                                            If Not KontrahentDst.Aktywny Then
                                                KontrahentDst.Aktywny = True
                                                KontrahentDst.PowielNIPBezUI = True
                                                KontrahentDst.PowielPESELBezUI = True
                                                KontrahentDst.Zapisz()
                                            End If
                                            KontrahentDst.PowielNIPBezUI = True
                                            KontrahentDst.PowielPESELBezUI = True

                                            ' For the supplier registry, a destination contractor
                                            ' typed only as customer is widened to
                                            ' supplier-and-customer. It gets an analytic assigned
                                            ' if its supplier analytic is missing, so a supplier
                                            ' account number can be built for it.
                                            If (KontrahentIdSrc = 1) Then
                                                If (KontrahentDst.Typ = InsERT.KontrahentTypEnum.gtaKontrahentTypOdbiorca) Then
                                                    KontrahentDst.Typ = InsERT.KontrahentTypEnum.gtaKontrahentTypDostOdb
                                                    KontrahentDst.PowielNIPBezUI = True
                                                    KontrahentDst.PowielPESELBezUI = True
                                                    KontrahentDst.Zapisz()
                                                End If
                                                If IsDBNull(KontrahentDst.AnalitykaDostawcy) OrElse String.IsNullOrEmpty(KontrahentDst.AnalitykaDostawcy.ToString) Then
                                                    KontrahentDst.AnalitykaNadaj()
                                                    KontrahentDst.Zapisz()
                                                End If
                                                If (Not IsDBNull(KontrahentDst.AnalitykaDostawcy) AndAlso Not String.IsNullOrEmpty(KontrahentDst.AnalitykaDostawcy.ToString)) Then
                                                    ' The destination account number is the source
                                                    ' number with the last occurrence of the source
                                                    ' supplier analytic replaced by the destination one.
                                                    ' For example, "202-1-00015" with source analytic
                                                    ' "00015" and destination "00042" gives
                                                    ' "202-1-00042". If the analytic is still empty,
                                                    ' KtoDst stays "" and the account is reported as
                                                    ' missing below.
                                                    KtoDst = ZamienOstatnie(b.Numer, NumerDostawcy, KontrahentDst.AnalitykaDostawcy.ToString)
                                                End If
                                            End If

                                            ' The customer registry mirrors the supplier branch: a
                                            ' supplier-only contractor is widened to both types, a
                                            ' missing customer analytic is assigned, and the
                                            ' customer analytic replaces the source one in the
                                            ' account number.
                                            If KontrahentIdSrc = 2 Then
                                                If (KontrahentDst.Typ = InsERT.KontrahentTypEnum.gtaKontrahentTypDostawca) Then
                                                    KontrahentDst.PowielNIPBezUI = True
                                                    KontrahentDst.PowielPESELBezUI = True
                                                    KontrahentDst.Typ = InsERT.KontrahentTypEnum.gtaKontrahentTypDostOdb
                                                    KontrahentDst.Zapisz()
                                                End If
                                                If IsDBNull(KontrahentDst.AnalitykaOdbiorcy) OrElse String.IsNullOrEmpty(KontrahentDst.AnalitykaOdbiorcy.ToString) Then
                                                    KontrahentDst.AnalitykaNadaj()
                                                    KontrahentDst.Zapisz()
                                                End If
                                                If (Not IsDBNull(KontrahentDst.AnalitykaOdbiorcy) AndAlso Not String.IsNullOrEmpty(KontrahentDst.AnalitykaOdbiorcy.ToString)) Then
                                                    KtoDst = ZamienOstatnie(b.Numer, NumerOdbiorcy, KontrahentDst.AnalitykaOdbiorcy.ToString)
                                                End If
                                            End If
                                        End If

                                        Try
                                            If Not KontrahentDst Is Nothing Then KontrahentDst.Zamknij()
                                        Catch ex As Exception

                                        End Try
                                    ' Employee, partner, tax office, ZUS and other-institution
                                    ' registries keep the source account number unchanged, so the
                                    ' same account must already exist in the destination plan.
                                    Case 3
                                        LogResult("Kartoteka Pracownicy")
                                        KtoDst = b.Numer
                                    Case 4
                                        LogResult("Kartoteka Wspólnicy")
                                        KtoDst = b.Numer
                                    Case 5
                                        LogResult("Kartoteka Urzędy Skarbowe")
                                        KtoDst = b.Numer
                                    Case 6
                                        LogResult("Kartoteka ZUS")
                                        KtoDst = b.Numer
                                    Case 9
                                        LogResult("Kartoteka Inne Instytucje")
                                        KtoDst = b.Numer
                                    ' For an unknown registry kind KtoDst stays empty, which ends
                                    ' with the missing-account error below.
                                    Case Else
                                        LogResult("Nieznana kartoteka IdKartoteki źródłowej: " & KontrahentIdSrc.ToString)
                                End Select
                                LogResult(Wspolne_RALSAZA.NewLine(1))
                                If PodmienKonta Then
                                    ' String.Replace swaps every occurrence, not just a prefix;
                                    ' for example, with KontoStare 202 and KontoNowe 203,
                                    ' 202-1-00042 becomes 203-1-00042.
                                    KtoDst = KtoDst.Replace(KontoStare, KontoNowe)
                                    LogResult("  Podmiana konta docelowego, nowe: " & KtoDst & Wspolne_RALSAZA.NewLine(1))
                                End If

                                Dim BORachDest As InsERT.Konto = Nothing
                                Try
                                    ' The destination account is loaded only when KtoDst is
                                    ' non-empty and exists; a load error is logged and treated the
                                    ' same as a missing account.
                                    If KtoDst.Trim.Length > 0 AndAlso SferaPKManager(oNavDst, oRewDst, CzyNavireoDst).Istnieje(KtoDst) Then BORachDest = SferaPKManager(oNavDst, oRewDst, CzyNavireoDst).WczytajKonto(KtoDst)
                                Catch ex As Exception
                                    blad("   Bład wczytania konta w podmiocie docelowym. Konto źródłowe: " & b.Numer & " Konto docelowe: " & KtoDst, ex, Nothing, Nothing)
                                    BORachDest = Nothing
                                End Try

                                If Not (BORachDest Is Nothing) Then
                                    czyKasowaniePozycjiOK = True
                                    ZostawiacOstatniaPozycje = False
                                    ' An existing destination position is either cleared of its
                                    ' settlements or kept as is; a new position is created only
                                    ' when none exists for KtoDst.
                                    If boDst.Pozycje.Istnieje(KtoDst) Then
                                        BOPosDst = boDst.Pozycje.Wczytaj(KtoDst)
                                        If KasujStareRozrachunki Then
                                            LogResult("   Konto istnieje w BO docelowym. Usuwam rozrachunki " & Wspolne_RALSAZA.NewLine(1))

                                            ' Settlement documents are visited from the last to
                                            ' the first on each side, so deleting one does not
                                            ' shift the remaining indices. Documents whose source
                                            ' is not the opening balance are detached from the
                                            ' position before deletion.
                                            For idx As Integer = BOPosDst(InsERT.DekretStronaKontaEnum.gtaStronaMa).Liczba To 1 Step -1
                                                Try
                                                    FinDok = DirectCast(BOPosDst(InsERT.DekretStronaKontaEnum.gtaStronaMa)(idx), InsERT.FinDokument)
                                                    If FinDok.ZrodloRozrachunku <> InsERT.DokFinZrodloEnum.gtaDokFinZrodloBO Then BOPosDst(InsERT.DekretStronaKontaEnum.gtaStronaMa).Odlacz(FinDok.Identyfikator)
                                                    FinDok.Usun(False)
                                                Catch ex As Exception
                                                    ' Any single failed deletion marks the clearing as
                                                    ' failed, which stops new settlements from being
                                                    ' added on top of a partly cleared position.
                                                    czyKasowaniePozycjiOK = False
                                                End Try
                                            Next
                                            For idx As Integer = BOPosDst(InsERT.DekretStronaKontaEnum.gtaStronaWn).Liczba To 1 Step -1
                                                Try
                                                    FinDok = DirectCast(BOPosDst(InsERT.DekretStronaKontaEnum.gtaStronaWn)(idx), InsERT.FinDokument)
                                                    If FinDok.ZrodloRozrachunku <> InsERT.DokFinZrodloEnum.gtaDokFinZrodloBO Then BOPosDst(InsERT.DekretStronaKontaEnum.gtaStronaWn).Odlacz(FinDok.Identyfikator)
                                                    FinDok.Usun(False)
                                                Catch ex As Exception
                                                    czyKasowaniePozycjiOK = False
                                                End Try
                                            Next

                                            If (czyKasowaniePozycjiOK = False) Then
                                                LogResultRTF(Wspolne_RALSAZA.NewLine(1) & "        <b><r>BŁĄD</b></r> KASOWANIA STARYCH ROZRACHUNKÓW !!!!" & NewLine(1))
                                            End If
                                        Else
                                            ' Kept settlements stay on the position, and the
                                            ' source settlements below are still added to it; the
                                            ' final amount comparison is then skipped because the
                                            ' totals would include the kept documents.
                                            LogResult("   Konto istnieje w BO docelowym. Rozrachunki zastane pozostawione " & Wspolne_RALSAZA.NewLine(1))
                                            ZostawiacOstatniaPozycje = True
                                        End If
                                    Else
                                        BOPosDst = boDst.Pozycje.Dodaj(KtoDst)
                                    End If

                                    If czyKasowaniePozycjiOK Then
                                        FinDok = Nothing
                                        ' The query selects status-5 settlement links of the
                                        ' source year on this account. The side is 2 (Ma) when the
                                        ' posting has no Wn amount and 1 (Wn) otherwise, and
                                        ' WartoscBilansowa is the amount the database function
                                        ' gives for the settlement on the balance day.
                                        Warunek = "SELECT P.dko_Konto, P.dko_Id, strona = CASE WHEN P.dko_KwotaWn IS NULL THEN 2 ELSE 1 END, WartoscBilansowa = dbo.fnFinanse_WartoscRozNaDzienBilansowy(nzf_Id, " & IdRokSrc.ToString & "), D.nzd_Pomniejsza, N.* FROM nz__Finanse N INNER JOIN nz_RozDekret D ON N.nzf_Id = D.nzd_IdRozrachunku INNER JOIN dkr_Pozycja P ON D.nzd_IdDekretu = P.dko_Id "
                                        Warunek = Warunek & " WHERE dko_IdRoku = " & IdRokSrc.ToString & " AND nzd_IdRoku = " & IdRokSrc.ToString & " AND nzd_Status = 5 And dko_Konto=" & Wspolne_RALSAZA.str2sqlQuot(KtoSrc, False)
                                        If sql_Select(SqlConnSrc, True, Dt, Warunek, "Bład odczytu rozrachunków BO dla konta: " & KtoSrc, Nothing, 1500, Nothing) Then
                                            For Each Row As DataRow In Dt.Rows
                                                NumerPelny = ""
                                                WalutaSymbol = "PLN"
                                                TypRozrachunku = InsERT.DokFinTypEnum.gtaDokFinTypNal
                                                Status = -1
                                                Transakcja = ""
                                                KorektaDoRozrachunek = False
                                                ' Wartosc defaults to -1, so a row without a balance
                                                ' value is skipped by the positive check below; the
                                                ' rate defaults to 1, and 1900-01-01 marks a missing
                                                ' date.
                                                Dim Wartosc As Decimal = -1
                                                Dim WartoscWaluta As Decimal = 1
                                                Dim Strona As Integer
                                                Dim TypDokumentu As InsERT.DokFinTypEnum
                                                DataSrc = New Date(1900, 1, 1)
                                                TerminPlatnosci = New Date(1900, 1, 1)

                                                If Not IsDBNull(Row("nzf_NumerPelny")) Then NumerPelny = Row("nzf_NumerPelny").ToString
                                                If Not IsDBNull(Row("nzf_IdWaluty")) Then WalutaSymbol = Row("nzf_IdWaluty").ToString
                                                If Not IsDBNull(Row("nzf_Kurs")) Then WartoscWaluta = CDec(Row("nzf_Kurs"))
                                                If Not IsDBNull(Row("nzf_NumerPelny")) Then NumerPelny = Row("nzf_NumerPelny").ToString
                                                If Not IsDBNull(Row("nzf_Transakcja")) Then Transakcja = Row("nzf_Transakcja").ToString
                                                If Not IsDBNull(Row("strona")) Then Strona = CInt(Row("strona"))
                                                If Not IsDBNull(Row("WartoscBilansowa")) Then Wartosc = CDec(Row("WartoscBilansowa"))
                                                If Not IsDBNull(Row("nzf_VATPozostaloWaluta")) Then Dim VatPozostaloWaluta = CDec(Row("nzf_VATPozostaloWaluta"))
                                                If Not IsDBNull(Row("nzd_Pomniejsza")) Then Dim Pomniejsza = CBool(Row("nzd_Pomniejsza"))
                                                If Not IsDBNull(Row("nzf_Korekta")) Then KorektaDoRozrachunek = CBool(Row("nzf_Korekta"))
                                                If Not IsDBNull(Row("nzf_MetodaKasowa")) Then Dim MetodaKasowa = CBool(Row("nzf_MetodaKasowa"))

                                                If Not IsDBNull(Row("nzf_Data")) Then DataSrc = CDate(Row("nzf_Data"))
                                                If Not IsDBNull(Row("nzf_TerminPlatnosci")) Then TerminPlatnosci = CDate(Row("nzf_TerminPlatnosci"))
                                                If Not IsDBNull(Row("nzf_Typ")) Then TypDokumentu = CInt(Row("nzf_Typ"))
                                                ' The numeric nzf_Typ is taken as the document type
                                                ' enum, and it decides which kind of destination
                                                ' document is created.
                                                TypRozrachunku = TypDokumentu

                                                Dim Strona2 As DekretStronaKontaEnum = InsERT.DekretStronaKontaEnum.gtaStronaWn
                                                If Strona = 2 Then Strona2 = InsERT.DekretStronaKontaEnum.gtaStronaMa

                                                ' Only settlements with a positive remaining value
                                                ' are recreated. Zero, negative or missing values,
                                                ' including the -1 default, are logged as skipped
                                                ' with the original amount.
                                                If Wartosc > 0 Then
                                                    czyZapisRozrachunku = False
                                                    ' Cash and bank receipts and receivable payments
                                                    ' become receivable payments, cash and bank payouts
                                                    ' and liability payments become liability payments,
                                                    ' receivables and liabilities keep their type, and
                                                    ' exchange differences keep their sign; any other
                                                    ' type writes nothing and logs nothing.
                                                    Select Case TypRozrachunku
                                                        Case InsERT.DokFinTypEnum.gtaDokFinTypKP, InsERT.DokFinTypEnum.gtaDokFinTypBP, InsERT.DokFinTypEnum.gtaDokFinTypSplNal
                                                            FinDok = BOPosDst(Strona2).DodajSplate(InsERT.DokFinTypEnum.gtaDokFinTypSplNal)
                                                            czyZapisRozrachunku = True
                                                        Case InsERT.DokFinTypEnum.gtaDokFinTypKW, InsERT.DokFinTypEnum.gtaDokFinTypBW, InsERT.DokFinTypEnum.gtaDokFinTypSplZob
                                                            FinDok = BOPosDst(Strona2).DodajSplate(InsERT.DokFinTypEnum.gtaDokFinTypSplZob)
                                                            czyZapisRozrachunku = True
                                                        Case InsERT.DokFinTypEnum.gtaDokFinTypNal
                                                            FinDok = BOPosDst(Strona2).DodajRozrachunek(InsERT.DokFinTypEnum.gtaDokFinTypNal)
                                                            czyZapisRozrachunku = True
                                                        Case InsERT.DokFinTypEnum.gtaDokFinTypZob
                                                            FinDok = BOPosDst(Strona2).DodajRozrachunek(InsERT.DokFinTypEnum.gtaDokFinTypZob)
                                                            czyZapisRozrachunku = True
                                                        Case InsERT.DokFinTypEnum.gtaDokFinTypRozKursDodat
                                                            FinDok = BOPosDst(Strona2).DodajRozniceKursowa(InsERT.DokFinTypEnum.gtaDokFinTypRozKursDodat)
                                                            czyZapisRozrachunku = True
                                                        Case InsERT.DokFinTypEnum.gtaDokFinTypRozKursUjemn
                                                            FinDok = BOPosDst(Strona2).DodajRozniceKursowa(InsERT.DokFinTypEnum.gtaDokFinTypRozKursUjemn)
                                                            czyZapisRozrachunku = True
                                                        Case Else
                                                            czyZapisRozrachunku = False
                                                    End Select
                                                    If czyZapisRozrachunku Then
                                                        FinDok.NumerPelny = NumerPelny
                                                        ' A source document dated on or after the start of
                                                        ' the destination year cannot precede the opening
                                                        ' balance, so the new document keeps the date it was
                                                        ' created with and the error names that date;
                                                        ' earlier dates are copied unchanged.
                                                        If DataSrc >= Data Then ' Src-> Data z rewizora żródłowego !!! DataSrc->data dokumentu a Data: data BO nowego
                                                            LogResultRTF(Wspolne_RALSAZA.NewLine(1) & "        <b><r>BŁĄD</r></b>: Dla rozrachunku " & NumerPelny & " data jest późniejsza niż data BO. Przyjęto datę: " & Wspolne_RALSAZA.dt2str(FinDok.Data, Wspolne_RALSAZA.Daty2StrEnum.Dt2StrPolska) & NewLine(1))
                                                        Else
                                                            FinDok.Data = DataSrc
                                                        End If

                                                        If TypRozrachunku = InsERT.DokFinTypEnum.gtaDokFinTypNal Or TypRozrachunku = InsERT.DokFinTypEnum.gtaDokFinTypZob Then
                                                            ' Ważność do
                                                            If TerminPlatnosci > #1/1/1910# Then FinDok.TerminPlatnosci = TerminPlatnosci
                                                        End If

                                                        ' The correction flag is carried over only for
                                                        ' receivables and liabilities, matching the types
                                                        ' that also receive a payment due date above.
                                                        If TypRozrachunku = InsERT.DokFinTypEnum.gtaDokFinTypNal Or TypRozrachunku = InsERT.DokFinTypEnum.gtaDokFinTypZob Then
                                                            If KorektaDoRozrachunek Then FinDok.Korekta = True
                                                        End If

                                                        FinDok.Transakcja = Transakcja
                                                        ' The remaining balance-day value, not the original
                                                        ' amount, becomes the initial currency value,
                                                        ' together with the source currency symbol and rate.
                                                        FinDok.WartoscPoczatkowaWaluta = Wartosc
                                                        FinDok.Waluta = WalutaSymbol
                                                        FinDok.WalutaKurs = WartoscWaluta
                                                    End If
                                                Else
                                                    LogResultRTF(Wspolne_RALSAZA.NewLine(1) & "        <b><r>Uwaga: </r></b>Pominięto rozrachunek o wartości 0. " & NumerPelny & " " & Transakcja & " Wartość początkowa: " & Row("nzf_WartoscPierwotnaWaluta").ToString & " " & WalutaSymbol & " Pozostało: " & Wartosc.ToString & " PLN" & Wspolne_RALSAZA.NewLine(1))
                                                End If
                                            Next
                                        Else
                                            LogResultRTF(Wspolne_RALSAZA.NewLine(1) & "        <b><r>BŁĄD</r></b> odczytu rozrachunków BO dla konta: " & KtoSrc & Wspolne_RALSAZA.NewLine(1))
                                        End If
                                    End If

                                    Try
                                        ' Closing the destination account ends its use for this
                                        ' position; errors on closing are ignored so the
                                        ' position's result is still reported.
                                        BORachDest.Zamknij()
                                        KontrahentDst = Nothing
                                    Catch ex As Exception

                                    End Try

                                    ' With kept settlements the amounts would not match the source
                                    ' by design, so Exit Try skips the comparison and goes
                                    ' straight to closing b.
                                    If ZostawiacOstatniaPozycje Then
                                        Exit Try ' tyle że nie obslużone
                                    End If

                                    ' The PLN Ma and Wn totals of the destination position, as
                                    ' they stand after the settlements were added, must equal the
                                    ' source ones; any difference is logged with both sides but
                                    ' the position is kept.
                                    If BOPosDst.KwotaMa = BOPosSrc.KwotaMa And BOPosDst.KwotaWn = BOPosSrc.KwotaWn Then
                                        LogResultRTF("   <b><g>OK</g></b> Konto Źródłowe: " & BOPosSrc.Konto & " Docelowe: " & BOPosDst.Konto & Wspolne_RALSAZA.NewLine(1))
                                    Else
                                        LogResultRTF(Wspolne_RALSAZA.NewLine(1) & "        <b><r>BŁĄD</r></w> KWOT Konto Źródłowe: " & BOPosSrc.Konto & " Kwota Ma: " & BOPosSrc.KwotaMa.ToString & " Wn: " & BOPosSrc.KwotaWn.ToString & "    Konto Docelowe: " & BOPosDst.Konto & " Kwota Ma: " & BOPosDst.KwotaMa.ToString & " Wn: " & BOPosDst.KwotaWn.ToString & Wspolne_RALSAZA.NewLine(1))
                                    End If
                                Else
                                    LogResultRTF(Wspolne_RALSAZA.NewLine(1) & "        <b><r>BŁĄD</r></b> BRAK KONTA w bazie docelowej. Wprowadzanie BO nie możliwe. Konto: " & KtoDst & Wspolne_RALSAZA.NewLine(1))
                                End If

                            End If
                        Else
                            ' This branch covers settlement accounts that are not registry-backed
                            ' or have a null registry id; no balance is written for them.
                            LogResultRTF(Wspolne_RALSAZA.NewLine(1) & "        <b><r>BŁĄD</r></b> Konto nie jest kartotekowe lub inny błąd. Wprowadzanie BO nie możliwe. Konto: " & b.Numer & " (" & b.Nazwa.ToString & ")" & Wspolne_RALSAZA.NewLine(1))

                        End If
                    End If
                Catch ex As Exception
                    blad("Bład kopiowania BO", ex, Nothing, Nothing)
                    LogResultRTF(Wspolne_RALSAZA.NewLine(1) & "        <b><r>BŁĄD</r></b> Kopiowania konta. Opis błędu: " & ex.Message & Wspolne_RALSAZA.NewLine(1))
                End Try

                Try
                    If Not (b Is Nothing) Then b.Zamknij()
                Catch ex As Exception
                End Try
            End If

            ' The percentage is truncated, for example i = 3 of 7 positions gives Int(42.857) =
            ' 42; the screen is refreshed only when the value is a multiple of 5, which limits
            ' message pumping.
            Dim Poz As Integer = Int(i / LiczbaZapisow * 100)
            If Poz > 100 Then Poz = 100
            ProgressBar.Value = Poz
            LogProcent(Poz)
            If Poz Mod 5 = 0 Then
                MainStatusStrip.Refresh()
                Application.DoEvents()
            End If
        Next

        ' Progress is forced to 100 even after cancellation, and the destination balance is saved
        ' once with whatever positions were set up before the loop ended.
        ProgressBar.Value = 100
        LogProcent(100)
        MainStatusStrip.Refresh()
        Application.DoEvents()

        Try
            ' A save error is shown and logged but does not change the result, so the function
            ' still returns True.
            boDst.Zapisz()
        Catch ex As Exception
            blad("Bład zapisu BO: ", ex, Nothing, Nothing)
            LogResult("Bład zapisu do bazy danych BO: " & ex.Message & Wspolne_RALSAZA.NewLine(1))
        End Try

        LogResult(vbCrLf & "Zakończono.")
        LogPrzyciski()
        Dim p1 As Integer = 0
        ' Waits for the log worker to finish, sleeping 500 ms per pass and pumping messages every
        ' fourth pass, that is about every 2 seconds.
        While bgwLogResult_work = True
            Thread.Sleep(500)
            p1 += 1
            If p1 = 4 Then
                Application.DoEvents()
                p1 = 0
            End If
        End While

        ProgressBar.Visible = False
        ' Returns True unless the opening balances cannot be read; per-account errors appear only
        ' in the log.
        PrzeniesBOdoBO = True
    End Function
End Class
