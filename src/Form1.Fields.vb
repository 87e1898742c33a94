' Holds the form-wide state that the other parts of this partial Form1 class share: a set of
' DataTables, login and licence flags, option pickers and combo menus, and helper objects built
' once per form. Visual Basic runs these initializers in the order they are declared, before the
' constructor body calls InitializeComponent. Because of that, every field is already set when the
' designer controls are created. Licence-related fields start in demo mode (Demo True, licence
' number and options 0) until other code changes them.
Partial Public Class Form1

    ''' <summary>
    ''' Each DataTable is created empty together with the form, so code can add columns or rows
    ''' without a null check unless the field is later set to Nothing. They are Public, so code
    ''' outside the form can read them or replace them.
    ''' </summary>
    Public DtSQLRes As New DataTable
    Public podmioty As New DataTable
    Public DTGridSQL As New DataTable
    Public DTGridTest As New DataTable
    Public SubjectScripts As New DataTable
    Public pdm_ins As New DataTable
    Public pdm_aa As New DataTable
    Public bazy As New DataTable
    Public mag As New DataTable
    Public magepp As New DataTable
    Public DTUsr As New DataTable
    Public DTsqlUsers As New DataTable
    Public wynikSql As New DataTable
    Public sqlrole As New DataTable
    Public sqlroledbusr As New DataTable
    Public wzdm As New DataTable
    Public wzr As New DataTable
    Public PrintTemplates As New DataTable
    Public lataobr As New DataTable
    Public DtNagStopka As New DataTable
    Public DTcrxP As New DataTable
    Public DTgrid As New DataTable
    Public DTBoSrcLata As New DataTable
    Public DTBoDstLata As New DataTable
    Public DtBoRejDst As New DataTable
    Public DtBoKontaDst As New DataTable
    Public DtIktDane As New DataTable
    Public DtIktDaneWybr As New DataTable
    Public DTIktBazy As New DataTable
    Public DtIktMapowania As New DataTable
    Public DtIktMagazyn As New DataTable
    Public DtIktCeny As New DataTable
    Public DtIktTwPola As New DataTable
    Public SqlResultTable As New DataTable
    Public DtIktKhPola As New DataTable
    Public DTCpyKat As New DataTable
    Public DTCpySch As New DataTable
    Public DTCpyPiecz As New DataTable
    Public DTCpyGrTr As New DataTable
    Public DTCpyGrSP As New DataTable
    Public DTIKTVat As New DataTable
    Public DTSMPoz As New DataTable

    ''' <summary>
    ''' A Dim at class level declares a Private field, so these flags can only be seen inside Form1,
    ''' while the Public ones next to them can be seen from outside.
    ''' </summary>
    Dim WTrakcieOperacji As Boolean = False
    Dim GTPassDecodeOK As Boolean = False
    ''' <summary>
    ''' ReadOnly means this field can only be assigned here or in a constructor, and the constructor
    ''' below does not assign it, so it stays False.
    ''' </summary>
    Public ReadOnly testy As Boolean = False
    Public ProgramNumer As Integer = 73
    Dim MinWersjaUprawenien As Integer = 100
    Dim LicInfo As New RALSAZALicense(ProgramNumer, MinWersjaUprawenien, Nothing, Nothing, -1, False)
    'wersje programu
    'Brak licencji
    Public licNazwa As String = "Wersja DEMO"
    ''' <summary>
    ''' These defaults go with Demo = True and are the values that are present before any licence
    ''' data is loaded.
    ''' </summary>
    Public okNip As String = "111-111-11-11"
    Public Demo As Boolean = True
    Public SerwisInsert As Boolean = False
    Public Login_Serwis As String = ""
    Public Haslo_Serwis As String = ""
    Public LicencjaOpcje As Integer = 0
    Public Licencja_Numer As Integer = 0
    ''' <summary>
    ''' WersjaUprawenien starts equal to MinWersjaUprawenien, at 100 each.
    ''' </summary>
    Public WersjaUprawenien As Integer = 100
    Dim bZalogowano As Boolean = False
    Public bZalogowanoSQL As Boolean = False

    Public Reg_Proj As String = "Serwis GT2 dla Insert GT (1.19 - 1.87)"
    Public bLoginOk As Boolean = False
    ''' <summary>
    ''' This value is fixed when the form is built and cannot be changed afterwards, because the
    ''' field is ReadOnly.
    ''' </summary>
    Private ReadOnly termin_uzywalnosci As Date = New Date(2026, 12, 31)
    Public bWersjaPlus As Boolean = False

    Dim SQLSkryptyTabele As New Skrypty_SQL(Nothing, -1, False, Nothing)

    ''' <summary>
    ''' In VB an array declaration gives its upper bound, not its length. So (3) gives 4 elements,
    ''' (4) gives 5 and (1) gives 2, with indexes starting at 0.
    ''' </summary>
    Public BoElemHistUsun(3) As Wybor_Opcji.StrDaneOpcjiPozycje
    Public ProgramyGT(4) As Wybor_Opcji.StrDaneOpcjiPozycje
    Public ZrodloCRXGT(1) As Wybor_Opcji.StrDaneOpcjiPozycje

    ''' <summary>
    ''' ReadOnly only stops the list reference from being replaced. Items can still be added to or
    ''' removed from the list.
    ''' </summary>
    Private ReadOnly LGTWer As New List(Of GTVersion)

    ''' <summary>
    ''' Each selector is a separate instance, so a choice made in one does not show up in the
    ''' others.
    ''' </summary>
    Dim opc_db_wybor As New Wybor_Opcji
    Dim opc_magazyn_epp_wybor As New Wybor_Opcji
    Dim opc_bo_hist_usun As New Wybor_Opcji
    Dim opc_programyGT As New Wybor_Opcji
    Dim opc_crx_zrodlo As New Wybor_Opcji

    Dim opc_cpy_anal_wyb As New Wybor_Opcji
    Dim opc_term_Programy As New Wybor_Opcji
    Dim opc_TermKhPozostawGC As New Wybor_Opcji
    Dim opc_TermTwPozostawGC As New Wybor_Opcji

    Dim cmbM_lic_dopasowanie As New ComboMenuBox

    Dim cmbM_Rok As New ComboMenuBox
    Dim cmbM_RecoveryModel As New ComboMenuBox
    Dim cmbM_AutoClose As New ComboMenuBox
    Dim cmbM_CompLevel As New ComboMenuBox

    Dim cmbM_cpy_piecz_wyb As New ComboMenuBox
    Dim cmbM_cpy_schim_wyb As New ComboMenuBox

    Dim cmbM_crx_mpp As New ComboMenuBox
    Dim cmbM_crx_jpk As New ComboMenuBox

    Dim _importTypeBox As New ComboMenuBox
    Dim cmbM_ikt_SynchKhTw As New ComboMenuBox

    Dim cmbM_sql_overwrite As New ComboMenuBox
    Dim cmbM_sql_backupSposob As New ComboMenuBox


    Dim cmbM_TermKhPozostawUsPoz As New ComboMenuBox
    Dim cmbM_TermKhPozostawGrupCech As New ComboMenuBox
    Dim cmbM_TermTwPozostawUsPoz As New ComboMenuBox
    Dim cmbM_TermTwPozostawGrupCech As New ComboMenuBox
    Dim cmbM_cpy_GratTr_wyb As New ComboMenuBox
    Dim cmbM_cpt_GratSkl_wyp As New ComboMenuBox
    Dim cmbM_crx_Status As New ComboMenuBox

    ''' <summary>
    ''' WithEvents lets methods handle this worker's events through Handles clauses. It is not
    ''' created here, so it stays Nothing until it is assigned. bgwLogResult_work is a separate flag
    ''' that is kept next to it.
    ''' </summary>
    Private WithEvents bgwLogResult As System.ComponentModel.BackgroundWorker
    Private bgwLogResult_work As Boolean = False

    ''' <summary>
    ''' This object is built while the fields are initialized, so it exists before
    ''' InitializeComponent runs.
    ''' </summary>
    Private NowaWersja As New UpdateProgramVersion(Reg_Proj_Update_Url, Reg_Proj_XML, -1)

    ''' <summary>
    ''' Shared fields have one value for all Form1 instances, so a second form sees whatever value
    ''' the first one stored.
    ''' </summary>
    Public Shared WersjaSQL As Decimal = -1
    Public Shared strWersjaSQL As String = ""
    ''' <summary>
    ''' ReadOnly fixes the array reference only. The bytes inside the array can still be overwritten
    ''' by index.
    ''' </summary>
    Public ReadOnly PustaLicencja125() As Byte = {&HBC, &HBC, &H46, &H9E, &H6A, &HEC, &H8A, &HB4, &HFD, &H1F, &HD1, _
       &H60, &H3A, &HF7, &H87, &H22, &H44, &H12, &H39, &HBB, &H72, &HB9, &HEC, &HEF, &HE4, &H91, &H53, &HE2, &HCD, &H33, &H4D, &H9E, &H21, &H94, &H5, _
       &H8F, &HBC, &H3E, &HEE, &H7A, &H3C, &HF6, &H83, &H16, &H2C, &HE0, &HA1, &H5C, &H86, &H53, &H2D, &H46, &HE2, &H16, &H4, &HA0, &H2, &H3C, &H9, _
       &H26, &HFE, &H68, &HCB, &HBD, &HF4, &H47, &H65, &HC3, &H50, &H26, &H2E, &HA2, &H2F, &H85, &H3D, &HCE, &H95, &H11, &H56, &HA8, &HE9, &H3A, &H4A, _
       &H9E, &HCA, &H8A, &HD, &H86, &H1B, &H1E, &H7D, &H7A, &HDA, &H14, &H56, &H46, &HFB, &H13, &H3A, &H75, &H1E, &HB1, &H9, &H45, &HC6, &H3, &H4B, _
       &H5, &H83, &HC6, &HBD, &HE1, &H3E, &HE, &H58, &H2E, &H47, &H85, &HDA, &H1B, &HAE, &HE6, &H3B, &HED, &HAC, &H9F, &HD0, &H54, &H43, &H53, &H46, _
       &HC7, &HC2, &HBF, &H94, &HAD, &H49, &H5, &HC8, &H2, &H6C, &HC9, &H49, &H48, &H97, &HB5, &HB, &H71, &H45, &H3E, &H51, &H9D, &H70, &HDE, &HD3, _
       &HDE, &H82, &HFE, &HF1, &H69, &H83, &H4F, &HC8, &HC4, &H98, &HF8, &H33, &H39, &H56, &H5F, &H61, &H38, &HB8, &H7D, &H28, &HBC, &H89, &HD8, &H6A, _
       &HF0, &HD5, &H2D, &H90, &H22, &H3A, &HDF, &HC3, &H9E, &HB8, &H11, &HA6, &H18, &H47, &H14, &HCF, &HC6, &H32, &H3D, &HA5, &H8C, &HDD, &HA4, &HCF, _
       &H56, &H35, &H9B, &H4B, &H39, &H1, &H5C, &HFB, &H5A, &H3F, &H8D, &H31, &HD7, &H64, &H53, &H49, &HDD, &H8C, &H2C, &H39, &HC, &H90, &H86, &HEF, _
       &HB3, &H3F, &HD4, &HD4, &HAA, &H49, &H2C, &H4F, &H37, &H3A, &H80, &H52, &HA4, &HA3, &H9E, &H81, &HF0, &H86, &H58, &H4B, &HCF, &H24, &HA3, &HCD, _
       &HCC, &HAD, &H42, &HFD, &H99, &H5A, &H8, &H95, &H75, &H77, &HB2, &HA, &H68, &H9, &H24, &HC3, &HBA, &H81, &H68, &HAF, &H5C, &H85, &HD7, &H39, _
       &H8E, &H32, &HF1, &HFF, &HD2, &H48, &HB3, &HD7, &H1E, &H37, &H29, &H72, &H52, &HEC, &HA0, &H7E, &H2F, &H22, &H93, &HF3, &HD6, &HF2, &HD2, &HC6, _
       &H15, &HDC, &HDD, &H7E, &HE0, &HB, &HFE, &H77, &HAA, &HA6, &H9F, &HDF, &H90, &H6C, &HC3, &H78, &H77, &H68, &HA4, &H49, &HCB, &H65, &HA0, &HF6, _
       &H68, &H5, &H7, &H78, &HB4, &H92, &HC1, &H1C, &HF2, &H71, &HA9, &H7B, &H4F, &H33, &H5B, &H8C, &HB4, &HE5, &HEF, &HFD, &H5D, &H81, &H5C, &H7D, _
       &H89, &H5F, &H46, &HB3, &HA7, &HCF, &HF2, &HE7, &HDD, &H4B, &HCD, &HC8, &H9B, &HA4, &H6D, &H81, &HBA, &H7C, &HFC, &H4E, &H8B, &H41, &H95, &H85, _
       &H61, &HE, &HCC, &H60, &HA3, &H95, &H66, &HE7, &H8D, &H79, &H65, &HBA, &HA4, &H78, &HE1, &HB5, &HFE, &HA7, &H69, &H2, &H80, &H35, &H33, &H29, _
       &H24, &H88, &HB7, &HBF, &HFF, &H69, &H3E, &HFC, &HDA, &H4B, &HBB, &H3D, &H5C, &HA3, &H40, &H81, &HAC, &H5, &H1D, &HEF, &HF7, &HE7, &HF4, &H46, _
       &HC5, &HB, &H21, &HF0, &H91, &H0, &H3C, &H5E, &H53, &H6C, &HD, &H27, &H78, &HCB, &H6B, &HA9, &H3F, &H3A, &HE, &HC, &H51, &HDD, &HA1, &HB3, &HFD, _
       &H9C, &HF5, &H27, &HBF, &H32, &H84, &H72, &H8B, &H5E, &H93, &H1E, &H12, &H98, &HDB, &HA1, &H21, &HDE, &H12, &H83, &HD3, &H9A, &HD, &H5E, &HBB, _
       &HD2, &H4A, &HAA, &H80, &H69, &HF7, &H36, &H25, &H93, &H2E, &H75, &H17, &HEC, &H50, &H8B, &HF9, &H81, &HF3, &HC1, &HA6, &HCD, &H7F, &H50, &HD4, _
       &H8D, &H46, &HF1, &H2A, &H3F, &H84, &H4C, &H42, &H1C, &H3A, &H71, &HE5, &HEE, &H9F, &HE7, &H31, &HC9, &HE5, &H23, &HD9, &H6F, &H69, &H3F, &H69, _
       &H78, &H27, &HD9, &H6D, &HDD, &H56, &HAC, &HE, &H68, &HD5, &H7, &HCE, &HCD, &HE3, &H7D, &HFE, &HD4, &H16, &H2F, &H1B, &HD, &H93, &H1B, &HB6, _
       &H80, &H52, &HD0, &H21, &H65, &HA2, &HCD, &H40, &H4B, &H71, &H82, &H84, &H45, &H3E, &H18, &H6D, &H29, &HAF, &HC1, &HB9, &H9B, &H3E, &HE, &H98, _
       &H39, &HC4, &HEE, &HEF, &HAF, &HC0, &HA7, &H25, &HC3, &H61, &H64, &H6E, &HE2, &H10, &H40, &HF3, &H3E, &H3C, &HC7, &H89, &HDC, &HB3, &HBC, &H92, _
       &HAA, &HB3, &HA9, &HD6, &H75, &H9E, &HF6, &H19, &H4C, &H61, &HAE, &HE, &H27, &HB2, &HAB, &HEB, &HC0, &H23, &H9C, &HDD, &H72, &H33, &H88, &H7A, _
       &HCA, &HBE, &HD3, &HD3, &H45, &HA9, &HA5, &HFF, &HBE, &H6E, &HB2, &HE9, &HB9, &HB5, &HF9, &HC, &H8F, &HA1, &H94, &HF8, &HF6, &H8B, &H9F, &H9E, _
       &H7D, &H9, &HE7, &H4A, &H62, &HD0, &H84, &H85, &H75, &HB7, &HB7, &H22, &H42, &H8, &HF0, &H32, &H18, &H72, &HEE, &H83, &H7C, &HFD, &H59, &H8, &H9E, _
       &H56, &HF6, &HE5, &H33, &H94, &H73, &HF3, &H23, &H7, &HE3, &HE2, &HB, &HB3, &HA6}

    ''' <summary>
    ''' Friend makes this message visible to any code in the same assembly, not just to Form1.
    ''' </summary>
    Friend DBSqlErrorMsg As String = ""

    Dim SkryptSQLWlasny As String = ""
    ''' <summary>
    ''' Custom scripts default to SkryptSQLTrans = True.
    ''' </summary>
    Dim SkryptSQLTrans As Boolean = True

    ''' <summary>
    ''' DBPrzerwijProces is a Public flag that starts False, so other code can set or read it.
    ''' </summary>
    Public DBPrzerwijProces As Boolean = False

    ''' <summary>
    ''' This starts as an empty array, not Nothing, so Length is 0 and For Each loops over it run
    ''' zero times without an exception.
    ''' </summary>
    Friend ComputersInNet() As String = {}

    ''' <summary>
    ''' IKT_rb_Num_Wybrany is an Int16, so any value stored in it has to fit between -32768 and
    ''' 32767.
    ''' </summary>
    Public IKT_rb_Num_Wybrany As Int16 = -1
    Public IKT_SqlZalogowano As Boolean = False
    Public IKT_ZrodloPoloczono As Boolean = False

    ''' <summary>
    ''' Both arrays start empty rather than Nothing, so ReDim Preserve and Length checks work on
    ''' them right away.
    ''' </summary>
    Public IKT_StDefPola() As IKT_DefStructPola = {}
    Public IKT_StDefPolaKonflikty() As IKT_DefStructKonfliktyPola = {}
    Public IKT_IDPoleEdit As Integer = -1

    ''' <summary>
    ''' The field initializers above have already run when InitializeComponent is called, so
    ''' designer-generated code can use them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
