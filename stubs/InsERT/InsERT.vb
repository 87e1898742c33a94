' Stand-in for the Sfera COM objects of InsERT GT (Subiekt GT, Rewizor GT, Navireo): plain objects with only
' the members CynoZa calls. Nothing starts or reaches a program; objects keep what is set and added.

' DokFinTypEnum: the numbers the code reads from nzf_Typ.
Public Enum ProduktEnum
    gtaProduktSubiekt
    gtaProduktRewizor
    gtaProduktNavireo
End Enum
Public Enum AutentykacjaEnum
    gtaAutentykacjaWindows
    gtaAutentykacjaMieszana
End Enum
Public Enum DokFinTypEnum
    gtaDokFinTypKP = 17
    gtaDokFinTypKW = 18
    gtaDokFinTypBP = 19
    gtaDokFinTypBW = 20
    gtaDokFinTypNal = 39
    gtaDokFinTypZob = 40
    gtaDokFinTypSplNal = 41
    gtaDokFinTypSplZob = 42
    gtaDokFinTypRozKursDodat
    gtaDokFinTypRozKursUjemn
End Enum
Public Enum DokFinObiektTypEnum
    gtaDokFinObiektKontrahent
End Enum
Public Enum DokFinZrodloEnum
    gtaDokFinZrodloBO
End Enum
Public Enum WalutaRodzajKursuEnum
    gtaWalutaKursZakup
    gtaWalutaKursSredni
    gtaWalutaKursSprzedaz
End Enum
Public Enum OdsetkiTypEnum
    gtaOdsetkiUstawowe
    gtaOdsetkiWlasne
End Enum
Public Enum RozStatusSciagalnosciEnum
    gtaRozNiesciagalny
End Enum
Public Enum DekretStronaKontaEnum
    gtaStronaWn
    gtaStronaMa
End Enum
Public Enum DekretPowiazanieVATEnum
    gtaDkrPowVATBrak
End Enum
Public Enum DekretKontrolaBilansowaniaEnum
    gtaDkrKontrolaBilansCalyDekret
End Enum
Public Enum SubiektDokumentStatusEnum
    gtaSubiektDokumentStatusOdlozony
    gtaSubiektDokumentStatusWywolany
    gtaSubiektDokumentStatusWywolanyNa
End Enum
Public Enum KontrahentTypEnum
    gtaKontrahentTypOdbiorca
    gtaKontrahentTypDostawca
    gtaKontrahentTypDostOdb
End Enum
Public Enum KontrahentParamWyszukEnum
    gtaKontrahentWgSymbolu
End Enum
Public Enum TowarParamWyszukEnum
    gtaTowarWgIdentyfikatora
End Enum
Public Enum TelefonTypEnum
    gtaTelefonTypSluzbowy
End Enum
Public Enum OznaczenieTowJpkVatEnum
    gtaOznaczenieTowJpkVatBrak
End Enum
''' <summary>Objects kept by Identyfikator (number keys) or by the key member Pole (text keys); Item from 1.</summary>
Public Class Kolekcja(Of T As New)
    Implements IEnumerable
    Protected ReadOnly Lista As New List(Of T)
    Private ReadOnly Pole As String
    Public Sub New(Optional pole As String = Nothing)
        Me.Pole = pole
    End Sub
    Public ReadOnly Property Liczba As Integer
        Get
            Return Lista.Count
        End Get
    End Property
    Default Public ReadOnly Property Item(indeks As Object) As T
        Get
            Return Lista(CInt(indeks) - 1)
        End Get
    End Property
    Public Function Dodaj(Optional wartosc As Object = Nothing) As T
        Dim el As New T
        If Pole IsNot Nothing Then CallByName(el, Pole, CallType.Let, wartosc)
        If TypeOf el Is Obiekt Then CObj(el).Identyfikator = Lista.Count + 1
        Lista.Add(el)
        Return el
    End Function
    Public Function Istnieje(klucz As Object) As Boolean
        Return Lista.Exists(Function(el) Pasuje(el, klucz))
    End Function
    Public Function Wczytaj(klucz As Object) As T
        If Not Istnieje(klucz) Then Throw New ArgumentException("Nie znaleziono: " & CStr(klucz))
        Return Lista.Find(Function(el) Pasuje(el, klucz))
    End Function
    Private Function Pasuje(el As T, klucz As Object) As Boolean
        Return If(TypeOf klucz Is String, CallByName(el, Pole, CallType.Get) = klucz, CObj(el).Identyfikator = klucz)
    End Function
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Lista.GetEnumerator()
    End Function
End Class

Public Class Obiekt
    Public Identyfikator As Object
    ''' <summary>
    ''' Empty body: nothing is written, whereas Sfera's Zapisz saves the object to the database;
    ''' objects here live only in the in-memory lists.
    ''' </summary>
    Public Sub Zapisz()
    End Sub
    Public Sub Zamknij()
    End Sub
End Class

Public Class GT
    Public Produkt As ProduktEnum
    Public Autentykacja As AutentykacjaEnum
    Public Serwer, Baza, Uzytkownik, UzytkownikHaslo, [Operator], OperatorHaslo As String
    ''' <summary>Gives the program object of Produkt; its Baza holds an unopened connection to Serwer/Baza.</summary>
    Public Function Uruchom(Optional dopasuj As Integer = 0, Optional tryb As Integer = 0) As Object
        ' dopasuj, tryb, Operator and OperatorHaslo are never read, so no operator login is
        ' checked, unlike Sfera.
        Dim p As ProgramGT = If(Produkt = ProduktEnum.gtaProduktSubiekt, New Subiekt, If(Produkt = ProduktEnum.gtaProduktRewizor, CType(New Rewizor, ProgramGT), New Navireo))
        p.Baza.PolaczenieAdoNet4_0 = New Data.SqlClient.SqlConnection("Server=" & Serwer & ";Database=" & Baza & If(Autentykacja = AutentykacjaEnum.gtaAutentykacjaWindows, ";Integrated Security=SSPI", ";User ID=" & Uzytkownik & ";Password=" & UzytkownikHaslo))
        Return p
    End Function
End Class

''' <summary>What Subiekt, Rewizor and Navireo share.</summary>
Public Class ProgramGT
    Public ReadOnly Baza As New BazaGT, Okno As New OknoGT, RokObrotowy As New RokObrotowyGT
    Public ReadOnly KontrahenciManager As New KontrahenciManager, TowaryManager As New TowaryManager,
        PlanKontManager As New PlanKontManager, FinManager As New FinDokumenty, DekretyManager As New DekretyManager,
        SuDokumentyManager As New SuDokumentyManager, BilansOtwarcia As New BilansOtwarcia
    Public PodmiotNazwa, MagazynId As Object
    Public Sub Zakoncz()
    End Sub
End Class
Public Class Subiekt
    Inherits ProgramGT
    Public WersjaTekst As Object
End Class
Public Class Rewizor
    Inherits ProgramGT
    Public Wersja As Object
End Class
Public Class Navireo
    Inherits ProgramGT
End Class

Public Class BazaGT
    Public PolaczenieAdoNet4_0 As Object
End Class
Public Class OknoGT
    Public Widoczne As Boolean
    Public Tytul As String
    Public Sub Aktywuj()
    End Sub
End Class
Public Class RokObrotowyGT
    Public Identyfikator, Symbol, DataOd As Object
    Public Sub Zmien(id As Object)
        Identyfikator = id
    End Sub
End Class

Public Class KontrahenciManager
    Inherits Kolekcja(Of Kontrahent)
    Public Sub New()
        MyBase.New("Symbol")
    End Sub
    Public Function DodajKontrahenta() As Kontrahent
        Return Dodaj()
    End Function
    Public Function WczytajKontrahenta(klucz As Object) As Kontrahent
        Return Wczytaj(klucz)
    End Function
    Public Function WczytajKontrahentaWg(klucz As Object, wg As KontrahentParamWyszukEnum) As Kontrahent
        ' The search mode is ignored: a text key is matched with Symbol and any other key with
        ' Identyfikator, whereas Sfera searches by the mode given.
        Return Wczytaj(klucz)
    End Function
    Public Function IstniejeWg(klucz As Object, wg As KontrahentParamWyszukEnum) As Boolean
        Return Istnieje(klucz)
    End Function
End Class

Public Class TowaryManager
    Inherits Kolekcja(Of Towar)
    Public Sub New()
        MyBase.New("Symbol")
    End Sub
    Public Function DodajTowar() As Towar
        Return Dodaj()
    End Function
    Public Function DodajUsluge() As Towar
        Return Dodaj()
    End Function
    Public Function DodajOpakowanie() As Towar
        Return Dodaj()
    End Function
    Public Function DodajKomplet() As Towar
        Return Dodaj()
    End Function
    Public Function WczytajTowar(klucz As Object) As Towar
        Return Wczytaj(klucz)
    End Function
    Public Function WczytajTowarWg(klucz As Object, wg As TowarParamWyszukEnum) As Towar
        ' As in WczytajKontrahentaWg, wg is ignored.
        Return Wczytaj(klucz)
    End Function
End Class

Public Class PlanKontManager
    Inherits Kolekcja(Of Konto)
    Public Sub New()
        MyBase.New("Numer")
    End Sub
    Public Function WczytajKonto(numer As Object) As Konto
        Return Wczytaj(numer)
    End Function
End Class

''' <summary>A program's FinManager, and the settlements of one side of a BOPozycja.</summary>
Public Class FinDokumenty
    Inherits Kolekcja(Of FinDokument)
    Public Function DodajRozrachunek(typ As DokFinTypEnum) As FinDokument
        Return DodajTypu(typ)
    End Function
    Public Function DodajSplate(typ As DokFinTypEnum) As FinDokument
        Return DodajTypu(typ)
    End Function
    Public Function DodajRozniceKursowa(typ As DokFinTypEnum) As FinDokument
        Return DodajTypu(typ)
    End Function
    Private Function DodajTypu(typ As DokFinTypEnum) As FinDokument
        Dim d As FinDokument = Dodaj()
        d.Typ = typ
        Return d
    End Function
    Public Function WczytajDokument(id As Object) As FinDokument
        Return Wczytaj(id)
    End Function
    Public Sub Odlacz(id As Object)
        Lista.Remove(Wczytaj(id))
    End Sub
End Class

Public Class DekretyManager
    Inherits Kolekcja(Of Dekret)
    Public Function DodajDekret(Optional rejestrId As Object = Nothing) As Dekret
        Return Dodaj()
    End Function
    Public Function WczytajDokument(id As Object) As Dekret
        Return Wczytaj(id)
    End Function
End Class

Public Class SuDokumentyManager
    Inherits Kolekcja(Of SuDokument)
    Public Function DodajPW() As SuDokument
        Return Dodaj()
    End Function
    Public Function WczytajDokument(id As Object) As SuDokument
        Return Wczytaj(id)
    End Function
    ''' <summary>
    ''' Both bodies are empty, so the document's stock effect is neither deferred nor triggered as
    ''' it is in Sfera.
    ''' </summary>
    Public Sub SkutekMagazynowyOdloz(id As Object)
    End Sub
    Public Sub SkutekMagazynowyWywolaj(id As Object)
    End Sub
End Class

Public Class Kontrahent
    Inherits Obiekt
    Public ReadOnly Telefony As New Kolekcja(Of KhTelefon)("Nazwa"), Rachunki As New Kolekcja(Of KhRachunek)("Numer"),
        Emaile As New Kolekcja(Of KhEmail)("Email"), Cechy As New Kolekcja(Of KhCecha)("Id")
    Public AdrDostKodPocztowy, AdrDostMiejscowosc, AdrDostNazwa, AdrDostNrDomu, AdrDostNrLokalu, AdrDostPanstwo,
        AdrDostUlica, AdrDostWojewodztwo, AdresDostawy, Aktywny, AnalitykaDostawcy, AnalitykaOdbiorcy, CentrumKart,
        CentrumRat, CrmAdresKorespondencyjny, CrmKodPocztowy, CrmMiejscowosc, CrmNazwa, CrmNrDomu, CrmNrLokalu,
        CrmOsobaKontaktowa, CrmPanstwo, CrmRodzajKontaktu, CrmUlica, CrmWojewodztwo, CrmZgodaEmail,
        CrmZgodaMarketing, CrmZgodaOsobowe, CrmZgodaOsoboweId, DataOkolicznosciowa, DataPozyskania, Domena,
        EFakturyData, EFakturyZgoda, GaduGadu, GotowkaProcent, GrupaId, KartaPlatniczaProcent, KodPocztowy,
        Komunikat, KomunikatOdDnia, KomunikatTekst, KredytKupiecki, KredytKupieckiProcent, KredytKupieckiTerminId,
        KredytMaksLiczbaDniSpoznienia, KredytMaksLiczbaDokumentow, KredytMaksWartosc, KredytMaksWartoscDokumentu,
        KredytRatalnyProcent, LiczbaPracownikow, Miejscowosc, MoznaEdytowac, NIP, Nazwa, NazwaPelna, NrDomu,
        NrLokalu, OdbiorcaDetaliczny, OpiekunId, Osoba, OsobaImie, OsobaNazwisko, Panstwo, PodatekAkcyzowy,
        PodatnikVatUE, Pole1, Pole2, Pole3, Pole4, Pole5, Pole6, Pole7, Pole8, PowielNIPBezUI, PowielPESELBezUI,
        Powitanie, PoziomCenPrzySprzedazyId, PrzelewProcent, REGON, RabatPrzySprzedazyId, Skype, Symbol, Typ, Ulica,
        Upowaznienie, UpowaznienieOd, UpowaznienieOsoba, Uwagi, WWW, WlascicielDowodDataWydania,
        WlascicielDowodNumer, WlascicielDowodOrganWydajacy, WlascicielPesel, Wojewodztwo, Zdjecie, ZrodloPozyskaniaId As Object
    Public Sub AnalitykaNadaj()
    End Sub
End Class
Public Class KhTelefon
    Public Nazwa, Numer, Podstawowy, Rodzaj, Typ As Object
End Class
Public Class KhRachunek
    Public Numer, Bank, Podstawowy As Object
End Class
Public Class KhEmail
    Public Email, Podstawowy, Rodzaj As Object
End Class
Public Class KhCecha
    Public Id As Object
End Class

Public Class Towar
    Inherits Obiekt
    Public ReadOnly Ceny As New Kolekcja(Of TwCena), KodyKreskowe As New TwKodyKreskowe,
        Zdjecia As New Kolekcja(Of TwZdjecie), Cechy As New Kolekcja(Of KhCecha)("Id"), Miary As New TwMiary
    Public Aktywny, CenaKartotekowa, DoSerwisuAukcyjnego, DoSklepuInternetowego, DoSprzedazyMobilnej, DostawcaId,
        Glebokosc, GrupaId, IntrastatKodWgCN, IntrastatKrajPochodzeniaId, Masa, MoznaEdytowac, Nazwa, NazwaDlaUF,
        Objetosc, Opis, OznaczenieJpkVat, PKWiU, PLU, Pole1, Pole2, Pole3, Pole4, Pole5, Pole6, Pole7, Pole8,
        ProducentId, SWW, SprzedazVatId, StanMin, Symbol, SymbolUDostawcy, Szerokosc,
        TowarObjetyPodzielonaPlatnoscia, Uwagi, WWW, Wysokosc, ZakupVatId As Object
End Class
Public Class TwCena
    Public Nazwa, Netto, Brutto As Object
End Class
Public Class TwKodKreskowy
    Public Kod As Object
End Class
Public Class TwKodyKreskowe
    Inherits Kolekcja(Of TwKodKreskowy)
    Public Podstawowy As Object
    Public Sub New()
        MyBase.New("Kod")
    End Sub
End Class
Public Class TwZdjecie
    Public Glowne As Object
End Class
Public Class TwMiary
    Public Podstawowa As Object
End Class

Public Class SuDokument
    Inherits Obiekt
    Public ReadOnly Pozycje As New Kolekcja(Of SuPozycja), PozycjeBrakujace As New SuPozycjeBrakujace
    Public AutoPrzeliczanie, DataWystawienia, StatusDokumentu, Typ As Object
    ''' <summary>
    ''' Empty body: no totals are recomputed from the items.
    ''' </summary>
    Public Sub Przelicz()
    End Sub
End Class
Public Class SuPozycja
    Public CenaBruttoPrzedRabatem, CenaNettoPrzedRabatem, IloscJm, KodDostawy, Termin As Object
End Class
Public Class SuPozycjeBrakujace
    Public PomijanieRezerwacji As Object
End Class

Public Class FinDokument
    Inherits Obiekt
    Public ReadOnly Rozliczenia As New FinRozliczenia
    Public Data, FlagaNazwa, KategoriaId, Korekta, NumerPelny, Odsetki, OdsetkiStopa, PodzielonaPlatnosc,
        StatusSciagalnosci, TerminPlatnosci, Transakcja, Typ, Waluta, WalutaKurs, WalutaRodzajKursu,
        WartoscBiezacaWaluta, WartoscPoczatkowa, WartoscPoczatkowaWaluta, WartoscVatPoczatkowaWaluta, ZrodloRozrachunku As Object
    Private ReadOnly Powiazane As New Dictionary(Of DokFinObiektTypEnum, Object)
    Public Sub ObiektPowiazanyWstaw(typ As DokFinObiektTypEnum, id As Object)
        Powiazane(typ) = id
    End Sub
    ''' <summary>
    ''' Empty body: the document stays in its collection, whereas Sfera deletes it.
    ''' </summary>
    Public Sub Usun(Optional pytaj As Boolean = False)
    End Sub
End Class
Public Class FinRozliczenia
    Inherits Kolekcja(Of FinDokument)
    Public Sub Rozlicz(dokument As FinDokument, Optional kurs As Object = Nothing)
        ' kurs is ignored and only the pairing is recorded; no amounts change, while Sfera settles
        ' them.
        Lista.Add(dokument)
    End Sub
End Class

Public Class Konto
    Inherits Obiekt
    Public IdElementuKartoteki, IdKartoteki, JestLisciem, Kartotekowe, Nazwa, Numer As Object
End Class

Public Class Dekret
    Inherits Obiekt
    Public ReadOnly Pozycje As New Kolekcja(Of DkrPozycja)("Konto")
    Public DataDekretacji, DataDokumentu, DataOperacji, DokumentZrodlowy, KontrolaBilansowania, NrPelny,
        VatPowiazanieTyp As Object
    ''' <summary>
    ''' Empty body: no window opens, while Sfera shows the dekret.
    ''' </summary>
    Public Sub Wyswietl(Optional modalnie As Boolean = False)
    End Sub
End Class
Public Class DkrPozycja
    Inherits Obiekt
    Public ReadOnly Rozrachunek As New FinDokument
    Public Konto, KwotaMa, KwotaMaWaluta, KwotaWn, Tresc, Waluta, WalutaKurs As Object
    Public ReadOnly Property Lp As Object
        Get
            Return Identyfikator
        End Get
    End Property
    Public Sub PoprawKwote(kwota As Object, strona As DekretStronaKontaEnum)
        If strona = DekretStronaKontaEnum.gtaStronaWn Then KwotaWn = kwota Else KwotaMa = kwota
    End Sub
    Public Sub RozrachunekZmienTyp(typ As DokFinTypEnum)
        Rozrachunek.Typ = typ
    End Sub
End Class

Public Class BilansOtwarcia
    Inherits Obiekt
    Public ReadOnly Pozycje As New Kolekcja(Of BOPozycja)("Konto")
End Class
Public Class BOPozycja
    Private ReadOnly Wn As New FinDokumenty, Ma As New FinDokumenty
    Public ReadOnly Dostawy As New Kolekcja(Of BODostawa)
    Public Konto, KwotaMa, KwotaMaWaluta, KwotaWn, KwotaWnWaluta, Nazwa, PodlegaWycenie, Rozrachunkowe, WalutaKonta,
        WalutaMa, WalutaWn, Walutowe As Object
    ''' <summary>The settlements on the given side.</summary>
    Default Public ReadOnly Property Item(strona As DekretStronaKontaEnum) As FinDokumenty
        Get
            Return If(strona = DekretStronaKontaEnum.gtaStronaWn, Wn, Ma)
        End Get
    End Property
    Public Sub UstawKwoteMaWaluta(waluta As Object, kwota As Object)
        WalutaMa = waluta
        KwotaMaWaluta = kwota
    End Sub
    Public Sub UstawKwoteWnWaluta(waluta As Object, kwota As Object)
        WalutaWn = waluta
        KwotaWnWaluta = kwota
    End Sub
End Class
Public Class BODostawa
    Public Dokument, Kurs, Kwota, NumerPorzadkowy As Object
    ''' <summary>
    ''' Empty body: the delivery stays in Dostawy.
    ''' </summary>
    Public Sub Usun()
    End Sub
End Class
