' Copies one contractor record from a source database into the contractor object oKhN, which the
' caller supplies and which is tied to a target database, then saves it and returns the new
' identifier or -1. Plain properties are copied only when the source value is not DBNull.
' Dictionary references (group, payment term, caretaker, country, discount, features) are carried
' over by name: the name is read from the old database through SqlConnOld and resolved to a target
' ID with PodajKatCh over SqlConnNew. Phones, bank accounts and e-mails are recreated entry by
' entry, and progress and errors are reported through LogResult and blad.
Imports System.Data.SqlClient
Imports System.Math
Imports CynoZa.Wspolne_RALSAZA
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Parametr oKh jest to kontrahent z którego kopiujemy dane,
    'Parameter oKhN jest to kontrahent do którego kopiujemy dane,
    Private Function KopiowanieKontrahenta(ByRef oKh As InsERT.Kontrahent, ByRef oKhN As InsERT.Kontrahent, ByVal SqlConnOld As SqlConnection, ByVal SqlConnNew As SqlConnection) As Integer

        ' Result holder: it stays -1 unless Zapisz succeeds, so the caller can treat -1 as "not
        ' created" whichever step failed.
        Dim NowyKontrahent As Integer = -1
        Try


            ' The delivery-address flag is copied first, and the address fields below are copied
            ' only when the source flag is True, so a contractor without a delivery address copies
            ' none of those fields.
            If Not IsDBNull(oKh.AdresDostawy) Then oKhN.AdresDostawy = oKh.AdresDostawy
            If oKh.AdresDostawy = True Then
                If Not IsDBNull(oKh.AdrDostKodPocztowy) Then oKhN.AdrDostKodPocztowy = oKh.AdrDostKodPocztowy
                If Not IsDBNull(oKh.AdrDostMiejscowosc) Then oKhN.AdrDostMiejscowosc = oKh.AdrDostMiejscowosc
                If Not IsDBNull(oKh.AdrDostNazwa) Then oKhN.AdrDostNazwa = oKh.AdrDostNazwa
                If Not IsDBNull(oKh.AdrDostNrDomu) Then oKhN.AdrDostNrDomu = oKh.AdrDostNrDomu
                If Not IsDBNull(oKh.AdrDostNrLokalu) Then oKhN.AdrDostNrLokalu = oKh.AdrDostNrLokalu
                If Not IsDBNull(oKh.AdrDostPanstwo) Then oKhN.AdrDostPanstwo = oKh.AdrDostPanstwo
                If Not IsDBNull(oKh.AdrDostUlica) Then oKhN.AdrDostUlica = oKh.AdrDostUlica
                If Not IsDBNull(oKh.AdrDostWojewodztwo) Then oKhN.AdrDostWojewodztwo = oKh.AdrDostWojewodztwo

            End If
            If Not IsDBNull(oKh.CentrumKart) Then oKhN.CentrumKart = oKh.CentrumKart

            If Not IsDBNull(oKh.CentrumRat) Then oKhN.CentrumRat = oKh.CentrumRat

            If Not IsDBNull(oKh.CrmAdresKorespondencyjny) Then oKhN.CrmAdresKorespondencyjny = oKh.CrmAdresKorespondencyjny
            ' Same pattern as the delivery address: correspondence fields are copied only when the
            ' source marks a correspondence address as used.
            If oKh.CrmAdresKorespondencyjny Then

                If Not IsDBNull(oKh.CrmKodPocztowy) Then oKhN.CrmKodPocztowy = oKh.CrmKodPocztowy

                If Not IsDBNull(oKh.CrmMiejscowosc) Then oKhN.CrmMiejscowosc = oKh.CrmMiejscowosc

                If Not IsDBNull(oKh.CrmNazwa) Then oKhN.CrmNazwa = oKh.CrmNazwa
                If Not IsDBNull(oKh.CrmNrDomu) Then oKhN.CrmNrDomu = oKh.CrmNrDomu

                If Not IsDBNull(oKh.CrmNrLokalu) Then oKhN.CrmNrLokalu = oKh.CrmNrLokalu

                If Not IsDBNull(oKh.CrmOsobaKontaktowa) Then oKhN.CrmOsobaKontaktowa = oKh.CrmOsobaKontaktowa

                If Not IsDBNull(oKh.CrmPanstwo) Then oKhN.CrmPanstwo = oKh.CrmPanstwo
                If Not IsDBNull(oKh.CrmRodzajKontaktu) Then oKhN.CrmRodzajKontaktu = oKh.CrmRodzajKontaktu
                If Not IsDBNull(oKh.CrmUlica) Then oKhN.CrmUlica = oKh.CrmUlica
                If Not IsDBNull(oKh.CrmWojewodztwo) Then oKhN.CrmWojewodztwo = oKh.CrmWojewodztwo
            End If
            ' The consent flags sit outside the If above, so they are copied even when the source
            ' has no correspondence address.
            If Not IsDBNull(oKh.CrmZgodaEmail) Then oKhN.CrmZgodaEmail = oKh.CrmZgodaEmail
            If Not IsDBNull(oKh.CrmZgodaMarketing) Then oKhN.CrmZgodaMarketing = oKh.CrmZgodaMarketing
            If Not IsDBNull(oKh.CrmZgodaOsobowe) Then oKhN.CrmZgodaOsobowe = oKh.CrmZgodaOsobowe
            If Not IsDBNull(oKh.CrmZgodaOsoboweId) Then oKhN.CrmZgodaOsoboweId = oKh.CrmZgodaOsoboweId

            If Not IsDBNull(oKh.DataOkolicznosciowa) Then oKhN.DataOkolicznosciowa = oKh.DataOkolicznosciowa

            If Not IsDBNull(oKh.DataPozyskania) Then oKhN.DataPozyskania = oKh.DataPozyskania

            If Not IsDBNull(oKh.Domena) Then oKhN.Domena = oKh.Domena

            If Not IsDBNull(oKh.EFakturyData) Then oKhN.EFakturyData = oKh.EFakturyData

            If Not IsDBNull(oKh.EFakturyZgoda) Then oKhN.EFakturyZgoda = oKh.EFakturyZgoda

            If Not IsDBNull(oKh.GaduGadu) Then oKhN.GaduGadu = oKh.GaduGadu

            If Not IsDBNull(oKh.GotowkaProcent) Then oKhN.GotowkaProcent = oKh.GotowkaProcent

            ' Dictionary IDs are not copied directly, because the same entry may have a different
            ' ID in the target database. The name is the key instead. For example, source group 7
            ' named "Hurt" is resolved by name in the target, and that ID is stored. If the read
            ' fails, the name is blank, or the resolved ID is not positive, oKhN keeps whatever
            ' group it already had.
            If Not IsDBNull(oKh.GrupaId) Then
                Dim GrupaNazwa As String = ""
                Dim GrupaId As Integer = -1
                ' CInt forces the ID into an integer before it is concatenated, so the SQL text
                ' always carries a plain number. GrupaNazwa is used only when sql_Select_Value
                ' returns True.
                If sql_Select_Value(SqlConnOld, True, GrupaNazwa, "SELECT grk_id, grk_nazwa FROM dbo.sl_GrupaKh WHERE grk_id=" & CInt(oKh.GrupaId).ToString, "grk_nazwa", "Błąd sprawdzania Nazwy Grupy Kontrahenta") Then
                    ' A name that is empty or only spaces skips PodajKatCh and leaves GrupaId at
                    ' -1, so the check below stops the assignment.
                    If GrupaNazwa.Trim.Length > 0 Then GrupaId = PodajKatCh(GrupaNazwa, EnumKatCecha.GrupaKh, SqlConnNew).ID
                    If GrupaId > 0 Then
                        oKhN.GrupaId = GrupaId
                    End If
                End If
            End If
            If Not IsDBNull(oKh.KartaPlatniczaProcent) Then oKhN.KartaPlatniczaProcent = oKh.KartaPlatniczaProcent

            If Not IsDBNull(oKh.KodPocztowy) Then oKhN.KodPocztowy = oKh.KodPocztowy

            If Not IsDBNull(oKh.KomunikatOdDnia) Then oKhN.KomunikatOdDnia = oKh.KomunikatOdDnia

            If Not IsDBNull(oKh.KomunikatTekst) Then oKhN.KomunikatTekst = oKh.KomunikatTekst

            If Not IsDBNull(oKh.Komunikat) Then oKhN.Komunikat = oKh.Komunikat

            If Not IsDBNull(oKh.KredytKupiecki) Then oKhN.KredytKupiecki = oKh.KredytKupiecki

            If Not IsDBNull(oKh.KredytKupieckiProcent) Then oKhN.KredytKupieckiProcent = oKh.KredytKupieckiProcent

            If Not IsDBNull(oKh.KredytKupieckiTerminId) Then

                Dim TerminPlatnosciNazwa As String = ""
                Dim TerminPlatnosciId As Integer = -1

                ' The payment term is translated through the name in sl_FormaPlatnosci, in the
                ' same way as the group, and under the EnumKatCecha.FormaPlatnosci category.
                If sql_Select_Value(SqlConnOld, True, TerminPlatnosciNazwa, "SELECT fp_id, fp_nazwa FROM dbo.sl_FormaPlatnosci WHERE fp_id=" & CInt(oKh.KredytKupieckiTerminId).ToString, "fp_nazwa", "Błąd sprawdzania Formy Płatności") Then
                    If TerminPlatnosciNazwa.Trim.Length > 0 Then TerminPlatnosciId = PodajKatCh(TerminPlatnosciNazwa, EnumKatCecha.FormaPlatnosci, SqlConnNew).ID
                    If TerminPlatnosciId > 0 Then
                        oKhN.KredytKupieckiTerminId = TerminPlatnosciId
                    End If
                End If

            End If

            If Not IsDBNull(oKh.KredytMaksLiczbaDniSpoznienia) Then oKhN.KredytMaksLiczbaDniSpoznienia = oKh.KredytMaksLiczbaDniSpoznienia

            If Not IsDBNull(oKh.KredytMaksLiczbaDokumentow) Then oKhN.KredytMaksLiczbaDokumentow = oKh.KredytMaksLiczbaDokumentow

            If Not IsDBNull(oKh.KredytMaksWartosc) Then oKhN.KredytMaksWartosc = oKh.KredytMaksWartosc

            If Not IsDBNull(oKh.KredytMaksWartoscDokumentu) Then oKhN.KredytMaksWartoscDokumentu = oKh.KredytMaksWartoscDokumentu

            If Not IsDBNull(oKh.KredytRatalnyProcent) Then oKhN.KredytRatalnyProcent = oKh.KredytRatalnyProcent

            If Not IsDBNull(oKh.LiczbaPracownikow) Then oKhN.LiczbaPracownikow = oKh.LiczbaPracownikow

            If Not IsDBNull(oKh.Miejscowosc) Then oKhN.Miejscowosc = oKh.Miejscowosc

            If Not IsDBNull(oKh.Nazwa) Then oKhN.Nazwa = oKh.Nazwa

            If Not IsDBNull(oKh.NazwaPelna) Then oKhN.NazwaPelna = oKh.NazwaPelna

            If Not IsDBNull(oKh.NIP) Then oKhN.NIP = oKh.NIP

            If Not IsDBNull(oKh.NrDomu) Then oKhN.NrDomu = oKh.NrDomu

            If Not IsDBNull(oKh.NrLokalu) Then oKhN.NrLokalu = oKh.NrLokalu

            If Not IsDBNull(oKh.OdbiorcaDetaliczny) Then oKhN.OdbiorcaDetaliczny = oKh.OdbiorcaDetaliczny

            If Not IsDBNull(oKh.OpiekunId) Then
                Dim NazwaPersonelu As String = ""
                Dim PersonelId As Integer = -1

                ' The key is built in SQL as surname, one space, then first name, trimmed at both
                ' ends. The personnel entry in the target is therefore looked up under that exact
                ' form, not first name first.
                If sql_Select_Value(SqlConnOld, True, NazwaPersonelu, "SELECT uz_id, LTRIM (RTRIM (uz_Nazwisko+' '+uz_Imie)) as uz_nazwa FROM dbo.pd_Uzytkownik WHERE uz_id=" & CInt(oKh.OpiekunId).ToString, "uz_nazwa", "Błąd sprawdzania Nazwy Użytkownika") Then
                    If NazwaPersonelu.Trim.Length > 0 Then PersonelId = PodajKatCh(NazwaPersonelu, EnumKatCecha.Personel, SqlConnNew).ID

                    If PersonelId > 0 Then
                        oKhN.OpiekunId = PersonelId
                    End If
                End If
            End If

            ' Osoba is written only when the source value is True; a False source leaves the
            ' target's own value. First and last name are copied only for such person contractors.
            If Not IsDBNull(oKh.Osoba) Then
                If oKh.Osoba Then
                    oKhN.Osoba = oKh.Osoba
                    If Not IsDBNull(oKh.OsobaImie) Then oKhN.OsobaImie = oKh.OsobaImie
                    If Not IsDBNull(oKh.OsobaNazwisko) Then oKhN.OsobaNazwisko = oKh.OsobaNazwisko
                End If
            End If


            If Not IsDBNull(oKh.Panstwo) Then

                Dim NazwaKraju As String = ""
                Dim KrajId As Integer = -1

                ' The country is stored as a dictionary ID and is translated by its sl_Panstwo
                ' name like the other lookups; an unresolved country leaves the target's country
                ' untouched.
                If sql_Select_Value(SqlConnOld, True, NazwaKraju, "SELECT pa_id, pa_nazwa FROM dbo.sl_Panstwo WHERE pa_id=" & CInt(oKh.Panstwo).ToString, "pa_nazwa", "Błąd sprawdzania Nazwy Państwa") Then
                    If NazwaKraju.Trim.Length > 0 Then KrajId = PodajKatCh(NazwaKraju, EnumKatCecha.Panstwo, SqlConnNew).ID
                    If KrajId > 0 Then
                        oKhN.Panstwo = KrajId
                    End If
                End If

            End If

            If Not IsDBNull(oKh.PodatekAkcyzowy) Then oKhN.PodatekAkcyzowy = oKh.PodatekAkcyzowy

            If Not IsDBNull(oKh.PodatnikVatUE) Then oKhN.PodatnikVatUE = oKh.PodatnikVatUE

            If Not IsDBNull(oKh.Pole1) Then oKhN.Pole1 = oKh.Pole1

            If Not IsDBNull(oKh.Pole2) Then oKhN.Pole2 = oKh.Pole2

            If Not IsDBNull(oKh.Pole3) Then oKhN.Pole3 = oKh.Pole3

            If Not IsDBNull(oKh.Pole4) Then oKhN.Pole4 = oKh.Pole4

            If Not IsDBNull(oKh.Pole5) Then oKhN.Pole5 = oKh.Pole5

            If Not IsDBNull(oKh.Pole6) Then oKhN.Pole6 = oKh.Pole6

            If Not IsDBNull(oKh.Pole7) Then oKhN.Pole7 = oKh.Pole7

            If Not IsDBNull(oKh.Pole8) Then oKhN.Pole8 = oKh.Pole8

            ' These two flags are not read from oKh; every copy sets both to True before the save
            ' at Zapisz.
            oKhN.PowielNIPBezUI = True
            oKhN.PowielPESELBezUI = True

            If Not IsDBNull(oKh.Powitanie) Then oKhN.Powitanie = oKh.Powitanie

            If Not IsDBNull(oKh.PrzelewProcent) Then oKhN.PrzelewProcent = oKh.PrzelewProcent

            If Not IsDBNull(oKh.RabatPrzySprzedazyId) Then
                Dim RabatNazwa As String = ""
                Dim RabatId As Integer = -1

                ' The sales discount follows the same name-to-ID translation through sl_Rabat and
                ' the Rabat category.
                If sql_Select_Value(SqlConnOld, True, RabatNazwa, "SELECT rt_id, rt_nazwa FROM dbo.sl_Rabat WHERE rt_id=" & CInt(oKh.RabatPrzySprzedazyId).ToString, "rt_nazwa", "Błąd sprawdzania Nazwy Rabatu") Then
                    If RabatNazwa.Trim.Length > 0 Then RabatId = PodajKatCh(RabatNazwa, EnumKatCecha.Rabat, SqlConnNew).ID
                    If RabatId > 0 Then
                        oKhN.RabatPrzySprzedazyId = RabatId
                    End If
                End If
            End If

            If Not IsDBNull(oKh.REGON) Then oKhN.REGON = oKh.REGON

            If Not IsDBNull(oKh.Skype) Then oKhN.Skype = oKh.Skype

            If Not IsDBNull(oKh.Symbol) Then oKhN.Symbol = oKh.Symbol

            If Not IsDBNull(oKh.Typ) Then oKhN.Typ = oKh.Typ

            If Not IsDBNull(oKh.Ulica) Then oKhN.Ulica = oKh.Ulica

            If Not IsDBNull(oKh.Upowaznienie) Then oKhN.Upowaznienie = oKh.Upowaznienie

            If Not IsDBNull(oKh.UpowaznienieOd) Then oKhN.UpowaznienieOd = oKh.UpowaznienieOd

            If Not IsDBNull(oKh.UpowaznienieOsoba) Then oKhN.UpowaznienieOsoba = oKh.UpowaznienieOsoba

            If Not IsDBNull(oKh.Uwagi) Then oKhN.Uwagi = oKh.Uwagi

            If Not IsDBNull(oKh.WlascicielDowodDataWydania) Then oKhN.WlascicielDowodDataWydania = oKh.WlascicielDowodDataWydania

            If Not IsDBNull(oKh.WlascicielDowodNumer) Then oKhN.WlascicielDowodNumer = oKh.WlascicielDowodNumer

            If Not IsDBNull(oKh.WlascicielDowodOrganWydajacy) Then oKhN.WlascicielDowodOrganWydajacy = oKh.WlascicielDowodOrganWydajacy

            If Not IsDBNull(oKh.WlascicielPesel) Then oKhN.WlascicielPesel = oKh.WlascicielPesel

            If Not IsDBNull(oKh.Wojewodztwo) Then oKhN.Wojewodztwo = oKh.Wojewodztwo

            If Not IsDBNull(oKh.WWW) Then oKhN.WWW = oKh.WWW

            If Not IsDBNull(oKh.Zdjecie) Then oKhN.Zdjecie = oKh.Zdjecie

            ' ZrodloPozyskaniaId is copied as the raw ID, without the name lookup used above, so
            ' the value written is the one from the source database.
            If Not IsDBNull(oKh.ZrodloPozyskaniaId) Then oKhN.ZrodloPozyskaniaId = oKh.ZrodloPozyskaniaId
            Dim Cecha As InsERT.KhCecha
            ' Each source feature is translated by its sl_CechaKh name and added by its target ID.
            ' Unresolved features are logged and skipped, so one missing feature does not stop the
            ' copy. The logged name may be empty when the read did not return one.
            For Each Cecha In oKh.Cechy
                Dim CechaNazwa As String = ""
                Dim CechaId As Integer = -1

                If sql_Select_Value(SqlConnOld, True, CechaNazwa, "SELECT ckh_id, ckh_nazwa FROM dbo.sl_CechaKh WHERE ckh_id=" & CInt(Cecha.Id).ToString, "ckh_nazwa", "Błąd sprawdzania Nazwy Cechy") Then
                    If CechaNazwa.Trim.Length > 0 Then CechaId = PodajKatCh(CechaNazwa, EnumKatCecha.CechaKh, SqlConnNew).ID
                End If
                ' CechaId stays -1 both when the read fails and when the name is blank, so both
                ' cases end in the "not found" log line.
                If CechaId > 0 Then
                    oKhN.Cechy.Dodaj(CechaId)
                    LogResult("   Cecha: " & CechaNazwa & " OK" & NewLine(1))
                Else
                    LogResult("   Nie znaleziono cechy kontrahentów: " & CechaNazwa & NewLine(1))
                End If
            Next

            Dim wTel As InsERT.KhTelefon
            For Each wTel In oKh.Telefony
                ' Dodaj creates the phone entry from the source name, and the properties below
                ' then overwrite it field by field, including Nazwa again. The Podstawowy flag is
                ' carried over as the source has it.
                Dim KhTel As InsERT.KhTelefon = oKhN.Telefony.Dodaj(wTel.Nazwa)

                KhTel.Podstawowy = wTel.Podstawowy
                KhTel.Nazwa = wTel.Nazwa
                KhTel.Numer = wTel.Numer
                KhTel.Typ = wTel.Typ
            Next

            Dim wRachunek As InsERT.KhRachunek
            For Each wRachunek In oKh.Rachunki
                ' Bank accounts are created keyed by the account number, then get the bank and the
                ' Podstawowy flag from the source entry.
                Dim KhRach As InsERT.KhRachunek = oKhN.Rachunki.Dodaj(wRachunek.Numer)
                KhRach.Bank = wRachunek.Bank
                KhRach.Podstawowy = wRachunek.Podstawowy
                KhRach.Numer = wRachunek.Numer
            Next

            Dim wEmail As InsERT.KhEmail
            For Each wEmail In oKh.Emaile
                ' E-mail entries are created from the address, then get their Rodzaj and
                ' Podstawowy flag. As with phones and accounts, every source entry is added to
                ' oKhN.
                Dim KhEmail As InsERT.KhEmail = oKhN.Emaile.Dodaj(wEmail.Email)
                KhEmail.Podstawowy = wEmail.Podstawowy
                KhEmail.Rodzaj = wEmail.Rodzaj
                KhEmail.Email = wEmail.Email
            Next

            ' The save has its own Try, so a save failure is logged with its own message and is
            ' not also reported by the outer handler. NowyKontrahent keeps -1 in that case.
            Try
                oKhN.Zapisz()
                ' Identifikator is read only after Zapisz returns without an exception; that value
                ' is what the function returns.
                NowyKontrahent = oKhN.Identyfikator
                LogResult("   Kontrahent Dodany Poprawnie" & NewLine(1))
            Catch ex As Exception
                blad("Błąd zapisu kontrahenta", ex)
                LogResult("   BŁĄD !!!! Zapisu kontrahenta" & NewLine(1))

            End Try


        Catch ex As Exception
            ' The outer handler catches any exception raised while copying, before the save is
            ' reached, such as a failing lookup or a property setter. It resets the result to -1.
            blad("Błąd dodania kontrahenta", ex)
            LogResult("   BŁĄD !!!! Dodatnia kontrahenta")
            NowyKontrahent = -1
        End Try
        ' The result is the target identifier after a successful save, and -1 in every failure
        ' path above.
        Return NowyKontrahent


    End Function


End Class
