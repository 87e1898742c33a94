' Copies a source entity's opening balance into the destination entity as one journal entry, and
' can then settle the resulting settlement entries against existing documents. PrzeniesBOPK starts
' the background log worker and creates the destination entry. It then walks each opening-balance
' position whose account is in the KontoOd-KontoDo range. A plain account is posted to the
' destination account with the same number. A counterparty account is mapped to a destination
' counterparty found by symbol or NIP, or newly created, and its number segment is swapped through
' ZamienOstatnie. After the loop it adds a balancing position, saves and reloads the entry to fill
' due dates, and pairs the settlements collected in the StrRozrachRozl arrays.
Imports VB = Microsoft.VisualBasic

Partial Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False only when the entry or the source opening balance cannot be prepared. Errors
    ''' on single positions, on saving or on settlement are written to the log and still end with
    ''' True. iPrzeniesStornujac picks the posting mode throughout. With 0 each balance stays on its
    ''' own side, with 1 it goes to the opposite side, and with any other value (2 in the later
    ''' checks) it stays on its own side with a negated amount. KontoStare and KontoNowe are read
    ''' only when PodmienKonta is set.
    ''' </summary>
    Private Function PrzeniesBOPK(ByRef SqlConnSrc As SqlClient.SqlConnection,
                                  ByRef SqlConnDst As SqlClient.SqlConnection,
                                  ByRef oRewSrc As InsERT.Rewizor,
                                  ByRef oRewDst As InsERT.Rewizor,
                                  ByVal oNavSrc As InsERT.Navireo,
                                  ByVal oNavDst As InsERT.Navireo,
                                  ByVal CzyNavireoSrc As Boolean,
                                  ByVal CzyNavireoDst As Boolean,
                                  ByVal KontoOd As String,
                                  ByVal KontoDo As String,
                                  ByVal KontoPrzeciwstawne As String,
                                  ByVal IdRokSrc As Integer,
                                  ByVal IdRokDst As Integer,
                                  ByVal RejestrId As Integer,
                                  ByVal RejestrNazwa As String,
                                  ByVal DtDekret As Date,
                                  ByVal KhUzgodnijSymbol As Boolean,
                                  ByVal iPrzeniesStornujac As Integer,
                                  ByVal PodmienKonta As Boolean,
                                  Optional ByVal KontoStare As String = "",
                                  Optional ByVal KontoNowe As String = "",
                                  Optional ByVal GTWersjaPP As Boolean = False) As Boolean
        ' KolumnyDst is not read anywhere below; the names it lists match no column used in this
        ' method.
        Dim KolumnyDst() As String = {"KontoOO", "KontoSC", "Nazwa", "Opis"}
        Dim KwotaWn As Decimal
        Dim KwotaMa As Decimal
        Dim Suma As Decimal
        Dim SumaDekretu As Decimal
        Dim dkrDst As InsERT.Dekret
        Dim dkrPozDst As InsERT.DkrPozycja
        Dim boSrc As InsERT.BilansOtwarcia
        Dim kOO As InsERT.Konto
        Dim kDst As InsERT.Konto
        Dim boPoz As InsERT.BOPozycja
        Dim StrNumer As String
        Dim StrKontoOO As String
        Dim StrKontoSC As String
        Dim StrKontoDst As String
        Dim StrWalutaKonta As String
        Dim ktno As Integer
        Dim ktns As Integer
        Dim Kontrahent As Integer
        Dim LiczZapisow As Integer
        Dim ProcentOstatni As Integer
        Dim Procent As Integer
        Dim CzyWalutowe As Boolean
        Dim CzyPierwszeWejscie As Boolean
        Dim boDost As InsERT.BODostawa
        Dim KhSrc As InsERT.Kontrahent
        Dim KhDst As InsERT.Kontrahent
        ' Both arrays start empty and are passed only to PrzeniesRozrachunkiPK. If nothing is
        ' added to them, Length - 1 is -1 and the due-date and settlement loops after saving do
        ' not run at all.
        Dim StrRozrachRozl() As StrRozrachRozl = New StrRozrachRozl() {}
        Dim StrRozrachRozlDst() As StrRozrachRozl = New StrRozrachRozl() {}
        Dim dkrId As Integer
        Dim PrzerwijZapisDek As Boolean
        Dim sql As String
        Dim fNav As InsERT.FinDokument
        Dim fGT As InsERT.FinDokument
        Dim RodzajKontrahenta As Integer ' ustalany obszar kartotekowy
        Dim SymbolKh As String
        Dim StrWaluta As String
        Dim KursPK_BO As Decimal

        ' Set by any warning or failed position. It only decides whether the final "check the log"
        ' warning is printed.
        Dim CzyUwagiBledyPrzeniesienia As Boolean = False
        ' Set only when saving the entry throws, and then it blocks automatic settlement.
        Dim CzyBladZapisu As Boolean = False

        ' _cancelState is cleared before the worker starts so that the wait below does not pass on
        ' the state of an earlier run. The loop has no timeout and does not pump messages, so it
        ' returns only once _cancelState is assigned and reports InitOK.
        _cancelState = Nothing
        bgwLogResult = New System.ComponentModel.BackgroundWorker With {.WorkerSupportsCancellation = True}
        bgwLogResult_work = True
        bgwLogResult.RunWorkerAsync(True)
        While _cancelState Is Nothing OrElse Not _cancelState.InitOK
            System.Threading.Thread.Sleep(100)
        End While

        ' The header records both entities and their fiscal years. CzyNavireoSrc and CzyNavireoDst
        ' choose which of the two API objects supplies the name.
        LogResult("Log przenoszenia BO jako PK do nowego podmiotu" &
                  Wspolne_RALSAZA.NewLine(1) & "Podmiot źródłowy:")
        If CzyNavireoSrc Then
            LogResult(oNavSrc.PodmiotNazwa & " Rok obrotowy: " & oNavSrc.RokObrotowy.Symbol)
        Else
            LogResult(oRewSrc.PodmiotNazwa & " Rok obrotowy: " & oRewSrc.RokObrotowy.Symbol)
        End If
        LogResult(Wspolne_RALSAZA.NewLine(1) & "Podmiot docelowy:")
        If CzyNavireoDst Then
            LogResult(oNavDst.PodmiotNazwa & " Rok obrotowy: " & oNavDst.RokObrotowy.Symbol)
        Else
            LogResult(oRewDst.PodmiotNazwa & " Rok obrotowy: " & oRewDst.RokObrotowy.Symbol)
        End If

        LogResult(Wspolne_RALSAZA.NewLine(1) & "Zakres kont: " & KontoOd & " - " & KontoDo & Wspolne_RALSAZA.NewLine(1) & vbCrLf)
        ' LogProcent mirrors the progress bar value into the log output; each later
        ' ProgressBar.Value change is paired with a call to it.
        LogProcent(0)

        Me.ProgressBar.Visible = True
        Me.ProgressBar.Value = 0
        Me.Refresh()
        ' DoEvents lets the form repaint the progress bar before the long loop holds the UI
        ' thread.
        System.Windows.Forms.Application.DoEvents()

        ' The running total kept during the loop is discarded later and rebuilt from the saved
        ' positions before the balancing position is added.
        SumaDekretu = Decimal.Zero

        Try
            ' The entry is created in the destination register RejestrId with no VAT link, and
            ' balancing is checked over the whole entry. The document, operation and posting dates
            ' all get DtDekret.
            dkrDst = SferaDkrManager(oNavDst, oRewDst, CzyNavireoDst).DodajDekret(RejestrId)
            dkrDst.VatPowiazanieTyp = InsERT.DekretPowiazanieVATEnum.gtaDkrPowVATBrak
            dkrDst.DataDekretacji = DtDekret
            dkrDst.DataDokumentu = DtDekret
            dkrDst.DataOperacji = DtDekret
            ' VB.Left keeps the source-document text within 30 characters. For example, "Salda
            ' kont (200-00001-299-99999)" is 32 characters long, so the closing "9)" is cut off.
            dkrDst.DokumentZrodlowy = VB.Left("Salda kont (" & KontoOd & "-" & KontoDo & ")", 30)
            dkrDst.KontrolaBilansowania = InsERT.DekretKontrolaBilansowaniaEnum.gtaDkrKontrolaBilansCalyDekret
            '' poprzez API pobieramy bilans otwarcia
            boSrc = SferaBilansOtwarcia(oNavSrc, oRewSrc, CzyNavireoSrc)
            ' zapisuję aktualną ilość pozycji bilansu otwarcia
            ktns = boSrc.Pozycje.Liczba
        Catch ex As Exception
            ' The entry is closed in its own Try so that a failing Zamknij cannot hide the
            ' original error. The method then waits for the log worker in the same way as at the
            ' normal end.
            Wspolne_RALSAZA.blad("Błąd przygotowania BO do przeniesienia", ex)
            Try
                If Not dkrDst Is Nothing Then dkrDst.Zamknij()
            Catch
            End Try
            LogPrzyciski()
            While bgwLogResult_work
                System.Threading.Thread.Sleep(500)
                System.Windows.Forms.Application.DoEvents()
            End While
            ProgressBar.Visible = False
            Return False
        End Try
        '' składamy WHERE dla pozycji dekertu do przeniesienia
        '      filtrowanie kont dekretu wg konta lub zakresu                                

        sql = "SELECT count (*) as Ilosc FROM dbo.dkr_Pozycja " &
              "WHERE dko_Status=5 AND dko_IdRoku=" & IdRokSrc.ToString &
              " AND ( dko_Konto BETWEEN " & Wspolne_RALSAZA.str2sqlQuot(KontoOd.Trim, False) & " AND " & Wspolne_RALSAZA.str2sqlQuot(KontoDo, False) &
              " OR dko_Konto LIKE " & Wspolne_RALSAZA.str2sqlQuot(KontoOd.Trim & "%", False) &
              " OR dko_Konto LIKE " & Wspolne_RALSAZA.str2sqlQuot(KontoDo.Trim & "%", False) & " )"

        ' The count uses dkr_Pozycja rows with status 5 in the source year. The range test
        ' combines a string BETWEEN with a LIKE prefix on each boundary. For a range "200" to
        ' "202", account "202-01" sorts after "202" and fails BETWEEN, but it still matches LIKE
        ' '202%'.
        LiczZapisow = 0
        ' The count only scales the progress bar. If the query fails or returns 0, the number of
        ' opening balance positions is used instead.
        If Not Wspolne_RALSAZA.sql_Select_Value(SqlConnSrc, True, LiczZapisow, sql, "Ilosc", "Błąd sprawdzania ilości pozycji do przeniesienia w BO") OrElse LiczZapisow <= 0 Then
            ' ktns still holds the number of opening-balance positions read in the Try above.
            LiczZapisow = ktns
        End If

        ' ktno counts only positions that pass the range test, and it drives the 0-90 % progress.
        ' ktns is reused below as the 1-based index into the opening-balance positions.
        ktno = 1
        For ktns = 1 To boSrc.Pozycje.Liczba

            ' Cancellation is checked only between positions. Setting PrzerwijZapisDek skips the
            ' save and settlement steps, and the unsaved entry is closed at the end.
            If _cancelState.Przerwij Then
                LogResult(vbCrLf & Wspolne_RALSAZA.NewLine(1) & "Przerwano")
                System.Windows.Forms.Application.DoEvents()
                PrzerwijZapisDek = True
                Exit For
            End If

            Try

                ' Positions are read by 1-based index up to the count the collection reports on
                ' each pass.
                boPoz = boSrc.Pozycje(ktns)

                '' pomijamy konta nie pasujące do przenoszonego zakresu (lub o nazwach zaczynających się od numerów z przenoszonego zakresu)
                '' ale i pasujące do więcej niż jednego zakresu (np. przenosimy zakres od 2 do 22, a jest konto 22-01-001) - te kona również przenosimy
                sql = "SELECT CASE WHEN " & Wspolne_RALSAZA.str2sqlQuot(boPoz.Konto, False) & " BETWEEN " & Wspolne_RALSAZA.str2sqlQuot(KontoOd.Trim, False) & " AND " & Wspolne_RALSAZA.str2sqlQuot(KontoDo, False) &
                                            " OR " & Wspolne_RALSAZA.str2sqlQuot(boPoz.Konto, False) & " LIKE " & Wspolne_RALSAZA.str2sqlQuot(KontoOd.Trim & "%", False) &
                                            " OR " & Wspolne_RALSAZA.str2sqlQuot(boPoz.Konto, False) & " LIKE " & Wspolne_RALSAZA.str2sqlQuot(KontoDo.Trim & "%", False) &
                                            " THEN CAST (1 AS BIT) ELSE CAST (0 AS BIT) END as Wynik"
                ' The same range test as in the count query is evaluated by the destination SQL
                ' Server for boPoz.Konto, and the bit result lands in CzyWalutowe. The currency
                ' choice further down relies on boPoz.Walutowe instead. A failed query counts as
                ' out of range.
                CzyWalutowe = False
                If Not Wspolne_RALSAZA.sql_Select_Value(SqlConnDst, True, CzyWalutowe, sql, "Wynik", "Błąd sprawdzania czy konto w zakresie") Then
                    CzyWalutowe = False
                End If


                ' Positions outside the range are skipped silently. They add no log line and do
                ' not advance ktno or the progress bar.
                If CzyWalutowe Then
                    ' Currency accounts carry their balance in the account currency; other
                    ' accounts use the book values and are labelled "PLN".
                    If boPoz.Walutowe Then
                        '' walutowe  - operujemy na walutach kontach
                        StrWalutaKonta = boPoz.WalutaKonta
                        KwotaWn = boPoz.KwotaWnWaluta
                        KwotaMa = boPoz.KwotaMaWaluta
                    Else
                        '' PLN - przepisuj wartości księgowe
                        StrWalutaKonta = "PLN"
                        KwotaWn = boPoz.KwotaWn
                        KwotaMa = boPoz.KwotaMa
                    End If

                    LogResultRTF("<blue>" & boPoz.Konto.ToString & "</blue>   " & boPoz.Nazwa.ToString &
                                     "  <b>Ma:</b> " & KwotaMa.ToString("### ### ### ##0.00") & "  <b>Wn:</b>" & KwotaWn.ToString("### ### ### ##0.00") & " " & StrWalutaKonta)

                    ' The source account is opened by number for every in-range position. It is
                    ' closed after the position is finished, or in the position's Catch block.
                    kOO = SferaPKManager(oNavSrc, oRewSrc, CzyNavireoSrc).WczytajKonto(boPoz.Konto)          '' to nie jest rozrachunkowe - po prostu wczytujemy
                    ' StrNumer is the destination number for a plain account. For a counterparty
                    ' account it is the source number handed to PrzeniesRozrachunkiPK.
                    StrNumer = kOO.Numer
                    ' Plain accounts are posted to the account with the same number in the
                    ' destination. No counterparty lookup is done for them.
                    If Not boPoz.Rozrachunkowe Then
                        LogResult("   Konto zwykłe" & If(boPoz.Walutowe, ", Walutowe", "") & If(boPoz.PodlegaWycenie, ", Podlega wycenie", ""))

                        Kontrahent = -1
                        '' sprawdzamy czy istnieje konto docelowe
                        '' jeżeli nie istnieje to trzeba będzie najpierw:
                        ''      1. sprawdzić z kartoteką źródłową i obszarem kartotekowym tego konta (czy nales do odbiorcy, dostawcy, pracownik ...)
                        ''      2. dla tego obszaru sprawdzić w kartotece docelowej czy jest kontrahent na podstawie danych źródłowych
                        ''             jak nie ma to próbować go dodać
                        ''             jak jest to trzeba wskazać na właściwe konto
                        If SferaPKManager(oNavDst, oRewDst, CzyNavireoDst).Istnieje(StrNumer) Then
                            ' Postings are only made when the destination account is a leaf. An
                            ' account with sub-accounts is logged as an error and gets no
                            ' position.
                            kDst = SferaPKManager(oNavDst, oRewDst, CzyNavireoDst).WczytajKonto(StrNumer)
                            If kDst.JestLisciem Then
                                StrWaluta = ""
                                ' StrWaluta becomes the destination account's own currency, or ""
                                ' when it has none. If the query fails, it stays "", which lets
                                ' the currency balance through in the checks below.
                                Wspolne_RALSAZA.sql_Select_Value(SqlConnDst, True, StrWaluta, "SELECT ISNULL (ko_Waluta,'') as ko_Waluta FROM dbo.pk_PlanKont WHERE ko_IdRokuObrotowego=" & IdRokDst.ToString & " AND ko_Nr=" & Wspolne_RALSAZA.str2sqlQuot(StrNumer, False), "ko_Waluta", "Błąd odczytu danych z bazy SQL.")

                                ' The position is added before the amounts are checked. When both
                                ' sides are zero it stays in the entry with only account and text
                                ' set.
                                dkrPozDst = dkrDst.Pozycje.Dodaj(StrNumer)
                                dkrPozDst.Konto = StrNumer
                                dkrPozDst.Tresc = "Przeniesienie salda konta: " & StrNumer
                                ' CzyPierwszeWejscie marks the position just added as still empty.
                                ' The first amount written (the first delivery, the Wn balance or
                                ' the Ma balance) reuses it, and each later amount adds a new
                                ' position. For example, Wn 100 and Ma 40 on one account produce
                                ' two positions.
                                CzyPierwszeWejscie = True

                                '' wybieramy czy przenosimy w walucie czy PLN

                                If boPoz.Walutowe Then
                                    dkrPozDst.Waluta = StrWalutaKonta
                                    KwotaWn = boPoz.KwotaWnWaluta
                                    KwotaMa = boPoz.KwotaMaWaluta
                                Else
                                    dkrPozDst.Waluta = "PLN"
                                    KwotaWn = boPoz.KwotaWn
                                    KwotaMa = boPoz.KwotaMa
                                End If

                                '' dla 0 nie przenosimy różnych wartośći przy dostawach
                                If KwotaWn <> Decimal.Zero Then

                                    '' sprawdzamy czy przeniesiane saldo jest wyceniane i czy mamy dosatwy
                                    '    jezeli tak i są w walucie saldo na koncie to przepisujemy każda dostawa jako poszczególną pozycja bilansu
                                    If boPoz.Walutowe AndAlso boPoz.PodlegaWycenie AndAlso boPoz.Dostawy.Liczba > 0 AndAlso boPoz.WalutaWn = StrWaluta Then
                                        ' Each delivery gets its own position only for revalued
                                        ' currency accounts whose Wn currency equals the
                                        ' destination account currency. Each such position keeps
                                        ' the delivery's own rate and appends the delivery
                                        ' document to the text. Otherwise the whole Wn balance
                                        ' goes to one position.
                                        For ilksb As Integer = 1 To boPoz.Dostawy.Liczba
                                            If Not CzyPierwszeWejscie Then
                                                dkrPozDst = dkrDst.Pozycje.Dodaj(StrNumer)
                                                dkrPozDst.Konto = StrNumer
                                                dkrPozDst.Waluta = StrWalutaKonta
                                            End If
                                            CzyPierwszeWejscie = False
                                            boDost = boPoz.Dostawy(ilksb)
                                            dkrPozDst.Tresc = "Przeniesienie salda konta: " & StrNumer &
                                                              If(IsDBNull(boDost.Dokument) OrElse String.IsNullOrEmpty(boDost.Dokument.ToString), "", " " & boDost.Dokument)
                                            dkrPozDst.WalutaKurs = boDost.Kurs
                                            ' Mode 1 posts the Wn balance on Ma and adds the Ma
                                            ' amount to SumaDekretu. Mode 0 keeps it on Wn and
                                            ' subtracts. Any other mode keeps Wn with a negated
                                            ' amount, so SumaDekretu still subtracts a negative Wn
                                            ' value.
                                            If iPrzeniesStornujac = 1 Then
                                                dkrPozDst.PoprawKwote(boDost.Kwota, InsERT.DekretStronaKontaEnum.gtaStronaMa)
                                                SumaDekretu += dkrPozDst.KwotaMa
                                            ElseIf iPrzeniesStornujac = 0 Then
                                                dkrPozDst.PoprawKwote(boDost.Kwota, InsERT.DekretStronaKontaEnum.gtaStronaWn)
                                                SumaDekretu -= dkrPozDst.KwotaWn
                                            Else
                                                dkrPozDst.PoprawKwote(boDost.Kwota * (-1), InsERT.DekretStronaKontaEnum.gtaStronaWn)
                                                SumaDekretu -= dkrPozDst.KwotaWn
                                            End If
                                        Next
                                    Else
                                        '' operujemy na saldzie kont
                                        If boPoz.Walutowe Then
                                            ' The currency is kept when the Wn currency matches
                                            ' the destination account, when the destination has no
                                            ' currency, or when the Wn currency is "PLN". In every
                                            ' other case the Wn balance is moved in PLN at rate 1
                                            ' and a warning is logged.
                                            If boPoz.WalutaWn = StrWaluta OrElse StrWaluta = "" OrElse boPoz.WalutaWn = "PLN" Then
                                                dkrPozDst.Waluta = StrWalutaKonta
                                                ' The rate is the book amount divided by the
                                                ' currency amount, rounded to 4 places. For example,
                                                ' 4312.50 / 1000.00 gives 4.3125. KwotaWn is
                                                ' non-zero here, so the division is defined.
                                                dkrPozDst.WalutaKurs = Math.Round(boPoz.KwotaWn / KwotaWn, 4)
                                            Else
                                                dkrPozDst.Waluta = "PLN"
                                                dkrPozDst.WalutaKurs = 1
                                                KwotaWn = boPoz.KwotaWn
                                                LogResultRTF("   <b><r>UWAGA</r></b>  różne waluty domyślne na kontach, przeniesiono saldo <b>Wn</b> w PLN")
                                            End If
                                        End If

                                        ' This uses the same three-way mode choice as for
                                        ' deliveries, applied to the whole Wn balance.
                                        If iPrzeniesStornujac = 1 Then
                                            dkrPozDst.PoprawKwote(KwotaWn, InsERT.DekretStronaKontaEnum.gtaStronaMa)
                                            SumaDekretu += dkrPozDst.KwotaMa
                                        ElseIf iPrzeniesStornujac = 0 Then
                                            dkrPozDst.PoprawKwote(KwotaWn, InsERT.DekretStronaKontaEnum.gtaStronaWn)
                                            SumaDekretu -= dkrPozDst.KwotaWn
                                        Else
                                            dkrPozDst.PoprawKwote(KwotaWn * (-1), InsERT.DekretStronaKontaEnum.gtaStronaWn)
                                            SumaDekretu -= dkrPozDst.KwotaWn
                                        End If
                                        CzyPierwszeWejscie = False
                                    End If
                                End If

                                ' The Ma balance reuses the first position only if no Wn amount
                                ' was written into it. Otherwise a new position for the same
                                ' account is added.
                                If KwotaMa <> Decimal.Zero Then
                                    If Not CzyPierwszeWejscie Then
                                        dkrPozDst = dkrDst.Pozycje.Dodaj(StrNumer)
                                        dkrPozDst.Konto = StrNumer
                                        dkrPozDst.Tresc = "Przeniesienie salda konta: " & StrNumer
                                    End If
                                    If boPoz.Walutowe Then
                                        ' This applies the same currency test as on the Wn side,
                                        ' this time for the Ma currency. The rate is book Ma
                                        ' divided by currency Ma, rounded to 4 places.
                                        If boPoz.WalutaMa = StrWaluta OrElse StrWaluta = "" OrElse boPoz.WalutaMa = "PLN" Then
                                            dkrPozDst.Waluta = StrWalutaKonta
                                            dkrPozDst.WalutaKurs = Math.Round(boPoz.KwotaMa / KwotaMa, 4)
                                        Else
                                            dkrPozDst.Waluta = "PLN"
                                            dkrPozDst.WalutaKurs = 1
                                            KwotaMa = boPoz.KwotaMa
                                            LogResultRTF("   <b><r>UWAGA</r></b>  różne waluty domyślne na kontach, przeniesiono saldo <b>Ma</b> w PLN")
                                            CzyUwagiBledyPrzeniesienia = True
                                        End If
                                    End If
                                    ' The sides mirror the Wn case. Mode 1 moves the Ma balance to
                                    ' Wn, mode 0 keeps it on Ma, and other modes keep Ma with a
                                    ' negated amount.
                                    If iPrzeniesStornujac = 1 Then

                                        dkrPozDst.PoprawKwote(KwotaMa, InsERT.DekretStronaKontaEnum.gtaStronaWn)
                                        SumaDekretu -= dkrPozDst.KwotaWn
                                    ElseIf iPrzeniesStornujac = 0 Then
                                        dkrPozDst.PoprawKwote(KwotaMa, InsERT.DekretStronaKontaEnum.gtaStronaMa)
                                        SumaDekretu += dkrPozDst.KwotaMa
                                    Else
                                        dkrPozDst.PoprawKwote(KwotaMa * (-1), InsERT.DekretStronaKontaEnum.gtaStronaMa)
                                        SumaDekretu += dkrPozDst.KwotaMa
                                    End If
                                End If
                                LogResultRTF("   <b><g>OK</g><b>" & Wspolne_RALSAZA.NewLine(1))
                            Else
                                LogResultRTF(Wspolne_RALSAZA.NewLine(1) & "     <b><r>BŁĄD</r></b> konto w bazie docelowej posiada analityki. Przeniesienie nie możliwe")
                                CzyUwagiBledyPrzeniesienia = True
                            End If
                            ' kDst is closed and cleared for the leaf and non-leaf outcomes alike;
                            ' the later counterparty branch relies on it starting as Nothing.
                            kDst.Zamknij()
                            kDst = Nothing
                        Else
                            ' przeniesienie nie możliwe
                            LogResultRTF(Wspolne_RALSAZA.NewLine(1) & "     <b><r>BŁĄD</r></b> BRAK KONTA w bazie docelowej. Przeniesienie nie możliwe")
                            ' No destination account with the same number means no position is
                            ' added for this balance.
                            CzyUwagiBledyPrzeniesienia = True
                        End If
                    Else
                        '' jeżeli konto nie jest kartotekowe to nie możemy przenieść
                        '' sprawdzamy z kartoteką źródłową
                        If kOO.Kartotekowe AndAlso Not IsDBNull(kOO.IdKartoteki) AndAlso
                            Wspolne_RALSAZA.sql_Select_Value(SqlConnSrc, True, RodzajKontrahenta, "SELECT kw_IdZrodla FROM dbo.pk_Kartoteka WHERE kw_id=" & kOO.IdKartoteki.ToString, "kw_IdZrodla", "Błąd sprawdzania kartoteki konta") Then
                            ' This branch is reached only when the source account is linked to a
                            ' record file, IdKartoteki is not null, and kw_IdZrodla could be read.
                            ' That value, in RodzajKontrahenta, decides how the destination
                            ' account number is built.
                            LogResult("   Konto rozrachunkowe. ")

                            ' StrKontoDst starts empty. Any case that does not set it ends with
                            ' the "no account" error below.
                            kDst = Nothing
                            StrKontoDst = ""
                            KhDst = Nothing

                            Select Case RodzajKontrahenta
                                Case 1, 2
                                    ' kartoteka dostawcy i odbiorcy
                                    LogResult("Kartoteka " & If(RodzajKontrahenta = 1, "Dostawcy", "Odbiorcy"))

                                    ' pobieramy rozrachunek z bazy źródłowej
                                    KhSrc = SferaKhManager(oNavSrc, oRewSrc, CzyNavireoSrc).WczytajKontrahenta(kOO.IdElementuKartoteki)

                                    ' analityka kartoteki źródłowej
                                    StrKontoOO = KhSrc.AnalitykaDostawcy.ToString
                                    ' These segments are later replaced by the target
                                    ' counterparty's segment. For example "202-1-00015" with
                                    ' source segment "00015" and target "00231" becomes
                                    ' "202-1-00231". Only the last place the segment text
                                    ' occurs in the number is changed.
                                    StrKontoSC = KhSrc.AnalitykaOdbiorcy.ToString

                                    ' SymbolKh is used for the symbol lookup and in the prompt
                                    ' shown when the NIPs differ.
                                    SymbolKh = KhSrc.Symbol

                                    ' -1 means no destination counterparty has been found yet.
                                    ' Only a positive id that the destination API also reports as
                                    ' existing is accepted.
                                    Kontrahent = -1
                                    '' sprawdzamy czy taki kontrahent istnieje w docelowym
                                    '' jeżeli tak to potrzebny jego KhId
                                    '' jeżeli nie ma to dodajemy na podstawie danych źródłowych

                                    ' przeszukujemy wg symbolu
                                    If KhUzgodnijSymbol Then
                                        ' The symbol lookup ignores one-time counterparties. It
                                        ' does not check the blocked flag.
                                        sql = "SELECT kh_id, kh_symbol FROM dbo.kh__Kontrahent WHERE kh_jednorazowy=0 AND kh_symbol=" & Wspolne_RALSAZA.str2sqlQuot(SymbolKh, False)
                                    Else
                                        ' Without symbol matching, the lookup compares NIPs with
                                        ' spaces and dashes removed on both sides. Only the
                                        ' address of type 1 of non-blocked, non-one-time
                                        ' counterparties is compared.
                                        sql = "SELECT A.adr_IdObiektu as kh_id, A.adr_Symbol as kh_Symbol, replace (replace (adr_NIP,' ',''),'-','') as NIP FROM dbo.adr__Ewid A LEFT JOIN dbo.kh__kontrahent K ON A.adr_IdObiektu=K.kh_id " &
                                                "WHERE kh_Jednorazowy=0 AND kh_zablokowany=0 AND adr_TypAdresu=1 AND replace (replace (adr_NIP,' ',''),'-','')=" & Wspolne_RALSAZA.str2sqlQuot(KhSrc.NIP.ToString.Replace(" ", "").Replace("-", ""), False)
                                    End If

                                    If Wspolne_RALSAZA.sql_Select_Value(SqlConnDst, True, Kontrahent, sql, "kh_id", "Błąd sprawdzania kontrahenta") AndAlso Kontrahent > 0 AndAlso SferaKhManager(oNavDst, oRewDst, CzyNavireoDst).Istnieje(Kontrahent) Then
                                        ' mamy już utworzonego i to może być właściwy kontrahent
                                        KhDst = SferaKhManager(oNavDst, oRewDst, CzyNavireoDst).WczytajKontrahenta(Kontrahent)
                                        ' A match found by symbol can belong to another firm. When
                                        ' the normalized NIPs differ, the user decides, and
                                        ' answering No drops the match so the NIP search below
                                        ' runs.
                                        If StrComp(KhSrc.NIP.ToString.Replace(" ", "").Replace("-", ""), KhDst.NIP.ToString.Replace(" ", "").Replace("-", "")) <> 0 Then
                                            If MsgBox("W bazie żródłowej kontrahent: " + KhSrc.Nazwa + " (" + SymbolKh + ") NIP: " + KhSrc.NIP.ToString & Wspolne_RALSAZA.NewLine(1) &
                                                      "W baze docelowej kontrahent : " + KhDst.Nazwa + " (" + KhDst.Symbol + ") NIP: " + KhDst.NIP.ToString & Wspolne_RALSAZA.NewLine(1) &
                                                      vbCrLf & "Czy to ten sam kontrahent bo są różne NIPy te same symbole ??", MsgBoxStyle.YesNo, "Pytanie") = vbNo Then
                                                KhDst.Zamknij()
                                                KhDst = Nothing
                                                Kontrahent = -1
                                            End If
                                        End If
                                    End If

                                    ' The NIP search runs only when nothing has been accepted yet
                                    ' and the source NIP is non-empty after normalization.
                                    If Kontrahent = -1 AndAlso KhSrc.NIP.ToString.Replace(" ", "").Replace("-", "").Length > 0 Then
                                        ' jeżeli nie udało się go odszukać przez symbol spróbujmy odnaleźć po NIPie
                                        sql = "SELECT A.adr_IdObiektu as kh_id, replace (replace (adr_NIP,' ',''),'-','') as NIP FROM dbo.adr__Ewid A LEFT JOIN dbo.kh__kontrahent K ON A.adr_IdObiektu=K.kh_id " &
                                              "WHERE kh_Jednorazowy=0 AND kh_zablokowany=0 AND adr_TypAdresu=1 AND replace (replace (adr_NIP,' ',''),'-','')="
                                        If Wspolne_RALSAZA.sql_Select_Value(SqlConnDst, True, Kontrahent, sql & Wspolne_RALSAZA.str2sqlQuot(KhSrc.NIP.ToString.Replace(" ", "").Replace("-", ""), False), "kh_id", "Błąd sprawdzania NIPu") Then
                                            If Kontrahent < 0 Then
                                                ' Replacing "kh_zablokowany=" with "0=" turns the
                                                ' condition "kh_zablokowany=0" into "0=0". The retry
                                                ' therefore also finds blocked counterparties.
                                                If Not Wspolne_RALSAZA.sql_Select_Value(SqlConnDst, True, Kontrahent, sql.Replace("kh_zablokowany=", "0=") & Wspolne_RALSAZA.str2sqlQuot(KhSrc.NIP.ToString.Replace(" ", "").Replace("-", ""), False), "kh_id", "Błąd sprawdzania NIPu") Then
                                                    Kontrahent = -1
                                                End If
                                            End If
                                        End If
                                        If Kontrahent > 0 AndAlso SferaKhManager(oNavDst, oRewDst, CzyNavireoDst).Istnieje(Kontrahent) Then
                                            ' mamy już utworzonego i to może być właściwy kontrahent
                                            KhDst = SferaKhManager(oNavDst, oRewDst, CzyNavireoDst).WczytajKontrahenta(Kontrahent)
                                        End If
                                    End If

                                    '' jeżeli przepis go jeszcze nie to możemy go dodać
                                    If KhDst Is Nothing AndAlso Not (KhSrc Is Nothing) AndAlso ch_bo_KontrahentBrak.Checked Then
                                        ' A counterparty is created only when the
                                        ' ch_bo_KontrahentBrak option is checked and the user
                                        ' answers Yes. The default button is No.
                                        If MsgBox("Nie udało się znaleźć w bazie docelowej kontrahenta: " + KhSrc.Nazwa + "(" + KhSrc.Symbol + ")" & Wspolne_RALSAZA.NewLine(1) &
                                                  vbCrLf & "Czy chcesz go dodać do nowej bazy (" & Me.cmb_bo_RewDst.Text.Trim & ") ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "Pytanie") = vbYes Then
                                            LogResult(vbCrLf + "  Dodaję kontrahenta: " + KhSrc.Nazwa + " (" + KhSrc.Symbol + ")" & Wspolne_RALSAZA.NewLine(1))
                                            KhDst = SferaKhManager(oNavDst, oRewDst, CzyNavireoDst).DodajKontrahenta()
                                            ' KopiowanieKontrahenta returns the new id. A negative
                                            ' result means the copy failed, so the new object is
                                            ' closed and dropped, and the account is reported as
                                            ' unmatched.
                                            Kontrahent = KopiowanieKontrahenta(KhSrc, KhDst, SqlConnSrc, SqlConnDst)
                                            If Kontrahent < 0 Then
                                                Try
                                                    KhDst.Zamknij()
                                                Catch ex As Exception

                                                End Try
                                                KhDst = Nothing
                                            End If
                                        End If
                                    End If

                                    Try
                                        ' The source counterparty is no longer needed once the
                                        ' destination one is settled. Closing errors are ignored.
                                        If Not KhSrc Is Nothing Then KhSrc.Zamknij()
                                    Catch ex As Exception

                                    End Try

                                    ' Without a destination counterparty StrKontoDst stays empty.
                                    ' The account is then reported once here and once more as a
                                    ' missing account below.
                                    If KhDst Is Nothing Then
                                        LogResultRTF(Wspolne_RALSAZA.NewLine(1) & "     <b><r>BŁĄD</r></b> " & StrNumer & " Nazwa: " & kOO.Nazwa & " NIE ZNALEZIONO FIRMY W DOCELOWYM REWIZORZE. BO DLA TEGO KONTA NIE PRZENIESIONE")
                                        CzyUwagiBledyPrzeniesienia = True
                                    Else
                                        ' mamy odszukanego/dodanego kontrahenta
                                        ' wystarczy że akywny 
                                        If Not CBool(KhDst.Aktywny) Then
                                            ' bilans ma opcję że przenosi również kontrahenci nieaktywni - musimy powinni zostać take
                                            KhDst.Aktywny = True
                                            ' Inactive counterparties are reactivated and saved.
                                            ' The duplicate NIP and PESEL flags are set before the
                                            ' save.
                                            KhDst.PowielNIPBezUI = True
                                            KhDst.PowielPESELBezUI = True
                                            KhDst.Zapisz()
                                        End If
                                        ' The flags are set again before the type and analytics
                                        ' saves that may follow.
                                        KhDst.PowielNIPBezUI = True
                                        KhDst.PowielPESELBezUI = True
                                        ' A supplier account needs a counterparty that is a
                                        ' supplier. A customer-only counterparty is widened to
                                        ' supplier and customer, and other types are left as they
                                        ' are.
                                        If RodzajKontrahenta = 1 Then
                                            ' powinien być kontrahentem typu dostawcy albo dost/odb
                                            If KhDst.Typ = InsERT.KontrahentTypEnum.gtaKontrahentTypOdbiorca Then
                                                KhDst.Typ = InsERT.KontrahentTypEnum.gtaKontrahentTypDostOdb
                                                KhDst.PowielNIPBezUI = True
                                                KhDst.PowielPESELBezUI = True
                                                KhDst.Zapisz()
                                            End If
                                            ' jeżeli nie mamy przydzielonego konta to je przydzielmy
                                            If IsDBNull(KhDst.AnalitykaDostawcy) OrElse String.IsNullOrEmpty(KhDst.AnalitykaDostawcy.ToString) Then
                                                ' An empty supplier analytics segment is assigned
                                                ' and saved. The segment is checked again
                                                ' afterwards, because only a non-empty segment leads
                                                ' to a destination number.
                                                KhDst.AnalitykaNadaj()
                                                KhDst.Zapisz()
                                            End If
                                            If Not IsDBNull(KhDst.AnalitykaDostawcy) AndAlso Not String.IsNullOrEmpty(KhDst.AnalitykaDostawcy.ToString) Then
                                                ' The source supplier segment StrKontoOO is
                                                ' replaced, at its last occurrence in the source
                                                ' number, by the destination supplier segment. If
                                                ' the source segment is not found, the source number
                                                ' is used unchanged.
                                                StrKontoDst = ZamienOstatnie(kOO.Numer, StrKontoOO, KhDst.AnalitykaDostawcy.ToString)
                                            End If
                                        End If
                                        ' The customer case mirrors the supplier case, using the
                                        ' customer type, the customer segment and StrKontoSC.
                                        If RodzajKontrahenta = 2 Then
                                            ' powinien być kontrahentem typu odbiorcy albo dost/odb
                                            If KhDst.Typ = InsERT.KontrahentTypEnum.gtaKontrahentTypDostawca Then
                                                KhDst.PowielNIPBezUI = True
                                                KhDst.PowielPESELBezUI = True
                                                KhDst.Typ = InsERT.KontrahentTypEnum.gtaKontrahentTypDostOdb
                                                KhDst.Zapisz()
                                            End If
                                            ' jeżeli nie mamy przydzielonego konta to je przydzielmy
                                            If IsDBNull(KhDst.AnalitykaOdbiorcy) OrElse String.IsNullOrEmpty(KhDst.AnalitykaOdbiorcy.ToString) Then
                                                KhDst.AnalitykaNadaj()
                                                KhDst.Zapisz()
                                            End If
                                            If Not IsDBNull(KhDst.AnalitykaOdbiorcy) AndAlso Not String.IsNullOrEmpty(KhDst.AnalitykaOdbiorcy.ToString) Then
                                                StrKontoDst = ZamienOstatnie(kOO.Numer, StrKontoSC, KhDst.AnalitykaOdbiorcy.ToString)
                                            End If
                                        End If
                                    End If

                                    Try
                                        ' The destination counterparty is closed whether it was
                                        ' found, created or updated. Only the number built in
                                        ' StrKontoDst is carried forward.
                                        If Not KhDst Is Nothing Then KhDst.Zamknij()
                                    Catch ex As Exception

                                    End Try

                                Case 3
                                    ' kartoteka pracownicy
                                    LogResult("Kartoteka Pracownicy")
                                    ' Employee, partner, tax office, social insurance and
                                    ' other-institution accounts keep the source number unchanged.
                                    StrKontoDst = kOO.Numer
                                ' Powinniśmy w tym momencie przenosić konto tak jak jest wg numeru????

                                Case 4
                                    ' kartoteka wspólnicy
                                    LogResult("Kartoteka Wspólnicy")
                                    StrKontoDst = kOO.Numer

                                Case 5
                                    ' kartoteka urzędy skarbowe
                                    LogResult("Kartoteka Urzędy Skarbowe")
                                    StrKontoDst = kOO.Numer

                                Case 6
                                    ' kartoteka ZUS
                                    LogResult("Kartoteka ZUS")
                                    StrKontoDst = kOO.Numer

                                Case 9
                                    ' kartoteka Inne Instytucje
                                    LogResult("Kartoteka Inne Instytucje")
                                    StrKontoDst = kOO.Numer

                                Case Else
                                    ' An unknown record-file kind leaves StrKontoDst empty, so the
                                    ' position also fails with the missing-account error.
                                    LogResult("Nieznana kartoteka IdKartoteki źródłowej: " & RodzajKontrahenta.ToString)
                                    CzyUwagiBledyPrzeniesienia = True
                            End Select

                            LogResult(vbCrLf)
                            '' tutaj podmiana konta jeżeli opcja jest aktywna
                            If PodmienKonta Then
                                ' String.Replace changes every occurrence, not just the last.
                                ' KontoStare must be non-empty when PodmienKonta is set, because
                                ' Replace throws on an empty search string. The exception is then
                                ' caught as a failed position.
                                StrKontoDst = StrKontoDst.Replace(KontoStare, KontoNowe)
                                LogResult("  Podmiana konta docelowego, nowe: " & StrKontoDst & Wspolne_RALSAZA.NewLine(1))
                            End If

                            Try
                                ' sprawdzmy czy w bazie docelowej istnieje to konto 
                                If StrKontoDst.Trim.Length > 0 AndAlso SferaPKManager(oNavDst, oRewDst, CzyNavireoDst).Istnieje(StrKontoDst) Then
                                    ' Nothing is loaded when the number is empty or absent in the
                                    ' destination. kDst then stays Nothing and the missing-account
                                    ' error is logged.
                                    kDst = SferaPKManager(oNavDst, oRewDst, CzyNavireoDst).WczytajKonto(StrKontoDst)
                                End If
                            Catch ex As Exception
                                Wspolne_RALSAZA.blad("   Błąd wczytania konta w podmiocie docelowym. Konto źródłowe: " & kOO.Numer & " Konto docelowe: " & StrKontoDst, ex, , )
                                LogResultRTF(Wspolne_RALSAZA.NewLine(1) & "     <b><r>BŁĄD</r></b> wczytania konta w podmiocie docelowym. Konto źródłowe: " & kOO.Numer & " Konto docelowe: " & StrKontoDst)
                                CzyUwagiBledyPrzeniesienia = True
                                kDst = Nothing
                            End Try

                            If Not kDst Is Nothing Then
                                Try
                                    ' Suma is read back after each PrzeniesRozrachunkiPK call. It
                                    ' is reset only here, so the Ma call starts from whatever the
                                    ' Wn call left in it.
                                    Suma = 0

                                    If KwotaWn <> Decimal.Zero Then
                                        '' przenosimy konta rozrachunkowe - z rozliczeniami na konta docelowe
                                        PrzeniesRozrachunkiPK(SqlConnSrc, IdRokSrc, StrNumer, StrKontoDst, boPoz, InsERT.DekretStronaKontaEnum.gtaStronaWn, KwotaWn, dkrDst, iPrzeniesStornujac, RodzajKontrahenta, StrRozrachRozl, StrRozrachRozlDst, Suma, GTWersjaPP AndAlso (RodzajKontrahenta = 1 Or RodzajKontrahenta = 2))
                                        ' For the Wn balance, modes 1 and 2 add Suma to the
                                        ' running total and mode 0 subtracts it.
                                        If iPrzeniesStornujac = 1 Or iPrzeniesStornujac = 2 Then
                                            SumaDekretu += Suma
                                        ElseIf iPrzeniesStornujac = 0 Then
                                            SumaDekretu -= Suma
                                        End If
                                    End If

                                    If KwotaMa <> Decimal.Zero Then
                                        '' przenosimy konta rozrachunkowe - z rozliczeniami na konta docelowe
                                        PrzeniesRozrachunkiPK(SqlConnSrc, IdRokSrc, StrNumer, StrKontoDst, boPoz, InsERT.DekretStronaKontaEnum.gtaStronaMa, KwotaMa, dkrDst, iPrzeniesStornujac, RodzajKontrahenta, StrRozrachRozl, StrRozrachRozlDst, Suma, GTWersjaPP AndAlso (RodzajKontrahenta = 1 Or RodzajKontrahenta = 2))
                                        ' The signs are reversed from the Wn case: modes 1 and 2
                                        ' subtract Suma, and every other mode adds it.
                                        If iPrzeniesStornujac = 1 Or iPrzeniesStornujac = 2 Then
                                            SumaDekretu -= Suma
                                        Else
                                            SumaDekretu += Suma
                                        End If
                                    End If
                                    ' kDst is closed here on success. If an exception occurs it
                                    ' stays open, and the outer Catch of this position closes it.
                                    kDst.Zamknij()
                                    kDst = Nothing
                                Catch ex As Exception
                                    Wspolne_RALSAZA.blad("  Błąd zapisu pozycji dekertu", ex)
                                    LogResult("  Błąd zapisu pozycji dekretu" & Wspolne_RALSAZA.NewLine(1))
                                    CzyUwagiBledyPrzeniesienia = True
                                End Try
                            Else
                                LogResultRTF(Wspolne_RALSAZA.NewLine(1) & "     <b><r>BŁĄD</r></b> BRAK KONTA w bazie docelowej. Wprowadzanie BO nie możliwe. Konto: " & StrKontoDst & Wspolne_RALSAZA.NewLine(1))
                                CzyUwagiBledyPrzeniesienia = True
                            End If

                        Else
                            ' jeżeli nie można odczytać to po prostu zostawiamy jak do tej pory, nie zmieniamy
                            LogResultRTF(Wspolne_RALSAZA.NewLine(1) & "     <b><r>BŁĄD</r></b> Konto nie jest kartotekowe lub inny błąd. Wprowadzanie BO nie możliwe. Konto: " & kOO.Numer & " (" & kOO.Nazwa.ToString & ")" & Wspolne_RALSAZA.NewLine(1))
                            ' No position is added for a settlement account without a readable
                            ' record-file link.
                            CzyUwagiBledyPrzeniesienia = True
                        End If
                    End If

                    '' każde konto jeżeli rozrachunkowe to pobrano analityki przynależnych
                    '' jeżeli zwykłe to przepisujemy wg numerów
                    '' sprawdzamy czy ISTNIEJE WŁAŚCIWE KONTO W NEW I TAM DODAJEMY POZYCJĘ

                    Try
                        ' The source account is closed for every in-range position. Errors on
                        ' closing are ignored so the loop continues.
                        If Not kOO Is Nothing Then kOO.Zamknij()
                        kOO = Nothing
                    Catch ex As Exception

                    End Try

                    ' Progress covers 0-90 % in this phase. For example LiczZapisow 200 and ktno
                    ' 99 give 100 / 200 * 90 = 45. A count of 0 is replaced before the loop, so
                    ' the divisor is not zero here.
                    ProcentOstatni = CInt(Int((CDbl(ktno + 1) / CDbl(LiczZapisow)) * 90))
                    ' The cap keeps the first phase at or below 90 %, which is the point where the
                    ' save phase starts.
                    If ProcentOstatni > 90 Then ProcentOstatni = 90
                    Me.ProgressBar.Value = ProcentOstatni
                    LogProcent(ProcentOstatni)
                    ktno += 1
                    ' The status strip is refreshed and messages pumped only at multiples of 5 %,
                    ' which limits UI work on large balances.
                    If ProcentOstatni Mod 5 = 0 Then
                        Me.MainStatusStrip.Refresh()
                        System.Windows.Forms.Application.DoEvents()
                    End If
                End If

            Catch ex As Exception
                ' A failure on one position is logged and the loop moves on. Both accounts are
                ' closed in their own Try blocks so that a failing Zamknij does not stop the loop.
                Wspolne_RALSAZA.blad("Błąd przenoszniea BO", ex)
                LogResultRTF(Wspolne_RALSAZA.NewLine(1) & "     <b><r>BŁĄD</r></b> przenoszenia pozycji BO" & Wspolne_RALSAZA.NewLine(1))
                CzyUwagiBledyPrzeniesienia = True
                Try
                    If Not kOO Is Nothing Then kOO.Zamknij()
                Catch
                End Try
                kOO = Nothing
                Try
                    If Not kDst Is Nothing Then kDst.Zamknij()
                Catch
                End Try
                kDst = Nothing
            End Try
        Next

        ' The save and settlement steps run only when the loop was not cancelled.
        If Not PrzerwijZapisDek Then
            '' jak dotychczas nie ma niczego przerwanego to przenosimy dalej
            Me.ProgressBar.Value = 90
            LogProcent(90)
            Me.MainStatusStrip.Refresh()
            System.Windows.Forms.Application.DoEvents()

            '' zapisanie danych
            '' dodanie pozycji "przeciwstawnej" do bilansu
            '' zapis dekretu
            '' rozliczanie dekretu

            Try
                '' dodanie pozycji przeciwstawnej do dekretu -> uzupełnienei dekretu
                dkrDst.DokumentZrodlowy = VB.Left("Salda kont (" & KontoOd & "-" & KontoDo & ")", 30)
                ' The balance is rebuilt from the positions actually in the entry, counting Ma as
                ' plus and Wn as minus. Null amounts, as in positions left with only account and
                ' text, are skipped.
                SumaDekretu = Decimal.Zero
                For Each dkrPozDst In dkrDst.Pozycje
                    If Not IsDBNull(dkrPozDst.KwotaMa) Then SumaDekretu += dkrPozDst.KwotaMa
                    If Not IsDBNull(dkrPozDst.KwotaWn) Then SumaDekretu -= dkrPozDst.KwotaWn
                Next

                ' A non-zero balance is offset by one position on KontoPrzeciwstawne. When the
                ' positions already balance, no such position is added.
                If SumaDekretu <> Decimal.Zero Then
                    dkrPozDst = dkrDst.Pozycje.Dodaj(KontoPrzeciwstawne)
                    dkrPozDst.Konto = KontoPrzeciwstawne
                    Dim StronaKonta As InsERT.DekretStronaKontaEnum
                    ' In storno mode the balancing amount is also negative. For example, one Wn
                    ' position of -500 gives a balance of +500, so Ma gets -500 and both sides
                    ' total -500.
                    If iPrzeniesStornujac = 2 Then
                        If SumaDekretu < Decimal.Zero Then
                            StronaKonta = InsERT.DekretStronaKontaEnum.gtaStronaWn
                        Else
                            StronaKonta = InsERT.DekretStronaKontaEnum.gtaStronaMa
                            SumaDekretu = SumaDekretu * (-1)
                        End If
                    Else
                        ' In modes 0 and 1 the missing side receives the absolute value. For
                        ' example, Wn 1200 against Ma 700 gives -500, so 500 is posted on Ma.
                        StronaKonta = If(SumaDekretu < Decimal.Zero, InsERT.DekretStronaKontaEnum.gtaStronaMa, InsERT.DekretStronaKontaEnum.gtaStronaWn)
                        SumaDekretu = Math.Abs(SumaDekretu)
                    End If
                    dkrPozDst.PoprawKwote(SumaDekretu, StronaKonta)
                    dkrPozDst.Tresc = "Zapis na konto przeciwstawne w celu zbilansowania dekretu"
                End If

                LogResult(vbCrLf & "Zapisuje powstały PK - Dekret")
                PrzerwijZapisDek = False
                ' In preview mode the user saves the entry in the dialog. A null Identyfikator
                ' after the dialog means it was not saved, so the due-date and settlement steps
                ' are skipped.
                If Me.ch_bo_PK_PokazDekret.Checked Then
                    '' jeżeli zaznaczono funkcję poglądową
                    '' Stan mogą być wszystkie dekrty jako zestaw
                    Wspolne_RALSAZA.info("Wyświetlony dekret w celach poglądowych. Trzeba go zapisać aby po zapisie kontynuować rozliczanie rozrachunków")
                    dkrDst.Wyswietl(False)
                    If IsDBNull(dkrDst.Identyfikator) Then
                        PrzerwijZapisDek = True
                        LogResultRTF(" <b><r>Anulowano</r></b> zapis dekrtu. Przerwano " & Wspolne_RALSAZA.NewLine(1))
                    End If
                Else
                    dkrDst.Zapisz()
                End If

                If Not PrzerwijZapisDek Then
                    LogResult(" Numer dekretu: " & dkrDst.NrPelny & Wspolne_RALSAZA.NewLine(1))

                    ' LiczZapisow now holds the last index of StrRozrachRozlDst. It is -1 when no
                    ' settlement was recorded.
                    LiczZapisow = StrRozrachRozlDst.Length - 1      '' to jest pozycja idenyfikatora
                    If LiczZapisow >= 0 Then

                        ' The saved entry is closed and reopened by id, so that its positions
                        ' expose the settlement objects the save created.
                        dkrId = dkrDst.Identyfikator
                        dkrDst.Zamknij()
                        dkrDst = SferaDkrManager(oNavDst, oRewDst, CzyNavireoDst).WczytajDokument(dkrId)
                        '' potrzebujemy do aktualizacji terminu platnosci 
                        '' i korekty
                        LogResult(" Uzupełniam typy rozrachunków na dekrecie" & Wspolne_RALSAZA.NewLine(1))
                        For ktno = 0 To LiczZapisow
                            ' PozLP is the position key recorded with each settlement; positions
                            ' are looked up by it in the reloaded entry.
                            dkrPozDst = dkrDst.Pozycje.Item(StrRozrachRozlDst(ktno).PozLP)
                            ' kolejne zgodnosci
                            '      rozrachunek typu oraz

                            If Not IsDBNull(dkrPozDst.Rozrachunek) AndAlso
                                StrRozrachRozlDst(ktno).TypRozr = dkrPozDst.Rozrachunek.Typ AndAlso
                                StrComp(StrRozrachRozlDst(ktno).Waluta, dkrPozDst.Rozrachunek.Waluta) = 0 AndAlso
                                StrRozrachRozlDst(ktno).Kwota = dkrPozDst.Rozrachunek.WartoscBiezacaWaluta AndAlso
                                StrComp(StrRozrachRozlDst(ktno).Konto.Trim, dkrPozDst.Konto.ToString.Trim) = 0 Then
                                '' pozycja na która zapisujemy się zgadza

                                '' termin platnosci
                                '' korekta
                                If StrRozrachRozlDst(ktno).TerminPla > #1/1/1910# Then dkrPozDst.Rozrachunek.TerminPlatnosci = StrRozrachRozlDst(ktno).TerminPla
                                ' As with the due date above, the correction flag is only ever
                                ' switched on. Settlements that already carry it keep it.
                                If StrRozrachRozlDst(ktno).Korekta And Not dkrPozDst.Rozrachunek.Korekta Then dkrPozDst.Rozrachunek.Korekta = True
                            Else
                                '' coś się nie udało uzgodnić
                                '' wyzerujemy
                                StrRozrachRozlDst(ktno).IdNew = -1

                                LogResult("   Nie udało się zaktualizować rozrachunku (termin płatnosci): " & StrRozrachRozlDst(ktno).PozLP.ToString &
                                          ". Konto:   " & StrRozrachRozlDst(ktno).Konto.ToString &
                                          " Kwota " & StrRozrachRozlDst(ktno).Kwota.ToString("### ### ### ### ##0.00").Trim &
                                          " " & StrRozrachRozlDst(ktno).Waluta & Wspolne_RALSAZA.NewLine(1))
                                CzyUwagiBledyPrzeniesienia = True
                            End If
                            If LiczZapisow <> 0 Then
                                ' Progress runs from 90 to 100 %. For example, with LiczZapisow 4
                                ' and ktno 2, Int(2 / 4 * 10) = 5, which shows 95.
                                Procent = CInt(Int(ktno / LiczZapisow * 10))
                            Else
                                Procent = 10
                            End If
                            If Procent > 10 Then Procent = 10
                            Procent += 90
                            Me.ProgressBar.Value = Procent
                            LogProcent(Procent)
                            ' Here the status strip is refreshed only when the value is not a
                            ' multiple of 3.
                            If Procent Mod 3 <> 0 Then
                                Me.MainStatusStrip.Refresh()
                                System.Windows.Forms.Application.DoEvents()
                            End If
                        Next

                        LogResult(" Ponownie zapisuje powstały PK - Dekret: " & dkrDst.NrPelny & Wspolne_RALSAZA.NewLine(1))

                        ' The second save stores the due dates and correction flags set on the
                        ' reloaded positions.
                        dkrDst.Zapisz()
                    End If
                End If
            Catch ex As Exception
                ' CzyBladZapisu blocks automatic settlement, which would otherwise pair documents
                ' from an entry that was not stored.
                CzyBladZapisu = True
                Wspolne_RALSAZA.blad("Błąd zapisu dekertu", ex)
                LogResult(Wspolne_RALSAZA.NewLine(1) & "   Błąd zapisu dekertu !!!")
                CzyUwagiBledyPrzeniesienia = True
            End Try

            Try
                ' Settlement runs only when the save did not throw and was not cancelled, the mode
                ' is 1 or 2, and the option is checked.
                If Not CzyBladZapisu AndAlso Not PrzerwijZapisDek AndAlso iPrzeniesStornujac > 0 AndAlso ch_bo_PK_RozliczRozrachunki.Checked Then
                    ' trzeba rozliczyć dekret który właśnie zapisano
                    LogResult("Automatyczne rozliczanie rozrachunków" & Wspolne_RALSAZA.NewLine(1))

                    ' The progress bar restarts at 0 because settlement is reported as a new 0-100
                    ' % phase.
                    Me.ProgressBar.Value = 0
                    LogProcent(0)
                    Me.MainStatusStrip.Refresh()
                    System.Windows.Forms.Application.DoEvents()


                    ' This loop reads StrRozrachRozl, not StrRozrachRozlDst, and it assigns each
                    ' record's IdNew.
                    LiczZapisow = StrRozrachRozl.Length - 1      '' to jest pozycja idenyfikatora
                    For ktno = 0 To LiczZapisow
                        ' dkrDst is the reloaded entry when StrRozrachRozlDst had records, and
                        ' otherwise the entry as first saved. PozLP selects the position in either
                        ' case.
                        dkrPozDst = dkrDst.Pozycje.Item(StrRozrachRozl(ktno).PozLP)

                        If Not IsDBNull(dkrPozDst.Rozrachunek) Then
                            ' Exchange-difference settlements get IdNew = -1 so that the pairing
                            ' loop below skips them.
                            If dkrPozDst.Rozrachunek.Typ = InsERT.DokFinTypEnum.gtaDokFinTypRozKursDodat OrElse dkrPozDst.Rozrachunek.Typ = InsERT.DokFinTypEnum.gtaDokFinTypRozKursUjemn Then
                                StrRozrachRozl(ktno).IdNew = -1
                            Else
                                StrRozrachRozl(ktno).IdNew = dkrPozDst.Rozrachunek.Identyfikator
                            End If
                        Else
                            '' coś się nie udało uzgodnić
                            '' wyzerujemy
                            StrRozrachRozl(ktno).IdNew = -1
                            LogResult("   Nie udało się rozliczyć pozycji dekretu: " & StrRozrachRozl(ktno).PozLP.ToString &
                                      ". Konto:   " & StrRozrachRozl(ktno).Konto.ToString &
                                      " Kwota " & If(StrRozrachRozl(ktno).StronaMa, "Ma", "Wn") & " " & StrRozrachRozl(ktno).Kwota.ToString("### ### ### ### ##0.00").Trim.Replace(" ", "") &
                                      " " & StrRozrachRozl(ktno).Waluta & Wspolne_RALSAZA.NewLine(1))
                            CzyUwagiBledyPrzeniesienia = True
                        End If

                        If LiczZapisow <> 0 Then
                            Procent = CInt(Int(ktno / LiczZapisow * 10))
                        Else
                            Procent = 10
                        End If
                        If Procent > 10 Then Procent = 10
                        Me.ProgressBar.Value = Procent
                        LogProcent(Procent)
                        If Procent Mod 3 <> 0 Then
                            Me.MainStatusStrip.Refresh()
                            System.Windows.Forms.Application.DoEvents()
                        End If

                    Next

                    '' zamykamy dekret zapisany - jest juz w bazie, jest zapisany
                    dkrDst.Zamknij()

                    '' i zabieramy się za rozliczanie
                    ktno = 1
                    ' A record is paired only when both ids are positive and its type is not an
                    ' exchange difference. Both documents are opened through the destination
                    ' entity's document manager.
                    For Each rr As StrRozrachRozl In StrRozrachRozl
                        If rr.IdNew > 0 AndAlso rr.IdOld > 0 AndAlso rr.TypRozr <> InsERT.DokFinTypEnum.gtaDokFinTypRozKursUjemn AndAlso rr.TypRozr <> InsERT.DokFinTypEnum.gtaDokFinTypRozKursDodat Then
                            fNav = SferaFinManager(oNavDst, oRewDst, CzyNavireoDst).WczytajDokument(rr.IdOld)
                            fGT = SferaFinManager(oNavDst, oRewDst, CzyNavireoDst).WczytajDokument(rr.IdNew)
                            ' The pairing condition that follows needs the same currency and the
                            ' same current currency value. It also needs one of these type pairs:
                            ' receivable with receivable payment or liability, liability with
                            ' liability payment or receivable, and a receivable payment, KP or BP
                            ' against a receivable. The last pair is a liability payment, KW or BW
                            ' against a liability. And binds tighter than Or in VB, so each pair
                            ' is tested as a whole.
                            LogResult("   " & rr.PozLP.ToString &
                                              ". Konto:   " & rr.Konto.ToString &
                                              " Kwota " & If(rr.StronaMa, "Ma", "Wn") & " " & rr.Kwota.ToString("### ### ### ### ##0.00").Trim.Replace(" ", "").Replace(" ", "") &
                                              " " & rr.Waluta & " " & rr.Numer & " ")
                            '' --> faktura zakupu i wu/kvr lub faktura sprzedaży i wp/kvp
                            If Not fNav Is Nothing AndAlso Not fGT Is Nothing AndAlso fNav.Waluta = fGT.Waluta AndAlso
                                fNav.WartoscBiezacaWaluta = fGT.WartoscBiezacaWaluta AndAlso
                                    (fNav.Typ = InsERT.DokFinTypEnum.gtaDokFinTypNal And fGT.Typ = InsERT.DokFinTypEnum.gtaDokFinTypSplNal Or
                                     fNav.Typ = InsERT.DokFinTypEnum.gtaDokFinTypZob And fGT.Typ = InsERT.DokFinTypEnum.gtaDokFinTypSplZob Or
                                     fNav.Typ = InsERT.DokFinTypEnum.gtaDokFinTypNal And fGT.Typ = InsERT.DokFinTypEnum.gtaDokFinTypZob Or
                                     fNav.Typ = InsERT.DokFinTypEnum.gtaDokFinTypZob And fGT.Typ = InsERT.DokFinTypEnum.gtaDokFinTypNal Or
                                     (fNav.Typ = InsERT.DokFinTypEnum.gtaDokFinTypSplNal Or fNav.Typ = InsERT.DokFinTypEnum.gtaDokFinTypKP Or fNav.Typ = InsERT.DokFinTypEnum.gtaDokFinTypBP) And fGT.Typ = InsERT.DokFinTypEnum.gtaDokFinTypNal Or
                                     (fNav.Typ = InsERT.DokFinTypEnum.gtaDokFinTypSplZob Or fNav.Typ = InsERT.DokFinTypEnum.gtaDokFinTypKW Or fNav.Typ = InsERT.DokFinTypEnum.gtaDokFinTypBW) And fGT.Typ = InsERT.DokFinTypEnum.gtaDokFinTypZob) Then
                                '' przyjmujemy rozliczenie po kursie FNav (dokumentu wprowadzanego) - lepiej ustalone ??? 
                                KursPK_BO = fNav.WartoscBiezacaWaluta
                                ' The value passed as the second argument to Rozlicz is fNav's
                                ' current currency value.
                                Try
                                    ' A failure to settle is logged and flagged, but the Try keeps
                                    ' the loop running.
                                    fGT.Rozliczenia.Rozlicz(fNav, KursPK_BO)      ' rozliczamy dokument PK który ma mniejszą wartość od 0
                                Catch ex As Exception
                                    LogResultRTF(Wspolne_RALSAZA.NewLine(1) & "     <b><r>BŁĄD</r></b> rozliczania: " & ex.Message)
                                    CzyUwagiBledyPrzeniesienia = True
                                End Try
                                ' Both documents are saved even when Rozlicz threw just above.
                                fGT.Zapisz()        ' zapis dokumentu wprowadzanego
                                fNav.Zapisz()
                                LogResultRTF(" <g>OK</g>" & Wspolne_RALSAZA.NewLine(1))
                            Else
                                '' błąd !!!!
                                LogResultRTF(" <r>BŁĄD</r>, NIE ROZLICZONO. Nie da się rozliczyć." & Wspolne_RALSAZA.NewLine(1))
                                CzyUwagiBledyPrzeniesienia = True
                            End If
                            ' Either document may be Nothing when the pairing check failed, so
                            ' each one is closed only if it was loaded.
                            If Not fGT Is Nothing Then fGT.Zamknij()
                            If Not fNav Is Nothing Then fNav.Zamknij()
                        End If

                        ' ktno counts every record, including skipped ones. For example, with
                        ' LiczZapisow 9, after the first record ktno is 2, so Int(2 / 9 * 90) = 20
                        ' plus 10 shows 30 %.
                        ktno += 1

                        If LiczZapisow <> 0 Then
                            Procent = CInt(Int(ktno / LiczZapisow * 90))
                        Else
                            Procent = 90
                        End If
                        If Procent > 90 Then Procent = 90
                        Procent += 10
                        Me.ProgressBar.Value = Procent
                        LogProcent(Procent)
                        If Procent Mod 5 <> 0 Then
                            Me.MainStatusStrip.Refresh()
                            System.Windows.Forms.Application.DoEvents()
                        End If
                    Next

                    ' The final 100 % is set explicitly because the loop's cap stops at 100 only
                    ' when ktno reaches LiczZapisow.
                    Me.ProgressBar.Value = 100
                    LogProcent(100)
                    Me.MainStatusStrip.Refresh()
                    System.Windows.Forms.Application.DoEvents()
                Else
                    '' nie zapisujemy żadnych rozrachnkow
                    dkrDst.Zamknij()
                End If

                ' "Koniec" is logged after both the settlement path and the path that skips
                ' settlement.
                LogResult(Wspolne_RALSAZA.NewLine(1) & "Koniec")
                If CzyUwagiBledyPrzeniesienia Then
                    LogResultRTF(Wspolne_RALSAZA.NewLine(1) & Wspolne_RALSAZA.NewLine(1) & "<b><r>UWAGA !!!!</r></b> Wystąpiły błędy lub uwagi do przenoszonych danych. Proszę sprawdzić LOG")
                End If

            Catch ex As Exception
                ' A settlement failure is logged here without setting CzyUwagiBledyPrzeniesienia.
                Wspolne_RALSAZA.blad("Błąd automatycznego rozliczania rozrachunków", ex)
                LogResultRTF(Wspolne_RALSAZA.NewLine(1) & "     <b><r>BŁĄD</r></b> automatycznego rozliczania rozrachunków !!!")
            End Try

        Else
            '' przerwano
            dkrDst.Zamknij()
        End If

        ' LogPrzyciski is called before the wait below, on both the normal and the cancelled path.
        LogPrzyciski()

        ' ProcentOstatni is reused as a tick counter. Messages are pumped on every 4th 500 ms
        ' sleep, so the form responds about every 2 seconds until bgwLogResult_work is cleared.
        ProcentOstatni = 0
        While bgwLogResult_work
            System.Threading.Thread.Sleep(500)
            ProcentOstatni += 1
            If ProcentOstatni = 4 Then
                System.Windows.Forms.Application.DoEvents()
                ProcentOstatni = 0
            End If
        End While

        ProgressBar.Visible = False

        ' Reaching this line means the entry was prepared; the log and CzyUwagiBledyPrzeniesienia
        ' carry any later problems.
        Return True

    End Function

    ''' <summary>
    ''' Replaces only the last ordinal occurrence of Stary in Tekst and returns Tekst unchanged when
    ''' Stary is absent. For example, "212-1-12" with Stary "12" and Nowy "77" gives "212-1-77". A
    ''' plain Replace would also change the "12" inside "212".
    ''' </summary>
    Private Shared Function ZamienOstatnie(ByVal Tekst As String, ByVal Stary As String, ByVal Nowy As String) As String
        If String.IsNullOrEmpty(Stary) Then Return Tekst.Replace(Stary, Nowy)
        ' The ordinal comparison matches account digits exactly, without culture rules.
        Dim poz As Integer = Tekst.LastIndexOf(Stary, StringComparison.Ordinal)
        If poz < 0 Then Return Tekst
        Return Tekst.Substring(0, poz) & Nowy & Tekst.Substring(poz + Stary.Length)
    End Function

End Class
