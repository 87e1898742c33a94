' Declares the data types nested in Form1 and shares them with its other partial parts: value-type
' structures, enums, callback delegate signatures and two import record classes. Nothing here runs
' logic. Every member holds data or fixes a type's shape, and the code elsewhere fills and reads
' the fields. The classes set starting values per field, while the structures leave every field at
' the .NET default.
Imports InsERT

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' As a Structure this is copied on assignment, so changing a returned copy leaves the original
    ''' alone. WynikOperacji starts as False until code sets it.
    ''' </summary>
    Public Structure StrKursWaluty
        Public Kurs As Decimal
        Public LiczbaJednostek As Decimal
        Public WynikOperacji As Boolean
        Public DataKursu As Date
    End Structure
    ''' <summary>
    ''' String fields in this structure start as Nothing, not "". Dates start at Date.MinValue and
    ''' Booleans start as False.
    ''' </summary>
    Public Structure StrRozrachRozl
        Public IdNew As Integer
        Public IdOld As Integer
        Public Kwota As Decimal
        Public KwotaVAT As Decimal
        Public Waluta As String
        Public kur As Decimal
        Public Konto As String
        Public PozLP As Integer
        Public StronaMa As Boolean
        Public Numer As String
        Public DataRoz As Date
        Public TerminPla As Date
        Public Korekta As Boolean
        Public TypRozr As DokFinTypEnum
    End Structure
    ''' <summary>
    ''' The explicit 0 makes BrakBlokadyBazy the value of any field of this enum that was never
    ''' assigned.
    ''' </summary>
    Public Enum RodzajBlokadyBazy
        BrakBlokadyBazy = 0
        TylkoInformacja = 1
        BlokujGdyUzyta = 2
    End Enum
    ''' <summary>
    ''' Brak = 0 is what an unassigned field of this type holds.
    ''' </summary>
    Public Enum RodzajRaportowaniaZakonczenia
        Brak = 0
        MsgBox = 1
        TipShow = 2
    End Enum
    ''' <summary>
    ''' Each delegate fixes only a signature. A target method must take exactly these parameters,
    ''' for example one Integer for DelegateSetProcent.
    ''' </summary>
    Public Delegate Sub DelegateSetProcent(ByVal prc As Integer)
    Public Delegate Sub DelegateSetLog(ByVal opis As String)
    Public Delegate Sub DelegateSetLogRTF(ByVal opis As String, ByVal ToFront As Boolean)
    Public Delegate Sub DelegateSetPrzyciski()
    Public Structure KatResp
        Public ID As Integer
        Public Nazwa As String
    End Structure
    ''' <summary>
    ''' The values run 0 to 15 with no gaps, and CechaTw = 0 is the default of an unassigned field.
    ''' </summary>
    Public Enum EnumKatCecha
        CechaTw = 0
        GrupaTw = 1
        CechaKh = 2
        GrupaKh = 3
        Kategoria = 4
        FormaPlatnosci = 5
        Rabat = 6
        Personel = 7
        Panstwo = 8
        Region = 9
        Branza = 10
        GrupaPr = 11
        CechaPr = 12
        Wojewodztwo = 13
        Gimna = 14
        UrzadSkarbowy = 15
    End Enum


#Region "Zmienne globalne - Transakcje IKachetka/Almax"
    ''' <summary>
    ''' Inside a Structure, Dim declares a Public field, so these members are as visible as the
    ''' Public ones above.
    ''' </summary>
    Public Structure IKT_DefStructKonfliktyPola
        Dim IdGrupy As Integer
        Dim IdPolaGT As Integer
        Dim Ilosc As Integer
        Dim GrupaWymagana As Boolean
        Dim OpisGrupy As String
    End Structure
    Public Structure IKT_DefStructPola
        Dim PoleGT As String
        Dim IdPolaGT As Integer
        Dim MozeSiePowtarzac As Boolean
        Dim WymagaSfera As Boolean
        Dim PoleWymagane As Boolean
    End Structure
#End Region


    ''' <summary>
    ''' A Friend reference type, so instances are shared rather than copied. Each instance gets its
    ''' own new Lists, so a caller can Add to the list fields without a Nothing check.
    ''' </summary>
    Friend Class CImportTowary
        Public twRodzaj As Integer = -1
        Public twSymbol As String = ""
        Public twSymbolOrg As String = ""
        Public twNazwa As String = ""
        Public twOpis As String = ""
        Public twJM As String = ""
        ''' <summary>
        ''' The VAT rate starts at -200D, while the other numeric fields here start at -1. A caller
        ''' must compare against this exact value to detect an unset rate.
        ''' </summary>
        Public twStVat As Decimal = -200D
        Public twStVatSymbol As String = ""
        Public twKodKreskPodst As String = ""
        Public twKodKreskDodatk As New List(Of String)
        Public twNazwaUF As String = ""
        Public twPLU As Integer = -1
        Public twSymbolDostawcy As String = ""
        Public twSymbolProducenta As String = ""
        Public twSymboltwUDostawcy As String = ""
        Public twSymbolSWW As String = ""
        Public twSymbolPKWiU As String = ""
        ''' <summary>
        ''' Starting at -1 rather than 0 keeps an explicitly assigned 0 apart from a value never
        ''' assigned.
        ''' </summary>
        Public twStanMin As Decimal = -1
        Public twMasa As Decimal = -1
        Public twObjetosc As Decimal = -1
        Public twGrupa As String = ""
        Public twCecha As New List(Of String)
        Public twUwagi As String = ""
        Public twCenaKart As Decimal = -1
        Public twCeny As New List(Of CImportTowaryCeny)
        Public twPole1 As String = ""
        Public twPole2 As String = ""
        Public twPole3 As String = ""
        Public twPole4 As String = ""
        Public twPole5 As String = ""
        Public twPole6 As String = ""
        Public twPole7 As String = ""
        Public twPole8 As String = ""
        Public twKodCN As String = ""
        Public twKodKrajuPochodzenia As String = ""
        Public twWWW As String = ""
        ''' <summary>
        ''' Unlike its sibling strings, this field has no initializer and starts as Nothing, so
        ''' String methods called on it before assignment throw.
        ''' </summary>
        Public twZdjeciePodstFl As String
        Public twZdjeciaDodFl As New List(Of String)
        ''' <summary>
        ''' The four Booleans start as False, which is also the plain Boolean default.
        ''' </summary>
        Public twMPP As Boolean = False
        Public twSpMobilny As Boolean = False
        Public twSpAukcyjna As Boolean = False
        Public twSpInternetowa As Boolean = False
        Public twGrJPK As Integer = -1
        Public twVenWys As Decimal = -1
        Public twVenSze As Decimal = -1
        Public twVenGle As Decimal = -1
    End Class

    ''' <summary>
    ''' Mirrors CImportTowary for a second record kind, and its strings likewise start as "". Only
    ''' khRodzaj uses -1, while the credit figures below start at 0.
    ''' </summary>
    Friend Class CImportKH
        Public khRodzaj As Integer = -1
        Public khSymbol As String = ""
        Public khSymbolOrg As String = ""
        Public khNazwa As String = ""
        Public khNazwaPelna As String = ""
        Public khMiasto As String = ""
        Public khKodP As String = ""
        Public khAdres As String = ""
        Public khAdresNumerDomu As String = ""
        Public khAdresNumerLokalu As String = ""
        Public khNIP As String = ""
        Public khRegon As String = ""
        Public khTelefonNazwa As String = ""
        Public khTelefon As String = ""
        Public khTelefonDodatk As New List(Of String)
        Public khFaks As String = ""
        Public khEmail As String = ""
        Public khEmailDodatk As New List(Of String)
        Public khWWW As String = ""
        Public khAnalitykaD As String = ""
        Public khAnalitykaO As String = ""
        Public khPanstwo As String = ""
        Public khGrupa As String = ""
        Public khCecha As New List(Of String)
        Public khFormaPlatnosci As String = ""
        Public khGotowka As Boolean = False
        Public khKredyt As Boolean = False
        ''' <summary>
        ''' Because these start at 0, an unset value cannot be told apart from an explicit 0.
        ''' </summary>
        Public khKredytDni As Integer = 0
        Public khMaxKredytKwota As Decimal = 0
        Public khMaxKredytDniSpoznienia As Integer = 0
        Public khFirmaUE As Boolean = False
        Public khKontoNr As String = ""
        Public khKontoNrDod As New List(Of String)
        Public khKontoBank As String = ""
        Public khWojewodztwo As String = ""
        Public khPESEL As String = ""
        Public khKorNazwa As String = ""
        Public khKorMiasto As String = ""
        Public khKorKodP As String = ""
        Public khKorAdres As String = ""
        Public khDstNazwa As String = ""
        Public khDstMiasto As String = ""
        Public khDstKodP As String = ""
        Public khDstAdres As String = ""
        Public khCenaSp As String = ""
        Public khRabat As String = ""
        Public khOpiekunKh As String = ""
        Public khUwagi As String = ""
        Public khOpisDokum As String = ""
        Public khPole1 As String = ""
        Public khPole2 As String = ""
        Public khPole3 As String = ""
        Public khPole4 As String = ""
        Public khPole5 As String = ""
        Public khPole6 As String = ""
        Public khPole7 As String = ""
        Public khPole8 As String = ""
        Public khPrefixUE As String = ""
    End Class

End Class
