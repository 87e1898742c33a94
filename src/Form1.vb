' Declares part of the main window class: its SQL Server connection and command fields, program
' and minimum version constants, expiry dates, option holders for menus, Win32 window-management
' imports, designer-created controls and mapping version numbers. No methods are defined here, so
' these members only carry state that the rest of the partial class reads and writes. The Win32
' imports cover finding a window, checking whether it is minimized, restoring or showing it,
' attaching thread input and bringing it to the foreground. The SW_ constants are the show-command
' values passed to ShowWindow.
Imports System.Data.SqlClient


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Deklaracje zmiennych programu"

    ''' <summary>
    ''' Only two states exist, so False stands for the non-SQL panel.
    ''' </summary>
    Private sqlwin As Boolean                 '--> przelacznik aktywnego panela - jesli wartosc True = aktywny jest SQL

    ''' <summary>
    ''' There is no initializer, so the field stays Nothing until other code assigns a connection,
    ''' and callers must not use it before that.
    ''' </summary>
    Public myConnection As SqlConnection    '--> Polaczenie z aktualna baza 

    Public Const Reg_Proj_XML As String = "CynoZa2"
    Private Const Reg_Proj_Update_Url As String = "https://updates.example/dane/AktualneWersje/CynoZa2.xml"
    ''' <summary>
    ''' The display text and the integer below are separate constants with no link between them, so
    ''' both must be edited together when the version changes.
    ''' </summary>
    Public Const Reg_Proj_Wersja As String = "4.01 15.02.2026"
    Private Const Reg_Proj_Wersja_Int As Integer = 4010
    ''' <summary>
    ''' The minimum version is likewise kept both as text and as a number in two independent
    ''' constants, so changing one does not update the other.
    ''' </summary>
    Private Const TxWersjaMin As String = "1.57"
    Private Const WersjaMin As Short = 5700

    ''' <summary>
    ''' Date is a value type, so until assigned both dates hold Date.MinValue rather than an empty
    ''' value.
    ''' </summary>
    Public DataWaznosci As Date         'informacja o terminie wygasania oprogramowania
    Public DataWaznosci2 As Date

    Private bBiuroGTJest As Boolean         ' obecnosc biura GT w bazach

    Private SQLSkryptFile As String         ' scieżka do pliku ze skryptami SQL

    'Deklaracje potrzebne dla menu
    Private opc_cpy_ST_kat As Wybor_Opcji
    Private opc_cpy_Piecz As Wybor_Opcji
    Private opc_cpy_SchIm As Wybor_Opcji
    Private opc_cpy_Kat As Wybor_Opcji
    Private opc_crx_typ As Wybor_Opcji
    Private opc_cpy_GratTr As Wybor_Opcji
    Private opc_cpy_GratSP As Wybor_Opcji

#Disable Warning IDE1006 ' Style nazewnictwa
    Private cmbM_WersjeGT As ComboBoxData 'do wyboru wersji GT - wlacznych z liczeniem czasu
#Enable Warning IDE1006 ' Style nazewnictwa

    Private _cancelState As result

    Public BiuroGTWybrane As Boolean  'przy wyborze biura GT w tabeli bazy tabele mogą być zaczytane z pominięciem sprawdzania czy jest aktywne biuro GT

    ''' <summary>
    ''' Friend scope lets other classes in the same assembly reach the command, and it is Nothing
    ''' until something assigns it.
    ''' </summary>
    Friend DBSqlDA As SqlCommand

#End Region

#Region "Inne deklaracje zmiennych"

    ''' <summary>
    ''' GetWindowThreadProcessId returns the id of the thread that created hWnd and writes the
    ''' owning process id through the ByRef argument.
    ''' </summary>
    Public Declare Function GetWindowThreadProcessId Lib "user32" (ByVal hWnd As IntPtr, ByRef lpdwProcessId As IntPtr) As IntPtr
    ''' <summary>
    ''' AttachThreadInput joins the input state of two threads when fAttach is nonzero and separates
    ''' them when it is zero. Combined with the two thread-id functions, this is the usual route for
    ''' letting SetForegroundWindow succeed for another thread's window.
    ''' </summary>
    Public Declare Function AttachThreadInput Lib "user32" (ByVal idAttach As Integer, ByVal idAttachTo As Integer, ByVal fAttach As Integer) As Long
    Public Declare Function GetForegroundWindow Lib "user32" () As IntPtr
    Public Declare Function GetCurrentThreadId Lib "kernel32" () As IntPtr
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As IntPtr) As Boolean
    ''' <summary>
    ''' IsIconic returns nonzero when the window is minimized. Because it is declared as IntPtr,
    ''' callers compare the result with IntPtr.Zero.
    ''' </summary>
    Public Declare Function IsIconic Lib "user32" (ByVal hWnd As IntPtr) As IntPtr
    ''' <summary>
    ''' To bring back a minimized window, pass SW_RESTORE (9). SW_SHOW (5) only displays the window
    ''' at its current state and leaves it minimized.
    ''' </summary>
    Public Declare Function ShowWindow Lib "user32" (ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As IntPtr
    Public Declare Function SwitchToThisWindow Lib "user32" (ByVal hWnd As IntPtr, ByVal fAltTab As Boolean) As Boolean
    ''' <summary>
    ''' Auto resolves to the Unicode FindWindowW on NT-based Windows. Nothing in either argument
    ''' matches any value, and IntPtr.Zero is returned when no window matches.
    ''' </summary>
    Public Declare Auto Function FindWindow Lib "USER32.DLL" (ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    ''' <summary>
    ''' CharToOemA writes the OEM code page form of lpszSrc into lpszDst, so the destination buffer
    ''' must already be at least as long as the source.
    ''' </summary>
    Public Declare Function CharToOem Lib "user32" Alias "CharToOemA" (ByVal lpszSrc As String, ByVal lpszDst As String) As Integer

    Public Const SW_SHOW As Integer = 5
    Public Const SW_RESTORE As Integer = 9

    Public kmpnazwa As String

    'Przegladanie komputerow w sieci

#End Region

    ''' <summary>
    ''' This is the designer's container for components that are disposed together with the form.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' WithEvents lets handler methods attach through Handles clauses. Assigning a new control to
    ''' one of these fields moves those handlers to the new instance.
    ''' </summary>
    Friend WithEvents bt_db_AutoClose As System.Windows.Forms.Button
    Friend WithEvents lb_db_RozmiarBazy As System.Windows.Forms.Label
    Friend WithEvents bt_db_zajetosc As System.Windows.Forms.Button
    Friend WithEvents bt_db_trigger As System.Windows.Forms.Button
    Friend WithEvents TabInsMail As System.Windows.Forms.TabPage
    Friend WithEvents Label68 As System.Windows.Forms.Label
    Friend WithEvents grid_insmail As System.Windows.Forms.DataGridView
    Friend WithEvents lb_ins_mail_opis As System.Windows.Forms.Label
    Friend WithEvents bt_insmail_off As System.Windows.Forms.Button
    Friend WithEvents bt_insmail_on As System.Windows.Forms.Button
    Friend WithEvents lk_insmail_zaznacz As System.Windows.Forms.LinkLabel
    Friend WithEvents ch_ins_ukryj As System.Windows.Forms.CheckBox
    Friend WithEvents Label72 As System.Windows.Forms.Label
    Friend WithEvents Label71 As System.Windows.Forms.Label
    Friend WithEvents ch_ins_dni As System.Windows.Forms.NumericUpDown
    Friend WithEvents ch_ins_inf_marketingowe As System.Windows.Forms.CheckBox
    Friend WithEvents ch_ins_inf_merytoryczne As System.Windows.Forms.CheckBox
    Friend WithEvents ch_ins_inf_techn As System.Windows.Forms.CheckBox
    Friend WithEvents ch_ins_lic_rozbieznosci As System.Windows.Forms.CheckBox
    Friend WithEvents ch_ins_lic_wygasajace As System.Windows.Forms.CheckBox
    Friend WithEvents ch_ins_nowewaluty As System.Windows.Forms.CheckBox
    Friend WithEvents ch_ins_noweparam As System.Windows.Forms.CheckBox
    Friend WithEvents Label70 As System.Windows.Forms.Label
    Friend WithEvents ch_ins_noweprg As System.Windows.Forms.CheckBox
    Friend WithEvents ch_eabon_wylacz As System.Windows.Forms.CheckBox
    Friend WithEvents BatchModeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents BatchModeLink As System.Windows.Forms.LinkLabel
    Friend WithEvents pic_NowaWersja As System.Windows.Forms.PictureBox
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SprawdzCzyNowaWersjaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents bt_wlasny_skrypt As System.Windows.Forms.Button
    Friend WithEvents lb_pdm8 As System.Windows.Forms.Label
    Friend WithEvents cmb_pdm8_skrypty As System.Windows.Forms.ComboBox
    Friend WithEvents TabAktualizacje As System.Windows.Forms.TabPage
    Friend WithEvents ch_aa_usuwaj_inst As System.Windows.Forms.CheckBox
    Friend WithEvents ch_aa_proponuj_instalacje_zamykanie As System.Windows.Forms.CheckBox
    Friend WithEvents ch_aa_automat_pobieraj As System.Windows.Forms.CheckBox
    Friend WithEvents lb_aa_opis As System.Windows.Forms.Label
    Friend WithEvents bt_aa_ustaw As System.Windows.Forms.Button
    Friend WithEvents lk_aa_zaznacz As System.Windows.Forms.LinkLabel
    Friend WithEvents Label76 As System.Windows.Forms.Label
    Friend WithEvents rb_aa_inst_sieciowa As System.Windows.Forms.RadioButton
    Friend WithEvents rb_aa_inst_lokalna As System.Windows.Forms.RadioButton
    Friend WithEvents Label74 As System.Windows.Forms.Label
    Friend WithEvents tx_aa_lokalizacja As System.Windows.Forms.TextBox
    Friend WithEvents cmb_aa_stacja As System.Windows.Forms.ComboBox
    Friend WithEvents Label73 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents pic_aa_folder As System.Windows.Forms.PictureBox
    Friend WithEvents ch_uzytk_instalacja As System.Windows.Forms.CheckBox
    Friend WithEvents ch_term_urzFiskal As System.Windows.Forms.CheckBox
    Friend WithEvents tx_haslo_zakodowane_wzor As System.Windows.Forms.TextBox
    Friend WithEvents gr1 As System.Windows.Forms.GroupBox
    Friend WithEvents gr2 As System.Windows.Forms.GroupBox
    Friend WithEvents tx_pass_zakodowane_do_dek As System.Windows.Forms.TextBox
    Friend WithEvents tx_pass_odkodowane_do_dek As System.Windows.Forms.TextBox
    Friend WithEvents ch_crx_qr_drukowanie_odbiorcy As CheckBox
    Friend WithEvents ch_crx_qr_NIPOdbiorcy As CheckBox
    Friend WithEvents lb_Abonament As Label
    Friend WithEvents lb_crx_StatusWzorcow As Label
    Friend WithEvents lk_crx_StatusWzorcow As LinkLabel
    Friend WithEvents PictureBox5 As PictureBox
    Friend WithEvents PictureBox4 As PictureBox
    Friend WithEvents ch_crx_usun_kwadraty_podpisy As CheckBox
    Friend WithEvents lb_crx_qr_info3 As Label
    Friend WithEvents ch_crx_qr_male_importuj_ponownie As CheckBox
    Friend WithEvents ch_bo_PK_PokazDekret As CheckBox

    ''' <summary>
    ''' These public constants are all currently 1. As Const values they are copied into any code
    ''' compiled against them, so another assembly sees a change only after it is rebuilt.
    ''' </summary>
    Public Const WersjaMapowaniaStany As Integer = 1
    Public Const WersjaMapowaniaRozrachunki As Integer = 1
    Public Const WersjaMapowaniaKh As Integer = 1
    Public Const WersjaMapowaniaTw As Integer = 1

End Class
