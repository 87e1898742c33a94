' Saves the import field mappings held in DtIktMapowania to an XML file and loads them back,
' alongside a few helpers for the import tab. Save and load both start with SprawdzWarunki, which
' gives -1 when the operation is blocked and otherwise the selected import type id. Save writes
' that id as Rodzaj, and load rejects any file whose Rodzaj differs from it. Loading clears the
' table and rebuilds rows only for PoleGT ids found in IKT_StDefPola. It then rebinds and colours
' the grid, validates the mappings with SprawdzMapowania and calls bt_ikt_nowy_Click.
' IKT_ResortMapowania reorders the table by IdPolaGT, and the remaining methods show usage
' instructions and pick a folder into a text box.
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.IO
Imports CynoZa.JR.Utils.GUI.Forms
Imports System.Xml
Imports System.ComponentModel
Imports CynoZa.JR.Utils.GUI
Imports System.Data.Common
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Delete acts only when exactly one row is selected, and it reuses the remove button's handler
    ''' by passing Nothing for both arguments, so that handler must not depend on sender or e.
    ''' </summary>
    Private Sub ikt_dgv_KeyDown(sender As Object, e As KeyEventArgs) Handles MappingGrid.KeyDown
        If e.KeyCode = Keys.Delete Then
            If MappingGrid.SelectedRows.Count = 1 Then
                bt_ikt_usun_Click(Nothing, Nothing)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes a root element CynoZa-Import-Mapowanie holding Rodzaj, Wersja, PoprawSfera, the
    ''' optional SynchroWg, PominTenSamNIP and SQLSelect, then one Mapowanie element per table row.
    ''' </summary>
    Private Sub bt_ikt_ZapiszMapowania_Click(sender As Object, e As EventArgs) Handles bt_ikt_ZapiszMapowania.Click
        Dim srWarunek As Integer = SprawdzWarunki(bt_ikt_ZapiszMapowania)
        ' A result of -1 means a check failed and SprawdzWarunki has already shown a tooltip; 0
        ' means no import type is chosen, and here it ends the save with no message, unlike the
        ' load handler.
        If srWarunek >= 1 Then
            If srWarunek > 0 AndAlso DtIktMapowania.Rows.Count = 0 Then
                TipShowUni(bt_ikt_ZapiszMapowania, ToolTip1, "Brak Mapowań", True, 1.5D)
                Return
            End If
            Dim sciezka As String
            Dim sfd As SaveFileDialog
            Dim xDoc As XmlDocument
            Dim [xOr], xEl As XmlElement
            ' Types 1 to 4 all give version 1 and any other positive type leaves 0; the loader
            ' derives its expected version (tipRodzaju) the same way, so both Select Case blocks
            ' must change together when the file format changes.
            Dim wersja As Integer = 0
            Select Case srWarunek
                Case 1
                    wersja = 1
                Case 2
                    wersja = 1
                Case 3
                    wersja = 1
                Case 4
                    wersja = 1
            End Select
            sfd = New SaveFileDialog With {
                .InitialDirectory = "C:\",
                .Filter = "Pliki mapowań (*.xml)|*.xml|Wszystkie pliki (*.*)|*.*",
                .FilterIndex = 1,
                .RestoreDirectory = True,
                .OverwritePrompt = True,
                .Title = "Wybierz plik mapowań *.XML"
            }
            If sfd.ShowDialog() = DialogResult.OK Then
                sciezka = sfd.FileName
                sfd.Dispose()
                Try
                    xDoc = New XmlDocument()
                    [xOr] = CType(xDoc.AppendChild(xDoc.CreateElement("CynoZa-Import-Mapowanie")), XmlElement)
                    ' Rodzaj holds the import type id, which the loader compares against the
                    ' currently selected type before reading anything else.
                    [xOr].AppendChild(xDoc.CreateElement("Rodzaj")).AppendChild(xDoc.CreateTextNode(srWarunek.ToString))
                    [xOr].AppendChild(xDoc.CreateElement("Wersja")).AppendChild(xDoc.CreateTextNode(wersja.ToString))
                    ' Stored as "1" or "0"; the loader applies it only when it parses to 0 or 1.
                    [xOr].AppendChild(xDoc.CreateElement("PoprawSfera")).AppendChild(xDoc.CreateTextNode(If(ch_ikt_PoprawIstniejaceRekordy.Checked, "1", "0")))
                    ' SynchroWg is written only for types 1 and 4 and PominTenSamNIP only for type
                    ' 3. The loader reads them back under the same type conditions.
                    If srWarunek = 1 OrElse srWarunek = 4 Then
                        [xOr].AppendChild(xDoc.CreateElement("SynchroWg")).AppendChild(xDoc.CreateTextNode(cmbM_ikt_SynchKhTw.WybraneId.ToString))
                    End If
                    If srWarunek = 3 Then
                        [xOr].AppendChild(xDoc.CreateElement("PominTenSamNIP")).AppendChild(xDoc.CreateTextNode(If(ch_ikt_PominKhNIP.Checked, "1", "0")))
                    End If

                    ' The custom query is kept only when the source combo is at index 1, and it
                    ' goes into a CDATA section so SQL text with angle brackets or ampersands
                    ' needs no escaping.
                    If cmb_ikt_tabelaSQLWybor.SelectedIndex = 1 Then
                        [xOr].AppendChild(xDoc.CreateElement("SQLSelect")).AppendChild(xDoc.CreateCDataSection(tx_ikt_sqlSel.Text))
                    End If
                    ' The PoleGT display name is not written; the loader restores it by looking up
                    ' IdPolaGT in IKT_StDefPola.
                    For Each dr As DataRow In DtIktMapowania.Rows
                        xEl = CType([xOr].AppendChild(xDoc.CreateElement("Mapowanie")), XmlElement)
                        xEl.AppendChild(xDoc.CreateElement("ID")).AppendChild(xDoc.CreateTextNode(dr("ID").ToString))
                        xEl.AppendChild(xDoc.CreateElement("PoleGT")).AppendChild(xDoc.CreateTextNode(dr("IdPolaGT").ToString))
                        xEl.AppendChild(xDoc.CreateElement("PoleDB")).AppendChild(xDoc.CreateTextNode(dr("PoleDB").ToString))
                        ' A parameter is written only for function fields (ids above 3000), also
                        ' when it is empty, because the loader requires the element for those ids.
                        If dr("IdPolaGT") > 3000 Then
                            xEl.AppendChild(xDoc.CreateElement("Parametr")).AppendChild(xDoc.CreateTextNode(dr("Parametr").ToString))
                        End If
                    Next
                    ' Save overwrites the chosen file, since the dialog already asked about
                    ' overwriting, and any exception from building or saving is reported through
                    ' blad.
                    xDoc.Save(sciezka)
                    TipShowUni(bt_ikt_ZapiszMapowania, ToolTip1, "Zapisane", True, 1.5D)
                Catch ex As Exception
                    blad("Błąd zapisu pliku XML", ex, Nothing, Nothing)
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Replaces the current mappings with those read from an XML file written by the save handler,
    ''' applying its settings to the form controls first.
    ''' </summary>
    Private Sub bt_ikt_WczytajMapowania_Click(sender As Object, e As EventArgs) Handles bt_ikt_WczytajMapowania.Click
        Dim sciezka As String
        Dim sfd As OpenFileDialog
        Dim xDoc As XmlDocument
        Dim xList As XmlNodeList
        Dim xEl As XmlElement
        Dim srWarunek As Integer
        Dim wersja_Poprawna As Integer
        Dim tipRodzaju, testRodzaj As Integer
        Dim bLoadOK As Boolean = True
        Dim qSQL As Integer
        'Sprawdzenie warunków
        srWarunek = SprawdzWarunki(bt_ikt_WczytajMapowania)
        ' A result of -1 stops silently because SprawdzWarunki already showed why; 0 means no
        ' import type is selected and the user is pointed to that link.
        If srWarunek >= 0 Then
            If srWarunek = 0 Then
                TipShowUni(lk_ikt_RodzajImportu, ToolTip1, "Wybierz rodzaj importu", True, 1.5D)
                Return
            End If
            ' tipRodzaju is the version this import type expects; it stays 0 for types outside 1
            ' to 4, matching what the save handler writes for them.
            tipRodzaju = 0
            wersja_Poprawna = -1
            Select Case srWarunek
                Case 1
                    tipRodzaju = 1
                Case 2
                    tipRodzaju = 1
                Case 3
                    tipRodzaju = 1
                Case 4
                    tipRodzaju = 1
            End Select
            ' Asks before discarding existing rows, with No as the default button, so Enter keeps
            ' the current mappings.
            If srWarunek > 0 AndAlso DtIktMapowania.Rows.Count > 0 Then
                If FlexibleMessageBox.Show("Istnieją wprowadzone mapowania. Wczytanie danych z pliku skasuje istniejące mapowania.<cr><c><b>Czy kontynuować ?</b>", "Pytanie", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                    Return
                End If
            End If
            sfd = New OpenFileDialog With {
                .InitialDirectory = "C:  \",
                .Filter = "Pliki mapowań (*.xml)|*.xml|Wszystkie pliki (*.*)|*.*",
                .FilterIndex = 1,
                .RestoreDirectory = True,
                .Title = "Wybierz plik mapowań *.XML"
            }
            If sfd.ShowDialog() = DialogResult.OK Then
                sciezka = sfd.FileName
                sfd.Dispose()

                Try
                    xDoc = New XmlDocument()
                    ' The grid is detached and the table emptied before the file is even parsed,
                    ' so a rejected or unreadable file leaves no mappings; IKT_MapowaniaDGV
                    ' rebinds the grid after the Try block.
                    MappingGrid.DataSource = Nothing
                    DtIktMapowania.Rows.Clear()
                    xDoc.Load(sciezka)
                    xList = xDoc.GetElementsByTagName("CynoZa-Import-Mapowanie")
                    ' Without the expected root element the handler exits at once, before the
                    ' rebuild and validation steps that follow the Try block.
                    If xList.Count < 1 Then
                        TipShowUni(bt_ikt_WczytajMapowania, "Podany plik nie jest plikiem mapowania", True, 1.5D)
                        Return
                    End If
                    Dim s2l As String
                    Dim iDG2 As Integer
                    Dim xNode As XmlNode
                    'Sprawdz rodzaj - jeśli inny, nie sprawdzaj reszty
                    If FindDataXmlType(xList(0), "Rodzaj", testRodzaj) = True AndAlso testRodzaj = srWarunek Then
                        'Sprawdz wersje
                        If FindDataXmlType(xList(0), "Wersja", wersja_Poprawna) = True AndAlso wersja_Poprawna = tipRodzaju Then
                            ' Each setting is read into iDG2 reset to -1, and it is applied only
                            ' when the lookup succeeds and the value passes its range check.
                            iDG2 = -1
                            If srWarunek = 1 OrElse srWarunek = 4 Then
                                If FindDataXmlType(xList(0), "SynchroWg", iDG2) = True AndAlso iDG2 > 0 Then
                                    cmbM_ikt_SynchKhTw.WybierzOpcjeID(iDG2)
                                End If
                            End If
                            iDG2 = -1
                            ' Only 0 or 1 is accepted: 1 checks the box, 0 clears it, and any
                            ' other value such as 2 leaves the checkbox as it was.
                            If FindDataXmlType(xList(0), "PoprawSfera", iDG2) = True AndAlso iDG2 > -1 AndAlso iDG2 < 2 Then
                                ch_ikt_PoprawIstniejaceRekordy.Checked = iDG2 = 1
                            End If
                            iDG2 = -1
                            If srWarunek = 3 Then
                                If FindDataXmlType(xList(0), "PominTenSamNIP", iDG2) = True AndAlso iDG2 > -1 AndAlso iDG2 < 2 Then
                                    ch_ikt_PominKhNIP.Checked = iDG2 = 1
                                End If
                            End If

                            s2l = ""
                            ' The stored query is applied only when it is non-empty and the combo
                            ' is still in table mode (index 0); the combo is then switched to
                            ' query mode and bt_ikt_polacz_Click reconnects so the source columns
                            ' come from the query, while a form already in query mode keeps its
                            ' own query text.
                            If FindDataXmlType(xList(0), "SQLSelect", s2l, False) = True AndAlso Not String.IsNullOrEmpty(s2l) AndAlso cmb_ikt_tabelaSQLWybor.SelectedIndex = 0 Then
                                cmb_ikt_tabelaSQLWybor.SelectedIndex = 1
                                tx_ikt_sqlSel.Text = s2l
                                bt_ikt_polacz_Click(Nothing, Nothing)
                            End If
                            ' Mapping elements are taken only as direct children of the root
                            ' element.
                            For Each xNode In xList(0).SelectNodes("Mapowanie")
                                xEl = CType(xNode, XmlElement)
                                Dim pdb As String = ""
                                Dim Param As String = ""
                                ' An element is accepted only when ID > 0, PoleDB is present and
                                ' PoleGT is between 1 and 3999; ids above 3000 also need a
                                ' Parametr element. For example, 3005 without Parametr is skipped,
                                ' and exactly 3000 fails both branches. Rejected elements are
                                ' dropped silently.
                                If FindDataXmlType(xEl, "ID", iDG2) = True AndAlso FindDataXmlType(xEl, "PoleGT", qSQL) = True AndAlso FindDataXmlType(xEl, "PoleDB", pdb, False) = True AndAlso qSQL > 0 AndAlso qSQL < 4000 AndAlso iDG2 > 0 AndAlso (qSQL < 3000 OrElse (qSQL > 3000 AndAlso FindDataXmlType(xEl, "Parametr", Param, False) = True)) Then
                                    bLoadOK = False
                                    ' The first definition with a matching IdPolaGT supplies the
                                    ' display name; if none matches, bLoadOK turns False and the
                                    ' loop over the remaining Mapowanie elements stops, keeping
                                    ' the rows already added.
                                    For Each pole_mapGT As IKT_DefStructPola In IKT_StDefPola
                                        If pole_mapGT.IdPolaGT = qSQL Then
                                            bLoadOK = True
                                            'dodaj
                                            Dim dr_iktM As DataRow
                                            dr_iktM = DtIktMapowania.NewRow()
                                            dr_iktM("ID") = iDG2
                                            dr_iktM("IdPolaGT") = qSQL
                                            dr_iktM("PoleDB") = pdb
                                            dr_iktM("PoleGT") = pole_mapGT.PoleGT
                                            dr_iktM("Parametr") = Param
                                            DtIktMapowania.Rows.Add(dr_iktM)
                                            Exit For
                                        End If
                                    Next
                                    If Not bLoadOK Then
                                        TipShowUni(bt_ikt_WczytajMapowania, ToolTip1, "Nie znaleziono pól GT. Właściwy plik ?", True, 1.5D)
                                        Exit For
                                    End If
                                End If
                            Next
                        Else
                            ' Reached when Wersja is missing or differs from tipRodzaju.
                            blad("Podany plik jest mapowaniem ze starszej wersji programu.", Nothing, Nothing, Nothing)
                            bLoadOK = False
                        End If
                    Else
                        blad("Podany plik nie jest mapowaniem dla tego rodzaju importu", Nothing, Nothing, Nothing)
                        bLoadOK = False
                    End If
                Catch ex As Exception
                    blad("Błąd odczytu pliku XML", ex, Nothing, Nothing)
                    bLoadOK = False
                End Try
                ' This runs after every outcome of the Try block, including caught exceptions, so
                ' the grid is rebound and coloured even when nothing was loaded.
                IKT_MapowaniaDGV()
                IKT_GridZrobKolory()
                'Sprawdzanie mapowań
                Dim BledoweMapowania As String = ""
                ' Both checks run on every load; from their messages, mode 0 reports fields that
                ' collide with each other and mode 3 reports mappings to database fields that do
                ' not exist, and either failure suppresses the success tip.
                If Not SprawdzMapowania(0, BledoweMapowania, -1) Then
                    blad("UWAGA !" + NewLine(1) + "Są błędy. Występują pola które nawzajem kolidują ze sobą." + NewLine(1) + "Lista pól: " + NewLine(1) + BledoweMapowania, Nothing, Nothing, Nothing)
                    bLoadOK = False
                End If
                If Not SprawdzMapowania(3, BledoweMapowania, -1) Then
                    FlexibleMessageBox.Show("<c><b>UWAGA !</b><cr></c>Są błędy. Występują mapowania do pól bazy danych, których faktycznie nie ma w bazie danych.<cr><cr>Lista pól:<cr>" + BledoweMapowania)
                    bLoadOK = False
                End If
                ' Called on every path that reached a selected file, before the success tooltip is
                ' decided.
                bt_ikt_nowy_Click(Nothing, Nothing)
                If bLoadOK = True Then
                    TipShowUni(bt_ikt_WczytajMapowania, ToolTip1, "Wczytane", True, 1.5D)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds DtIktMapowania in IdPolaGT order: the sorted view is copied to a separate table,
    ''' the original rows are cleared and the copies imported back, and the primary key stays
    ''' cleared afterwards.
    ''' </summary>
    Private Sub IKT_ResortMapowania()
        'Sortuj po IDPola
        DtIktMapowania.DefaultView.Sort = "IdPolaGT"
        ' A separate copy is needed because the table's own rows are cleared before being
        ' reimported.
        Dim DtSort As DataTable = DtIktMapowania.DefaultView.ToTable()
        ' The view's sort is cleared so that after the rebuild the default view follows the new
        ' physical row order.
        DtIktMapowania.DefaultView.Sort = ""
        DtIktMapowania.Rows.Clear()
        DtIktMapowania.PrimaryKey = Nothing
        For Each dr As DataRow In DtSort.Rows
            DtIktMapowania.ImportRow(dr)
        Next
        DtSort.Dispose()

        Return
    End Sub


    ''' <summary>
    ''' Builds the instruction text for FlexibleMessageBox using its markup tags, and appends a
    ''' section on settlement type codes only when import type id 4 is selected.
    ''' </summary>
    Private Sub pic_ikt_info_Click(sender As Object, e As EventArgs) Handles lb_ikt_info.Click, pic_ikt_info.Click
        Dim str As String = "<c><b>Krótka instrukcja jak używać</b></c><cr><cr>"
        str += "Program pozwala pobierać dane z 4 rodzajów źródeł:<cr> - Pliki Excela, DBF, CSV<cr> - Baz danych SQLa<cr> - Połączeń ADODB, konieczne jest podanie connection string<cr> - Połączeń ODBC, konieczne jest podanie connection string<cr>"
        str += "Dla SQLa, połączeń ADODB/ODBC możemy wybrać konkretną tabelę/widok lub też stworzyć zapytanie SQL, które pozwoli wybrać dane z kilku tabel<cr>"
        str += "Po wybraniu źródeł danych musimy wybrać docelową bazę Insert GT, do której będziemy eksportować dane (nawet jeśli docelowo będą w formacie EPP)<cr>"
        str += "Po wybraniu bazy Insert GT klikamy Połącz ze źródłem danych i wybieramy Cel importu: Towary/Stany magazynowe/Kontrahenci<cr><cr>"
        str += "Kolejnym krokiem jest mapowanie pól z danych źródłowych do odpowiednich pól Insert GT<cr>Oprócz mapowania możemy umieszczać pola funkcjonalne typu <b>opcja lub warunek</b><cr>"
        str += "<cr><b>Opcja</b> - funkcjonalność, która będzie użyta do wszyskich rekordów, np. Automatyczne nadawanie symobolu, automatycznie przypisanie wszystkim firmom płatności typu gotówka<cr>"
        str += "   Niektóre opcje wymagają podania parametru np. Stała jednostka miary i jako parametr podajemy np. szt. Wtedy wszystkie towary będą miały przypisaną jednostkę szt. "
        str += "<cr><b>Warunek</b> - funkcjonalność, która będzie przypisana do danego rekordu, jeśli będzie spełniony podany warunek <cr>"
        str += "   Rodzaj towaru: komplet gdy spełniony warunek np. Pole rodzaj=""K"". W warunkach możemy używać funkcji SQL =<> polecenia LIKE np. [RODZAJ] LIKE '%towar%'<cr>"
        str += "   Użycie jako warunku 1=1 jest równoznaczne z przypisaniem tego warunku wszystkim rekordom. Po wybraniu warunku można kliknąć w link sprawdz i sprawdzić jego poprawność<cr><cr>"
        str += "Większość typów pól Insert GT może wystąpić w mapowaniu tylko raz. Są jednak niektóre szczególne przypadki, które mogą wystąpić kilka razy<cr>"
        str += "Są to:<cr> - E-mail dodatkowy<cr> - Telefon dodatkowy<cr> - Dodatkowy kod paskowy<cr> - Cecha"
        str += "<cr>Mapowania można zapisać do pliku XML i później je wczytać.<cr>Ostanim krokiem jest eksport danych albo przez Sferę do Subiekta, albo do pliku EPP<cr>"
        str += "Proszę pamiętać, że eksport danych do EPP nie pozwoli wyeksportować wszystkich danych, z uwagi na ograniczenia pliku EPP"

        If _importTypeBox.WybraneId = 4 Then
            str += "<cr><cr>W przypadku importu rozrachunków pole Typ rozrachunku musi zawierać literę oznaczającą:<cr>N lub NAL - Należność<cr>Z lub ZOB - Zobowiązanie<cr>SN - Spłata należności<cr>SZ - Spłata zobowiązania"
            str += "<cr>Dla warunków ustawiających rozdzaj rozrachunku (np. zależny od kwoty dodatnia/ujemna),<cr>należy wybrać odpowiedni warunek, nastepnie pole na podstawie którego jest warunek<cr>np. Kwota i kliknąć Podaj przykład warunku i zatwierdzić warunek."
        End If

        FlexibleMessageBox.Show(str, "Informacja", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
    End Sub

    ''' <summary>
    ''' The checks run in order and the first failure shows its tooltip and returns -1, skipping the
    ''' rest; if all pass, the selected import type id is returned, which callers treat as 0 when
    ''' none is chosen. The busy message is always anchored on SendEppButton, whichever button
    ''' called.
    ''' </summary>
    Private Function SprawdzWarunki(btTipShow As Button) As Integer
        SprawdzWarunki = 0
        If bgwLogResult_work = True Then
            TipShowUni(SendEppButton, ToolTip1, "Trwa inna operacja", True, 1.5D)
            SprawdzWarunki = -1
        End If
        If SprawdzWarunki = 0 AndAlso bWersjaPlus = False Then
            TipShowUni(btTipShow, ToolTip1, "Opcja wymaga CynoZa PLUS", True, 1.5D)
            SprawdzWarunki = -1
        End If
        If SprawdzWarunki = 0 AndAlso IKT_ZrodloPoloczono = False Then
            TipShowUni(bt_ikt_polacz, ToolTip1, "Nie połączono ze źródłem danych", True, 1.5D)
            SprawdzWarunki = -1
        End If
        If SprawdzWarunki = 0 Then
            SprawdzWarunki = _importTypeBox.WybraneId
        End If
        Return SprawdzWarunki

    End Function

    ''' <summary>
    ''' Fills tx_ikt_warunek with a folder chosen through WybierzKatalogTxtBox, starting from My
    ''' Computer.
    ''' </summary>
    Private Sub bt_ikt_warunek_Click(sender As Object, e As EventArgs) Handles bt_ikt_warunek.Click
        WybierzKatalogTxtBox(tx_ikt_warunek, "Wybierz katalog ze zdjęciami", Environment.SpecialFolder.MyComputer)
    End Sub
    ''' <summary>
    ''' The dialog starts at the text box's current path when that trimmed text names an existing
    ''' directory; the text box is updated only on OK with a non-empty selection, and the dialog is
    ''' disposed in every case.
    ''' </summary>
    Private Sub WybierzKatalogTxtBox(ByRef tx_object As TextBox, TytulOkna As String, Optional StartFolder As Environment.SpecialFolder = Environment.SpecialFolder.MyComputer)
        Dim FBD As New FolderBrowserDialog
        FBD.ShowNewFolderButton = True
        FBD.Description = TytulOkna
        Try
            FBD.RootFolder = StartFolder
            If Not String.IsNullOrEmpty(tx_object.Text.Trim) AndAlso Directory.Exists(tx_object.Text.Trim) Then
                FBD.SelectedPath = tx_object.Text.Trim
            End If

        Catch ex As Exception
            ' Any exception while presetting the dialog falls back to setting just the root
            ' folder, so the dialog still opens.
            FBD.RootFolder = StartFolder
        End Try

        If FBD.ShowDialog() = Windows.Forms.DialogResult.OK And FBD.SelectedPath.Length > 0 Then
            tx_object.Text = FBD.SelectedPath
        End If
        FBD.Dispose()
    End Sub
End Class
